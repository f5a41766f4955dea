Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The exam jobs' data: a Lyceum with one orientation group of six students in two classes, their
''' timetable (Νέα Ελληνικά per class, a Μαθηματικά choice group, a two-period subject), three
''' supervisors and three rooms, and an administrator logged in as FrmLogin would. The tblExams_*
''' tables belong to these tests only, so each test empties them before it starts. The exam test
''' classes inherit it, so that its helpers do not reach the other areas' tests.
''' </summary>
Public MustInherit Class ExamFixture
    Public Const OMP As String = "Γ ΟΜΠ 7"
    Public Const Admin As String = "Εξεταστής Διευθυντής"
    Public Shared ReadOnly AMs As Integer() = {8101, 8102, 8103, 8104, 8105, 8106}
    Public Const Greek As String = "Νέα Ελληνικά κατ (Γ)"
    Public Const Maths As String = "Μαθηματικά κατ (Γ)"
    Public Const Religion As String = "Θρησκευτικά (Γ)"
    Public Shared ReadOnly Teachers As String() = {"Εξ Αλεξίου Άννα", "Εξ Βασιλείου Βάσος", "Εξ Γεωργίου Γιώργος"}
    Public Shared ReadOnly Rooms As String() = {"ΕΞ-101", "ΕΞ-102", "ΕΞ-103"}

    Private Shared Hooked As Boolean
    Private Shared ReadOnly TakenHandlers As New List(Of Tuple(Of Reflection.FieldInfo, Object))

    ''' <summary>Greek culture as frmMain's Load sets it, a fresh exam data set and the in-memory tables.</summary>
    Public Shared Sub Seed()
        Prepare()
        If Not Hooked Then
            ' The program's application framework (My.Application) answers an exception of a
            ' handler by ending the process; while an exam test runs, the test takes it over to
            ' fail instead. Restore puts the framework's handler back.
            For Each fi In GetType(Application).GetFields(Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
                If fi.FieldType Is GetType(ThreadExceptionEventHandler) Then
                    TakenHandlers.Add(Tuple.Create(fi, fi.GetValue(Nothing)))
                    fi.SetValue(Nothing, New ThreadExceptionEventHandler(Sub(sender, e) HandlerErrors.Add(e.Exception)))
                End If
            Next
            Hooked = True
        End If
        HandlerErrors.Clear()
        If OriginalCulture Is Nothing Then
            OriginalCulture = Thread.CurrentThread.CurrentCulture
            OriginalSettings = Sql("SELECT SchoolType, SchoolName, SchoolYear, MaxStPerRoom_Exams, ExamsStudentSortMode FROM Settings").Rows(0).ItemArray
        End If
        GreekCulture()

        RemoveRows()
        Sql("UPDATE Settings SET SchoolType=3, SchoolName=@p0, SchoolYear=N'2025-2026', MaxStPerRoom_Exams=2, ExamsStudentSortMode=0", School)

        Dim names = {"Αντωνίου Άρης", "Βαρνάβα Βάσω", "Γαβριήλ Γιάννης", "Δημητρίου Δήμος", "Ευαγγέλου Έλενα", "Ζαχαρίου Ζωή"}
        For i = 0 To 5
            Dim n = names(i).Split(" "c)
            Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (@p0, @p1, @p2, @p3, @p4)", AMs(i), n(0), n(1), If(i < 3, "Γ7", "Γ8"), OMP)
            Sql("INSERT INTO tblRegistration_Students (AM, LastName, FirstName, F_MobPhone) VALUES (@p0, @p1, @p2, @p3)", AMs(i), n(0), n(1), "9981010" & i)
        Next
        ' Two students of each class take the Μαθηματικά choice group Γκ7.
        For Each am In {8101, 8102, 8104, 8105}
            Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'Γκ7' FROM Students WHERE AM=@p0", am)
        Next
        For p = 1 To 4
            Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Δευτέρα', @p1, @p2, N'Γ7', @p3)", Teachers(0), p, Greek, Rooms(0))
            Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Τρίτη', @p1, @p2, N'Γ8', @p3)", Teachers(0), p, Greek, Rooms(1))
            Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Τετάρτη', @p1, @p2, N'Γκ7', @p3)", Teachers(1), p, Maths, Rooms(2))
        Next
        For p = 5 To 6
            Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Πέμπτη', @p1, @p2, N'Γ7', @p3)", Teachers(2), p, Religion, Rooms(0))
        Next
        For i = 0 To 2
            Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p0, @p1)", "EX" & i, Teachers(i))
            Dim n = Teachers(i).Split(" "c)
            Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved, TeMobile) VALUES (@p0, @p1, @p2, @p3, N'ΦΙΛ', N'x', @p4, 3, 1, @p5)", "ex" & i, n(2), n(0) & " " & n(1), "EX" & i, "exams-teacher-" & i, "9981020" & i)
            Sql("INSERT INTO tblExtraRooms (RoomName, RoomCode, RoomLocation) VALUES (@p0, @p1, 1)", Rooms(i), "R" & (101 + i))
        Next
        Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'EXADM', @p0)", Admin)
        Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (N'exadmin', N'Διευθυντής', N'Εξεταστής', N'EXADM', N'ΦΙΛ', N'x', N'exams-test-admin', 0, 1)")
        Global.Melvirel.My.MySettings.Default.xGUID = "exams-test-admin"
        Global.Melvirel.MyModule.TeacherName = Admin
        Global.Melvirel.mdCopyTablesToPublicVar.CopyAllTables()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblRegistration_Students()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblExtraDuties_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblSpecialNeedsStudents_()
        Messages.Clear()
    End Sub

    Private Shared OriginalCulture As CultureInfo
    Private Shared OriginalSettings As Object()

    ''' <summary>Removes the rows the exam tests make (the exam tables are theirs alone).</summary>
    Private Shared Sub RemoveRows()
        For Each t In {"tblExams_Students", "tblExams_Subjects", "tblExams_TimeTable", "tblExams_ExtraRooms", "tblExams_SubjectOfficialName", "tblExams_AvailableTeachers", "tblExams_AbscentStudents"}
            Sql("DELETE FROM " & t)
        Next
        Sql("DELETE FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM BETWEEN 8100 AND 8199)")
        Sql("DELETE FROM tblSpecialNeedsStudents WHERE AM BETWEEN 8100 AND 8199")
        Sql("DELETE FROM tblRegistration_Students WHERE AM BETWEEN 8100 AND 8199")
        Sql("DELETE FROM Students WHERE AM BETWEEN 8100 AND 8199")
        Sql("DELETE FROM TimeTable WHERE TeacherName LIKE N'Εξ %'")
        Sql("DELETE FROM Teachers WHERE FullName LIKE N'Εξ %' OR FullName=@p0", Admin)
        Sql("DELETE FROM tblUsers WHERE userPMP LIKE N'EX%'")
        Sql("DELETE FROM tblExtraRooms WHERE RoomName LIKE N'ΕΞ-%'")
        Sql("DELETE FROM tblExtraDuties WHERE dtTeacherName LIKE N'Εξ %'")
        Sql("DELETE FROM tblSMSGroups WHERE ItemNumber LIKE N'9.%'")
    End Sub

    ''' <summary>After each exam test: its rows removed, and the settings and culture as they were, for the tests of other areas in the same run.</summary>
    Public Shared Sub Restore()
        If OriginalCulture Is Nothing Then Return
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) TypeOf x Is Global.Melvirel.FrmExams).ToList()
            f.Close()
        Next
        RemoveRows()
        Sql("UPDATE Settings SET SchoolType=@p0, SchoolName=@p1, SchoolYear=@p2, MaxStPerRoom_Exams=@p3, ExamsStudentSortMode=@p4", OriginalSettings)
        Thread.CurrentThread.CurrentCulture = OriginalCulture
        Global.Melvirel.mdCopyTablesToPublicVar.CopyAllTables()
        For Each h In TakenHandlers
            h.Item1.SetValue(Nothing, h.Item2)
        Next
        TakenHandlers.Clear()
        HandlerErrors.Clear()
        Hooked = False
    End Sub

    ''' <summary>The exam subjects as TabPage1's Save writes them: Νέα Ελληνικά for all six, Μαθηματικά for the choice group.</summary>
    Public Shared Sub SeedExamSubjects(Optional startTime As String = "00:00", Optional endTime As String = "00:00")
        Sql("INSERT INTO tblExams_Subjects (ExamsSubject, ExamsSubjectOMP, Separate, StartTime, EndTime) VALUES (@p0, @p1, 1, @p2, @p3)", Greek, OMP, startTime, endTime)
        Sql("INSERT INTO tblExams_Subjects (ExamsSubject, ExamsSubjectOMP, Separate, StartTime, EndTime) VALUES (@p0, @p1, 1, @p2, @p3)", Maths, OMP, startTime, endTime)
        For Each am In AMs
            Sql("INSERT INTO tblExams_Students (AM, ExamsSubject, facilities, ExamRoom, Supervisor) VALUES (@p0, @p1, 1, N'', N'')", am, Greek)
        Next
        For Each am In {8101, 8102, 8104, 8105}
            Sql("INSERT INTO tblExams_Students (AM, ExamsSubject, facilities, ExamRoom, Supervisor) VALUES (@p0, @p1, 1, N'', N'')", am, Maths)
        Next
    End Sub

    ''' <summary>The subjects with a timetable: Νέα Ελληνικά on Monday 1 June 2026 at 08:00, Μαθηματικά on Tuesday at 08:00.</summary>
    Public Shared Sub SeedTimeTable()
        SeedExamSubjects("08:00", "10:00")
        Sql("INSERT INTO tblExams_TimeTable (ExamsSubject, ExamDate, StartTime, EndTime) VALUES (@p0, N'2026/06/01', N'08:00', N'10:00')", Greek)
        Sql("INSERT INTO tblExams_TimeTable (ExamsSubject, ExamDate, StartTime, EndTime) VALUES (@p0, N'2026/06/02', N'08:00', N'10:00')", Maths)
    End Sub

    ''' <summary>The timetable with its students seated: ΕΞ-101 {8101, 8102}, ΕΞ-102 {8103, 8104}, ΕΞ-103 {8105, 8106} for Νέα Ελληνικά; ΕΞ-101 {8101, 8102}, ΕΞ-102 {8104, 8105} for Μαθηματικά.</summary>
    Public Shared Sub SeedSeating()
        SeedTimeTable()
        Sql("UPDATE tblExams_Students SET ExamRoom=N'ΕΞ-101' WHERE AM IN (8101, 8102)")
        Sql("UPDATE tblExams_Students SET ExamRoom=N'ΕΞ-102' WHERE AM IN (8103, 8104, 8105)")
        Sql("UPDATE tblExams_Students SET ExamRoom=N'ΕΞ-103' WHERE AM IN (8105, 8106) AND ExamsSubject=@p0", Greek)
    End Sub

    ''' <summary>Opens FrmExams as frmMain's cmdExams does, but shown, not modal.</summary>
    Public Shared Function Open() As Global.Melvirel.FrmExams
        Dim f As New Global.Melvirel.FrmExams
        f.Show()
        Pump()
        Return f
    End Function

    ''' <summary>Picks the group in cbOMPs; when it is already the selected item its handler runs as a new pick would.</summary>
    Public Shared Sub SelectOMP(f As Global.Melvirel.FrmExams)
        Dim idx = f.cbOMPs.FindStringExact(OMP)
        If f.cbOMPs.SelectedIndex = idx Then
            CallPrivate(f, "CbOMPs_SelectedIndexChanged", f.cbOMPs, EventArgs.Empty)
        Else
            f.cbOMPs.SelectedIndex = idx
        End If
        Pump()
    End Sub

    ''' <summary>Brings a tab page to the front, raising its VisibleChanged as a click on its tab does.</summary>
    Public Shared Sub ShowTab(tc As TabControl, tp As TabPage)
        tc.SelectedTab = tp
        Pump()
    End Sub

    ''' <summary>
    ''' Runs <paramref name="act"/> while a form of type T opened by the program is shown (modal
    ''' dialogs included), then closes it with <paramref name="result"/>. Returns what act returned
    ''' or Nothing when no such form was shown.
    ''' </summary>
    Public Shared Function WhileShown(Of T As Form)(act As Action, inspect As Func(Of T, Object), Optional result As DialogResult = DialogResult.Cancel) As Object
        Dim seen As Object = Nothing
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each fm In Application.OpenForms.OfType(Of T)().ToList()
                                    If fm.Visible Then
                                        tm.Stop()
                                        seen = inspect(fm)
                                        fm.DialogResult = result
                                        fm.Close()
                                    End If
                                Next
                            End Sub
        tm.Start()
        Try
            act()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>
    ''' Runs a print job of the program, answering its PrintDialog with OK (the default printer,
    ''' cups-pdf), and checks the PDF that this call printed: the school's name, drawn
    ''' first on the exam prints, carries a mark of this call (other runs print into the same
    ''' ~/PDF), the PDF has the <paramref name="pages"/> the job should produce, and the program
    ''' showed no message box meanwhile.
    ''' </summary>
    Public Shared Sub Printed(act As Action, pages As Integer)
        ' Digits only: pdftotext gives letter pairs such as "ff" back as ligatures.
        Dim mark = "Λύκειο " & (DateTime.Now.Ticks Mod 100000000).ToString("D8")
        Global.Melvirel.mdCopyTablesToPublicVar.Settings_.Rows(0)("SchoolName") = mark
        Messages.Clear()
        Dim since = DateTime.Now
        Dim dialogs As New List(Of String)
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each fm In Application.OpenForms.Cast(Of Form)().ToList()
                                    If fm.Visible AndAlso fm.Modal AndAlso fm.GetType().Name <> "MessageBoxForm" Then
                                        dialogs.Add(fm.GetType().Name & ": " & fm.Text)
                                        ' A preview (the path taken when the dialog is cancelled) would print nothing.
                                        fm.DialogResult = If(TypeOf fm Is PrintPreviewDialog, DialogResult.Cancel, DialogResult.OK)
                                    End If
                                Next
                            End Sub
        tm.Start()
        Try
            act()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
        Pump()
        Assert.DoesNotContain(dialogs, Function(d) d.StartsWith("PrintPreviewDialog"))
        Assert.Empty(Messages)
        Dim pdf = RegistrationHost.WaitForPdf(since, mark)
        If pdf Is Nothing Then Throw New Xunit.Sdk.XunitException("No PDF holding """ & mark & """ was printed.")
        Assert.Equal(pages, RegistrationHost.PdfPages(pdf))
    End Sub

    ''' <summary>
    ''' Runs <paramref name="act"/> and answers the program's Save or Open file dialog (Mono's
    ''' dialog form) as a user does: types <paramref name="path"/> as the file name and presses
    ''' Save or Open.
    ''' </summary>
    Public Shared Sub WithFileDialog(act As Action, path As String)
        Dim answered = False
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each fm In Application.OpenForms.Cast(Of Form)().ToList()
                                    If Not fm.Visible OrElse Not fm.Modal Then Continue For
                                    Dim ok = fm.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "Save" OrElse b.Text = "Open")
                                    Dim name = fm.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) Not c.Items.Cast(Of Object)().Any(Function(i) CStr(i).Contains("*.xml")))
                                    If ok Is Nothing OrElse name Is Nothing Then Continue For
                                    tm.Stop()
                                    answered = True
                                    name.Text = path
                                    ok.PerformClick()
                                Next
                            End Sub
        tm.Start()
        Try
            act()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
        Assert.True(answered, "No file dialog was shown.")
    End Sub

    ''' <summary>The rows of the newest .xlsx that the Excel stand-in saved after <paramref name="since"/> (Office under the temp folder).</summary>
    Public Shared Function ExportedRows(since As DateTime) As List(Of String())
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "Office")
        Dim file = If(IO.Directory.Exists(folder), New IO.DirectoryInfo(folder).GetFiles("*.xlsx").Where(Function(x) x.LastWriteTime >= since.AddSeconds(-1)).OrderByDescending(Function(x) x.LastWriteTime).FirstOrDefault(), Nothing)
        Assert.True(file IsNot Nothing, "No workbook was exported.")
        Dim rows As New List(Of String())
        Using st = IO.File.Open(file.FullName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Using rd = ExcelDataReader.ExcelReaderFactory.CreateReader(st)
                While rd.Read()
                    Dim cells(rd.FieldCount - 1) As String
                    For i = 0 To rd.FieldCount - 1
                        cells(i) = If(rd.GetValue(i) Is Nothing, "", rd.GetValue(i).ToString())
                    Next
                    rows.Add(cells)
                End While
            End Using
        End Using
        Return rows
    End Function

    ''' <summary>The school's name as the exam tests set it; Printed puts a mark of its own print in its place.</summary>
    Public Const School As String = "Λύκειο Δοκιμών Εξετάσεων"
End Class
