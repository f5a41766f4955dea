Imports Xunit
Imports Melvirel
Imports ClosedXML.Excel

''' <summary>
''' FrmStudentChoices, the new school year's data load: the teachers and their timetable from the
''' school's Program.xlsx, the pupils with their classes and co-teaching groups from TimeTable.xlsx,
''' the same from aSc's Program.xml (myXMLmodule.ReadXML), the restore of the *_bak copies, and the
''' wipes of declared tests, activities, users and the whole database. The menu button itself ends
''' by restarting the program (Process.Start + End), so the tests call the loaders it runs, as it
''' runs them; the button itself and the wipes, which also restart it, run with the restart made to
''' fail (RestartTried).
''' </summary>
Public Class StudentChoicesTests
    Implements IDisposable
    ' These jobs empty whole tables (teachers, timetable, tests, activities): they run on a catalog of their own.
    Private ReadOnly Catalog As IDisposable = TestHost.OwnCatalog()

    Public Sub Dispose() Implements IDisposable.Dispose
        Catalog.Dispose()
    End Sub
    Private Shared ReadOnly Days() As String = {"Δευτέρα", "Τρίτη", "Τετάρτη", "Πέμπτη", "Παρασκευή"}

    ''' <summary>
    ''' The safety copies the menu button takes before a load (SELECT INTO *_bak), so that the
    ''' program's RestoreBak can give the other tests their tables back afterwards.
    ''' </summary>
    Private Shared Sub Backup()
        For Each t In {"Teachers", "TimeTable", "Students", "StudentChoices"}
            TestHost.Sql("IF OBJECT_ID('" & t & "_bak', 'U') IS NOT NULL DROP TABLE " & t & "_bak; SELECT * INTO " & t & "_bak FROM " & t)
        Next
    End Sub

    Private Shared Sub Restore()
        Dim f As New FrmStudentChoices
        CallPrivate(f, "RestoreBak")
        f.Dispose()
    End Sub

    ''' <summary>The folders the loaders read from: the program's folder (Application.StartupPath) and the current one.</summary>
    Private Shared Function Place(name As String, write As Action(Of String)) As List(Of String)
        Dim paths As New List(Of String)
        For Each folder In {Application.StartupPath, Environment.CurrentDirectory}.Distinct()
            Dim p = IO.Path.Combine(folder, name)
            write(p)
            paths.Add(p)
        Next
        Return paths
    End Function

    Private Shared Sub Remove(paths As List(Of String))
        For Each p In paths
            If IO.File.Exists(p) Then IO.File.Delete(p)
        Next
    End Sub

    ''' <summary>The school's timetable sheet: period numbers in row 2, a teacher row (classes) with the row below it (room / subject).</summary>
    Private Shared Sub WriteProgramXlsx(path As String)
        Using wb As New XLWorkbook()
            Dim ws = wb.AddWorksheet("Sheet1")
            ws.Cell(1, 1).SetValue("Ωρολόγιο Πρόγραμμα")
            For d = 0 To 4
                ws.Cell(2, 4 + d * 2).SetValue("1")
                ws.Cell(2, 5 + d * 2).SetValue("2")
            Next
            ws.Cell(3, 1).SetValue(RegistrationHost.TeacherFullName)
            ws.Cell(3, 3).SetValue("ΦΙΛ")
            ws.Cell(3, 4).SetValue("Α86")
            ws.Cell(4, 4).SetValue("Αίθ12 / Νέα Ελληνικά")
            ws.Cell(3, 7).SetValue("Β86")
            ws.Cell(4, 7).SetValue("Αίθ14 / Ιστορία")
            ws.Cell(5, 1).SetValue("Κυριάκου Πέτρος")
            ws.Cell(5, 3).SetValue("ΜΑΘ")
            ws.Cell(5, 5).SetValue("Α86_ΜΑΘ")
            ws.Cell(6, 5).SetValue("Αίθ20 / Μαθηματικά")
            wb.SaveAs(path)
        End Using
    End Sub

    Private Shared Sub WriteTimeTableXlsx(path As String)
        Using wb As New XLWorkbook()
            Dim ws = wb.AddWorksheet("Συνδιδασκαλιών_ανά_Μαθητή")
            Dim rows = {({"ΟΝΟΜΑ", "ΑΡ.ΜΗΤ.", "Κατεύθυνση", "Είδίκευση", "Νέο Τμήμα", "", "", ""}),
                        ({"Αντωνίου Ελένη", "8601", "Θετική", "", "Α86", "", "Α86_ΦΥΣ", "Α86_ΧΗΜ"}),
                        ({"Βασιλείου Πέτρος", "8602", "Κλασική", "", "Α86", "", "Α86_ΙΣΤ", ""}),
                        ({"Αντωνίου Ελένη", "18601", "Θετική", "", "Ε86", "", "Ε86_ΑΓΓ", ""})}
            For r = 0 To rows.Length - 1
                For c = 0 To rows(r).Length - 1
                    If rows(r)(c) <> "" Then ws.Cell(r + 1, c + 1).SetValue(rows(r)(c))
                Next
            Next
            wb.SaveAs(path)
        End Using
    End Sub

    ''' <summary>
    ''' The school's own Excel files ("Ωρολόγιο"): the teachers (the PMP of a known name is kept),
    ''' their timetable (five days read from the period numbers), and the pupils of this year with
    ''' their co-teaching groups. A pupil no longer in the file goes, and so does the special-class
    ''' copy of that pupil (an AM longer than AM_Length whose last AM_Length digits name the pupil);
    ''' the copy of a pupil who stays is kept.
    ''' </summary>
    <Fact>
    Public Sub ExcelFiles_LoadTeachersTimetableStudentsAndChoices()
        RegistrationHost.Seed()
        Assert.Equal(4, MyModule.AM_Length)
        TestHost.Sql("DELETE FROM Teachers WHERE FullName=N'Κυριάκου Πέτρος'")
        TestHost.Sql("DELETE FROM Students WHERE AM IN (8601, 8602, 18601, 8603, 18603)")
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Guardian, Class, OMP) VALUES (8603, N'Αποφοίτησε', N'Ανδρέας', N'', N'Γ86', N''), (18603, N'Αποφοίτησε', N'Ανδρέας', N'', N'Ε86', N'')")
        Dim considered = TestHost.Sql("SELECT ConsiderCurrentYear FROM Settings").Rows(0)(0)
        TestHost.Sql("UPDATE Settings SET ConsiderCurrentYear=0")
        RegistrationHost.Reload()
        Backup()
        Dim program = Place("Program.xlsx", AddressOf WriteProgramXlsx)
        Dim timetable = Place("TimeTable.xlsx", AddressOf WriteTimeTableXlsx)
        Try
            Dim f As New FrmStudentChoices
            f.Show()
            Application.DoEvents()
            CallPrivate(f, "LoadTeachersIntoDatabase")
            Dim teachers = TestHost.Sql("SELECT PMP, FullName, TotSub FROM Teachers ORDER BY FullName")
            Assert.Equal({RegistrationHost.TeacherFullName, "Κυριάκου Πέτρος"}, teachers.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("FullName"))).ToArray())
            Assert.Equal(RegistrationHost.TeacherPMP, teachers.Rows(0)("PMP"))
            Assert.Equal(7, CInt(teachers.Rows(1)("TotSub")))

            CallPrivate(f, "CmdLoadTeacherProgramFromExcel")
            Dim tt = TestHost.Sql("SELECT TeacherName, [Day], Period, Subject, TmSynd, Room FROM TimeTable ORDER BY TeacherName, [Day], Period")
            Assert.Equal(20, tt.Rows.Count)
            Dim mon1 = tt.Select("TeacherName='" & RegistrationHost.TeacherFullName & "' AND Day='Δευτέρα' AND Period=1").Single()
            Assert.Equal("Α86", mon1("TmSynd"))
            Assert.Equal("Νέα Ελληνικά", mon1("Subject"))
            Assert.Equal("Αίθ12 ", mon1("Room"))
            Dim tue2 = tt.Select("TeacherName='" & RegistrationHost.TeacherFullName & "' AND Day='Τρίτη' AND Period=2").Single()
            Assert.Equal("Β86", tue2("TmSynd"))
            Assert.Equal("Α86_ΜΑΘ", tt.Select("TeacherName='Κυριάκου Πέτρος' AND Day='Δευτέρα' AND Period=2").Single()("TmSynd"))
            Assert.Equal(Days.OrderBy(Function(d) d).ToArray(), tt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Day"))).Distinct().OrderBy(Function(d) d).ToArray())

            ' This year's pupils (not a new year), and "do not ask again".
            TestHost.Answers.Enqueue(DialogResult.No)
            TestHost.Answers.Enqueue(DialogResult.Yes)
            CallPrivate(f, "LoadMathitesTmhmataChoices")
            Application.DoEvents()
            Dim st = TestHost.Sql("SELECT AM, LastName, FirstName, Class, OMP FROM Students WHERE AM IN (8601, 8602, 18601, 8603, 18603) ORDER BY AM")
            Assert.Equal({8601, 8602, 18601}, st.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("AM"))).ToArray())
            Assert.Equal("Αντωνίου", st.Rows(0)("LastName"))
            Assert.Equal("Ελένη", st.Rows(0)("FirstName"))
            Assert.Equal("Α86", st.Rows(0)("Class"))
            Assert.Equal("Θετική", st.Rows(0)("OMP"))
            Assert.Equal("Ε86", st.Rows(2)("Class"))
            Dim choices = TestHost.Sql("SELECT Students.AM, Choice FROM StudentChoices JOIN Students ON Students.StudentID=StudentChoices.StudentID WHERE Students.AM IN (8601, 8602, 18601) ORDER BY Students.AM, Choice")
            Assert.Equal({"8601 Α86_ΦΥΣ", "8601 Α86_ΧΗΜ", "8602 Α86_ΙΣΤ", "18601 Ε86_ΑΓΓ"}, choices.Rows.Cast(Of DataRow).Select(Function(r) r("AM") & " " & r("Choice")).ToArray())
            Assert.True(CBool(TestHost.Sql("SELECT ConsiderCurrentYear FROM Settings").Rows(0)(0)))
            f.Close()
            f.Dispose()
        Finally
            Remove(program)
            Remove(timetable)
            TestHost.Sql("UPDATE Settings SET ConsiderCurrentYear=@p0", considered)
            Restore()
            RegistrationHost.Seed()
        End Try
    End Sub

    ''' <summary>
    ''' aSc's Program.xml: the timetable from the cards (an entire-class group gives the class, a
    ''' group gives class_group, a seminar group gives each pupil's class_subject_group, which is
    ''' also exported for TimeTable.xlsx), the teachers, the days with an 8th period, and the class
    ''' teachers (tblExtraDuties type 2).
    ''' </summary>
    <Fact>
    Public Sub AscXml_LoadsTimetableTeachersAndClassTeachers()
        RegistrationHost.Seed()
        Dim days8 = TestHost.Sql("SELECT days8 FROM Settings").Rows(0)(0)
        TestHost.Sql("DELETE FROM Teachers WHERE FullName=N'Κυριάκου Πέτρος'")
        TestHost.Sql("DELETE FROM tblExtraDuties WHERE dtClass IN (N'Α86', N'Β86')")
        RegistrationHost.Reload()
        Dim xml = "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<timetable ascttversion=""2019"">" &
            "<daysdefs options=""canadd"" columns=""id,name,short,days""><daysdef id=""D1"" name=""Δευτέρα"" short=""Δε"" days=""10000""/><daysdef id=""D2"" name=""Τρίτη"" short=""Τρ"" days=""01000""/></daysdefs>" &
            "<termsdefs options=""canadd"" columns=""id,name,short,terms""><termsdef id=""T"" name=""Όλο το έτος"" short=""Ολ"" terms=""1""/></termsdefs>" &
            "<subjects options=""canadd"" columns=""id,name,short""><subject id=""S1"" name=""Φυσική"" short=""ΦΥΣ""/><subject id=""S2"" name=""Ιστορία"" short=""ΙΣΤ""/></subjects>" &
            "<teachers options=""canadd"" columns=""id,name,short""><teacher id=""T1"" name=""" & RegistrationHost.TeacherFullName & """ short=""ΙΜ""/><teacher id=""T2"" name=""Κυριάκου Πέτρος"" short=""ΚΠ""/></teachers>" &
            "<classrooms options=""canadd"" columns=""id,name,short""><classroom id=""R1"" name=""Εργαστήριο Φυσικής"" short=""ΕΦ""/></classrooms>" &
            "<classes options=""canadd"" columns=""id,name,short,teacherid""><class id=""C1"" name=""Α86"" short=""Α86"" teacherid=""T1""/><class id=""C2"" name=""Β86"" short=""Β86"" teacherid=""""/></classes>" &
            "<groups options=""canadd"" columns=""id,classid,name,entireclass""><group id=""G1"" classid=""C1"" name=""Όλη η τάξη"" entireclass=""1""/><group id=""G2"" classid=""C1"" name=""Ομάδα 1"" entireclass=""0""/></groups>" &
            "<students options=""canadd"" columns=""id,classid,name""><student id=""ST1"" classid=""C2"" name=""Αντωνίου Ελένη"" firstname=""Ελένη"" lastname=""Αντωνίου"" email="""" mobile="""" number=""8611"" partner_id=""""/></students>" &
            "<studentsubjects options=""canadd"" columns=""studentid,subjectid""><studentsubject studentid=""ST1"" subjectid=""S1"" seminargroup=""1"" importance="""" alternatefor=""""/></studentsubjects>" &
            "<lessons options=""canadd"" columns=""id,classids,subjectid""><lesson id=""L1"" classids=""C1"" subjectid=""S1"" teacherids=""T1"" classroomids=""R1"" groupids=""G1"" seminargroup=""""/>" &
            "<lesson id=""L2"" classids=""C1,C2"" subjectid=""S2"" teacherids=""T2"" classroomids="""" groupids=""G2"" seminargroup=""""/>" &
            "<lesson id=""L3"" classids=""C2"" subjectid=""S1"" teacherids=""T2"" classroomids=""R1"" groupids="""" seminargroup=""1""/></lessons>" &
            "<cards options=""canadd"" columns=""lessonid,period,days""><card lessonid=""L1"" classroomids=""R1"" period=""1"" terms=""1"" days=""10000""/>" &
            "<card lessonid=""L2"" classroomids="""" period=""8"" terms=""1"" days=""01000""/>" &
            "<card lessonid=""L3"" classroomids=""R1"" period=""2"" terms=""1"" days=""10000""/></cards>" &
            "</timetable>"
        Backup()
        Dim files = Place("Program.xml", Sub(p) IO.File.WriteAllText(p, xml, New Text.UTF8Encoding(False)))
        Dim since = DateTime.Now
        Try
            Dim f As New FrmStudentChoices
            f.Show()
            Application.DoEvents()
            f.rbAsc.Checked = True
            f.chkStudentNamesClassesChoices.Checked = False
            CallPrivate(f, "LoadTeachersIntoDatabaseFromAsc")
            Dim tt = TestHost.Sql("SELECT TeacherName, [Day], Period, Subject, TmSynd, Room FROM TimeTable ORDER BY Period")
            Assert.Equal(3, tt.Rows.Count)
            Assert.Equal({RegistrationHost.TeacherFullName, "Δευτέρα", "1", "Φυσική", "Α86", "Εργαστήριο Φυσικής"}, tt.Rows(0).ItemArray.Select(Function(v) v.ToString()).ToArray())
            Assert.Equal({"Κυριάκου Πέτρος", "Δευτέρα", "2", "Φυσική", "Β86_Φυσική_1", "Εργαστήριο Φυσικής"}, tt.Rows(1).ItemArray.Select(Function(v) v.ToString()).ToArray())
            Assert.Equal({"Κυριάκου Πέτρος", "Τρίτη", "8", "Ιστορία", "Α86,Β86_Ομάδα 1", ""}, tt.Rows(2).ItemArray.Select(Function(v) v.ToString()).ToArray())
            Assert.Equal("Τρίτη", TestHost.Sql("SELECT days8 FROM Settings").Rows(0)(0))
            Dim teachers = TestHost.Sql("SELECT PMP, FullName FROM Teachers ORDER BY FullName")
            Assert.Equal({RegistrationHost.TeacherFullName, "Κυριάκου Πέτρος"}, teachers.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("FullName"))).ToArray())
            Assert.Equal(RegistrationHost.TeacherPMP, teachers.Rows(0)("PMP"))

            ' The pupils of the seminar groups, exported for TimeTable.xlsx.
            Dim book = RegistrationHost.ShownWorkbook(since, "8611")
            Assert.NotNull(book)
            Using book
                Dim ws = book.Worksheet(1)
                Assert.Equal("ΟΝΟΜΑ", ws.Cell(1, 1).GetString())
                Assert.Equal({"Αντωνίου Ελένη", "8611", "", "", "Β86"}, Enumerable.Range(1, 5).Select(Function(c) ws.Cell(2, c).GetString()).ToArray())
                Assert.Equal("Β86_Φυσική_1", ws.Cell(2, 10).GetString())
            End Using

            CallPrivate(f, "LoadTeachersYpeythinousIntoDatabaseFromAsc")
            Dim duties = TestHost.Sql("SELECT dtTeacherName, dtClass, dtApproved FROM tblExtraDuties WHERE dtType=2 AND dtClass IN (N'Α86', N'Β86')")
            Assert.Equal(1, duties.Rows.Count)
            Assert.Equal(RegistrationHost.TeacherFullName, duties.Rows(0)("dtTeacherName"))
            Assert.Equal("Α86", duties.Rows(0)("dtClass"))
            f.Close()
            f.Dispose()
        Finally
            Remove(files)
            TestHost.Sql("UPDATE Settings SET days8=@p0", days8)
            Restore()
            RegistrationHost.Seed()
        End Try
    End Sub

    ''' <summary>
    ''' The safety copies taken before a load (Teachers_bak, TimeTable_bak, Students_bak,
    ''' StudentChoices_bak) are put back by RestoreBak, which a failed load calls: the tables hold
    ''' the copied rows again, the copies are gone, and a new pupil still gets its own StudentID.
    ''' </summary>
    <Fact>
    Public Sub RestoreBak_PutsTheSafetyCopiesBack()
        RegistrationHost.Seed()
        TestHost.Sql("DELETE FROM Students WHERE AM IN (8621, 8622)")
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (8621, N'Σάββα', N'Ηλίας', N'Β87', N'')")
        Backup()
        Dim before = TestHost.Sql("SELECT COUNT(*) FROM Students").Rows(0)(0)
        ' A load that went wrong half way.
        TestHost.Sql("DELETE FROM Students WHERE AM=8621")
        TestHost.Sql("DELETE FROM Teachers")
        Dim f As New FrmStudentChoices
        CallPrivate(f, "RestoreBak")
        f.Dispose()
        Assert.Equal(before, TestHost.Sql("SELECT COUNT(*) FROM Students").Rows(0)(0))
        Assert.Equal(1, TestHost.Sql("SELECT COUNT(*) FROM Students WHERE AM=8621").Rows(0)(0))
        Assert.Equal(1, TestHost.Sql("SELECT COUNT(*) FROM Teachers WHERE PMP=@p0", RegistrationHost.TeacherPMP).Rows(0)(0))
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM sys.objects WHERE name LIKE '%[_]bak'").Rows(0)(0))
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (8622, N'Σάββα', N'Μαρίνα', N'Β87', N'')")
        Dim ids = TestHost.Sql("SELECT StudentID FROM Students WHERE AM IN (8621, 8622) ORDER BY AM")
        Assert.False(IsDBNull(ids.Rows(1)(0)))
        Assert.True(CInt(ids.Rows(1)(0)) > CInt(ids.Rows(0)(0)))
        RegistrationHost.Seed()
    End Sub

    ''' <summary>
    ''' Delete users: every user goes and the numbering starts again with the one administrator
    ''' (privilege 0, approved) that lets the restarted program be logged into.
    ''' </summary>
    <Fact>
    Public Sub DeleteUsers_LeavesOnlyTheAdministratorAndRestarts()
        RegistrationHost.Seed()
        TestHost.Sql("INSERT INTO tblUsers (UserName, userPMP, userPrivilages, userApproved) VALUES (N'teacher87', N'8701', 5, 1)")
        Dim f As New FrmStudentChoices
        f.Show()
        Application.DoEvents()
        TestHost.Answers.Enqueue(DialogResult.Yes)
        Assert.True(MainFixture.RestartTried(Sub() f.cmdDeleteUsers.PerformClick()))
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Οι χρήστες έχουν διαγραφεί με επιτυχία."))
        Dim u = TestHost.Sql("SELECT UsersID, UserName, userPMP, userPassword, userPrivilages, userApproved FROM tblUsers").Rows.Cast(Of DataRow).Single()
        Assert.Equal(1, CInt(u("UsersID")))
        Assert.Equal("Admin", u("UserName"))
        Assert.Equal("00000", u("userPMP"))
        Assert.Equal(MyModule.Encrypt("YOUR_ADMIN_PASSWORD", "YOUR_ADMIN_PASSWORD"), u("userPassword"))
        Assert.Equal(0, CInt(u("userPrivilages")))
        Assert.True(CBool(u("userApproved")))
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Clear all: every table is emptied; the administrator, the Settings row (periods of the
    ''' 7- and 8-period day) and the credentials are written again, the credentials under a new
    ''' key (this PC's new xGUID) with the server paths read from the program's settings.
    ''' </summary>
    <Fact>
    Public Sub ClearAll_EmptiesTheDatabaseAndSeedsAdminSettingsAndCredentials()
        RegistrationHost.Seed()
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (8711, N'Σταύρου', N'Άννα', N'Α87', N'')")
        TestHost.Sql("INSERT INTO tblRegistration_Students (AM, LastName) VALUES (8711, N'Σταύρου')")
        TestHost.Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (@p0, N'Τρίτη', 1, N'Φυσική', N'Α87', N'')", RegistrationHost.TeacherFullName)
        TestHost.Sql("INSERT INTO tblCredentials (enc_key) VALUES (N'old')")
        With Global.Melvirel.My.MySettings.Default
            Dim keep = { .ServerPassword, .ServerUserName, .DatabasePath}
            .ServerPassword = MyModule.Encrypt("backup-pass", "ENCRYPTION_KEY_PLACEHOLDER")
            .ServerUserName = MyModule.Encrypt("backup-user", "ENCRYPTION_KEY_PLACEHOLDER")
            .DatabasePath = MyModule.Encrypt("\\backup\db", "ENCRYPTION_KEY_PLACEHOLDER")
            Dim f As New FrmStudentChoices
            Try
                f.Show()
                Application.DoEvents()
                TestHost.Answers.Enqueue(DialogResult.Yes)
                Assert.True(MainFixture.RestartTried(Sub() f.cmdClearAll.PerformClick()))
                Assert.Contains(TestHost.Messages, Function(m) m.Contains("Τα στοιχεία της βάσης δεδομένων έχουν διαγραφεί με επιτυχία."))
                For Each t In {"Students", "Teachers", "TimeTable", "tblRegistration_Students"}
                    Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM " & t).Rows(0)(0))
                Next
                Assert.Equal("Admin", TestHost.Sql("SELECT UserName FROM tblUsers").Rows.Cast(Of DataRow).Single()(0))
                Dim s = TestHost.Sql("SELECT SchoolType, per7, per8, days8 FROM Settings").Rows.Cast(Of DataRow).Single()
                Assert.Equal(3, CInt(s("SchoolType")))
                Assert.Equal(7, CStr(s("per7")).Split(";"c).Length)
                Assert.Equal("07:30-08:10", CStr(s("per8")).Split(";"c)(0))
                Assert.Equal(8, CStr(s("per8")).Split(";"c).Length)
                Assert.Equal("", s("days8"))
                Dim key = .xGUID
                Assert.NotEqual(RegistrationHost.AdminGuid, key)
                Dim c = TestHost.Sql("SELECT CredentialsID, enc_key, sqllogin, sqlpassword, ServerPath, ServerUsername, ServerPassword FROM tblCredentials").Rows.Cast(Of DataRow).Single()
                Assert.Equal(1, CInt(c("CredentialsID")))
                Assert.Equal(key, c("enc_key"))
                Assert.Equal(MyModule.UserID, MyModule.Decrypt(c("sqllogin"), key))
                Assert.Equal(MyModule.Password, MyModule.Decrypt(c("sqlpassword"), key))
                Assert.Equal("\\backup\db", MyModule.Decrypt(c("ServerPath"), key))
                Assert.Equal("backup-user", MyModule.Decrypt(c("ServerUsername"), key))
                Assert.Equal("backup-pass", MyModule.Decrypt(c("ServerPassword"), key))
            Finally
                .ServerPassword = keep(0)
                .ServerUserName = keep(1)
                .DatabasePath = keep(2)
                f.Dispose()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' The menu button itself, from the school's Excel files: it takes the *_bak copies, loads the
    ''' teachers, their timetable and this year's pupils with their groups, opens the four checks
    ''' (non-teachers, orphan entries, orphan tests, incomplete timetable), drops the portal codes
    ''' of pupils who left and points the others at their new StudentID, drops the copies and
    ''' restarts the program. The loaders read the files from the program's folder and from the
    ''' working folder, so they are placed in both (the restart runs from an empty working folder).
    ''' </summary>
    <Fact>
    Public Sub LoadButton_LoadsEverythingChecksAndRestarts()
        RegistrationHost.Seed()
        TestHost.Sql("DELETE FROM Teachers WHERE FullName=N'Κυριάκου Πέτρος'")
        TestHost.Sql("DELETE FROM Students WHERE AM IN (8601, 8602, 18601, 8603, 18603)")
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Guardian, Class, OMP) VALUES (8601, N'Αντωνίου', N'Ελένη', N'', N'Β86', N''), (8603, N'Αποφοίτησε', N'Ανδρέας', N'', N'Γ86', N'')")
        Dim oldId = CInt(TestHost.Sql("SELECT StudentID FROM Students WHERE AM=8601").Rows(0)(0))
        For Each am In {8601, 8603}
            TestHost.Sql("INSERT INTO tblStudentUsers (StudentUserName, StudentPassword) VALUES (@p0, N'x')", "parent" & am)
            Dim uid = TestHost.Sql("SELECT tblStudentUsersID FROM tblStudentUsers WHERE StudentUserName=@p0", "parent" & am).Rows(0)(0)
            TestHost.Sql("INSERT INTO tblStudentUsers_UserMappings (isTeacher, UserID, StudentID, StudentAM, StudentVerificationPassPhrase) VALUES (0, @p0, @p1, @p2, N'')", uid, oldId, am)
        Next
        RegistrationHost.Reload()
        Dim placed As New List(Of String)
        Dim shown As New List(Of String)
        For Each check In {GetType(frmRemoveNonTeachers), GetType(frmOrphanEntries), GetType(frmOrphanTests), GetType(frmIncompleteTimeTable)}
            RegistrationHost.WhenShown(Function(d) d.GetType() Is check, Sub(d)
                                                                          shown.Add(d.GetType().Name)
                                                                          d.Close()
                                                                      End Sub)
        Next
        Dim f As New FrmStudentChoices
        Try
            f.Show()
            Application.DoEvents()
            TestHost.Sql("UPDATE Settings SET ConsiderCurrentYear=0")
            f.rbOrologio.Checked = True
            f.chkTeacherNames.Checked = True
            f.chkTeacherTimeTable.Checked = True
            f.chkStudentNamesClassesChoices.Checked = True
            ' Sure? Yes; not a new year; do not ask again.
            TestHost.Answers.Enqueue(DialogResult.Yes)
            TestHost.Answers.Enqueue(DialogResult.No)
            TestHost.Answers.Enqueue(DialogResult.Yes)
            Assert.True(MainFixture.RestartTried(Sub()
                                         placed.AddRange(Place("Program.xlsx", AddressOf WriteProgramXlsx))
                                         placed.AddRange(Place("TimeTable.xlsx", AddressOf WriteTimeTableXlsx))
                                         f.cmdStudentClassesAndChoices.PerformClick()
                                     End Sub))
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("Οι πληροφορίες έχουν καταχωρηθεί με επιτυχία."))
            Assert.Equal({"frmRemoveNonTeachers", "FrmOrphanEntries", "frmOrphanTests", "frmIncompleteTimeTable"}, shown.ToArray())
            Assert.Equal({RegistrationHost.TeacherFullName, "Κυριάκου Πέτρος"}, TestHost.Sql("SELECT FullName FROM Teachers ORDER BY FullName").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
            Assert.Equal(20, CInt(TestHost.Sql("SELECT COUNT(*) FROM TimeTable").Rows(0)(0)))
            Assert.Equal({8601, 8602, 18601}, TestHost.Sql("SELECT AM FROM Students WHERE AM IN (8601, 8602, 18601, 8603, 18603) ORDER BY AM").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray())
            Assert.Equal("Α86", TestHost.Sql("SELECT Class FROM Students WHERE AM=8601").Rows(0)(0))
            Assert.Equal(2, CInt(TestHost.Sql("SELECT COUNT(*) FROM StudentChoices JOIN Students ON Students.StudentID=StudentChoices.StudentID WHERE Students.AM=8601").Rows(0)(0)))
            ' The codes of the pupil who left go; the other pupil's mapping follows the new StudentID.
            Assert.Equal({"parent8601"}, TestHost.Sql("SELECT StudentUserName FROM tblStudentUsers").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
            Dim map = TestHost.Sql("SELECT StudentAM, StudentID FROM tblStudentUsers_UserMappings").Rows.Cast(Of DataRow).Single()
            Assert.Equal(8601, CInt(map("StudentAM")))
            Assert.Equal(CInt(TestHost.Sql("SELECT StudentID FROM Students WHERE AM=8601").Rows(0)(0)), CInt(map("StudentID")))
            Assert.Equal(0, CInt(TestHost.Sql("SELECT COUNT(*) FROM sys.objects WHERE name LIKE '%[_]bak'").Rows(0)(0)))
        Finally
            RegistrationHost.ClearDialogs()
            Remove(placed)
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opening the form marks the data as not this school year's (ConsiderCurrentYear=0) when
    ''' Settings.SchoolYear is not the school year of the server's date (it starts in August), and
    ''' leaves the mark alone when it is.
    ''' </summary>
    <Fact>
    Public Sub Load_MarksAnEarlierSchoolYearAsNotCurrent()
        RegistrationHost.Seed()
        Dim now = MyModule.GetDateTimeFromSQLServer()
        Dim y = If(now.Month >= 8, now.Year, now.Year - 1)
        For Each c In {({y - 1 & "-" & y, False}), ({y & " - " & (y + 1), True})}
            TestHost.Sql("UPDATE Settings SET SchoolYear=@p0, ConsiderCurrentYear=1", c(0))
            Dim f As New FrmStudentChoices
            f.Show()
            Application.DoEvents()
            Assert.Equal(CBool(c(1)), CBool(TestHost.Sql("SELECT ConsiderCurrentYear FROM Settings").Rows(0)(0)))
            f.Close()
            f.Dispose()
        Next
    End Sub

    ''' <summary>The wipes: all declared tests and all activities go, and their numbering starts again.</summary>
    <Fact>
    Public Sub DeleteTestsAndActivities()
        RegistrationHost.Seed()
        TestHost.Sql("INSERT INTO tblDeclareTest (tstSubject) VALUES (N'Φυσική')")
        TestHost.Sql("INSERT INTO Activities (ActName) VALUES (N'Εκδρομή')")
        Dim f As New FrmStudentChoices
        f.Show()
        Application.DoEvents()
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdDeleteTests.PerformClick()
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdDeleteAllActivities.PerformClick()
        Application.DoEvents()
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblDeclareTest").Rows(0)(0))
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM Activities").Rows(0)(0))
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Τα διαγωνίσματα έχουν διαγραφεί με επιτυχία."))
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Οι δραστηριότητες έχουν διαγραφεί με επιτυχία."))
        TestHost.Sql("INSERT INTO tblDeclareTest (tstSubject) VALUES (N'Φυσική')")
        Assert.Equal(1, CInt(TestHost.Sql("SELECT MAX(DeclareTestID) FROM tblDeclareTest").Rows(0)(0)))
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' aSc's Program.xml with a pupil number that starts with a zero: the seminar groups are gathered
    ''' per pupil and exported for TimeTable.xlsx with the number as written (the load finishes).
    ''' </summary>
    <Fact>
    Public Sub AscXml_PupilNumberWithLeadingZero_IsExportedAsWritten()
        RegistrationHost.Seed()
        Dim days8 = TestHost.Sql("SELECT days8 FROM Settings").Rows(0)(0)
        Dim xml = "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<timetable ascttversion=""2019"">" &
            "<daysdefs options=""canadd"" columns=""id,name,short,days""><daysdef id=""D1"" name=""Δευτέρα"" short=""Δε"" days=""10000""/></daysdefs>" &
            "<termsdefs options=""canadd"" columns=""id,name,short,terms""><termsdef id=""T"" name=""Όλο το έτος"" short=""Ολ"" terms=""1""/></termsdefs>" &
            "<subjects options=""canadd"" columns=""id,name,short""><subject id=""S1"" name=""Φυσική"" short=""ΦΥΣ""/></subjects>" &
            "<teachers options=""canadd"" columns=""id,name,short""><teacher id=""T1"" name=""" & RegistrationHost.TeacherFullName & """ short=""ΙΜ""/></teachers>" &
            "<classrooms options=""canadd"" columns=""id,name,short""><classroom id=""R1"" name=""Εργαστήριο Φυσικής"" short=""ΕΦ""/></classrooms>" &
            "<classes options=""canadd"" columns=""id,name,short,teacherid""><class id=""C2"" name=""Β86"" short=""Β86"" teacherid=""""/></classes>" &
            "<groups options=""canadd"" columns=""id,classid,name,entireclass""></groups>" &
            "<students options=""canadd"" columns=""id,classid,name""><student id=""ST1"" classid=""C2"" name=""Αντωνίου Ελένη"" firstname=""Ελένη"" lastname=""Αντωνίου"" email="""" mobile="""" number=""0861"" partner_id=""""/></students>" &
            "<studentsubjects options=""canadd"" columns=""studentid,subjectid""><studentsubject studentid=""ST1"" subjectid=""S1"" seminargroup=""1"" importance="""" alternatefor=""""/></studentsubjects>" &
            "<lessons options=""canadd"" columns=""id,classids,subjectid""><lesson id=""L3"" classids=""C2"" subjectid=""S1"" teacherids=""T1"" classroomids=""R1"" groupids="""" seminargroup=""1""/></lessons>" &
            "<cards options=""canadd"" columns=""lessonid,period,days""><card lessonid=""L3"" classroomids=""R1"" period=""2"" terms=""1"" days=""10000""/></cards>" &
            "</timetable>"
        Backup()
        Dim files = Place("Program.xml", Sub(p) IO.File.WriteAllText(p, xml, New Text.UTF8Encoding(False)))
        Dim since = DateTime.Now
        Dim f As New FrmStudentChoices
        Try
            f.Show()
            Application.DoEvents()
            f.rbAsc.Checked = True
            f.chkStudentNamesClassesChoices.Checked = False
            ' On a thread of its own, so that a load that never ends fails the test instead of the run.
            Dim failed As Exception = Nothing
            Dim load As New Threading.Thread(Sub()
                                                 Try
                                                     CallPrivate(f, "LoadTeachersIntoDatabaseFromAsc")
                                                 Catch ex As Exception
                                                     failed = ex
                                                 End Try
                                             End Sub) With {.IsBackground = True}
            load.Start()
            Assert.True(load.Join(TimeSpan.FromSeconds(60)), "the load did not finish")
            Assert.Null(failed)
            Dim book = RegistrationHost.ShownWorkbook(since, "0861")
            Assert.NotNull(book)
            Using book
                Assert.Equal({"Αντωνίου Ελένη", "0861", "", "", "Β86"}, Enumerable.Range(1, 5).Select(Function(c) book.Worksheet(1).Cell(2, c).GetString()).ToArray())
                Assert.Equal("Β86_Φυσική_1", book.Worksheet(1).Cell(2, 10).GetString())
            End Using
        Finally
            f.Dispose()
            Remove(files)
            TestHost.Sql("UPDATE Settings SET days8=@p0", days8)
            Restore()
            RegistrationHost.Seed()
        End Try
    End Sub
End Class
