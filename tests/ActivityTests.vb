' Drives the activity forms of Melvirel through their controls and checks the database rows and
' grids they leave behind. ActivityFixture.Seed runs at the start of every test and rebuilds its
' pupils, teacher and in-memory tables. Each test then either goes through FrmAddActivity via the
' list or writes an activity straight to the tables with AddActivityRow, and acts on it from
' FrmActivities, FrmDDK, frmActivities_Approve or the categories form. A dialog handler must be
' registered with FormDriver.OnDialog before the button that opens the dialog is clicked, and Pump
' is called after each action so the forms finish their work before the assertions read the
' results. Absences, approvals and the logged-in user are shared database state, so each test sets
' up what it needs after calling Seed.
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The pupils and teacher of the activity tests: class Β6 with three pupils, the activity leader
''' (an administrator, so the ΔΔΚ approval and save-and-approve are open to him) and the in-memory
''' tables as frmMain fills them. Each test makes its own activities, named after the test.
''' </summary>
Public NotInheritable Class ActivityFixture
    ''' <summary>
    ''' The class every seeded pupil belongs to; ClassNode finds the tree node by this exact text,
    ''' and the list and DDK tests match the class column against it.
    ''' </summary>
    Public Const ClassName As String = "Β6"
    ''' <summary>
    ''' Full name of the seeded teacher, who is logged in by Seed and is stored by AddActivityRow as
    ''' the default ActTeacherName and by the approval as ApprovalTeacher.
    ''' </summary>
    Public Const Leader As String = "Αρχηγός Δράσεων"
    ''' <summary>
    ''' Key of the leader's tblUsers row, used to delete the row left by an earlier run before
    ''' inserting it again.
    ''' </summary>
    Public Const LeaderGuid As String = "activity-test-leader"
    ''' <summary>
    ''' Category, subcategory and activity name must match an existing row of Activities_Categories,
    ''' because AddActivityRow looks up the category ID by ActName and Fill types these texts into
    ''' the form's combo boxes.
    ''' </summary>
    Public Const Category As String = "Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY"
    Public Const SubCategory As String = "4. Θέατρο"
    Public Const ActName As String = "Βασικός ρόλος"
    ''' <summary>
    ''' The AMs of the three seeded pupils, in ascending order so they compare directly with the
    ''' sorted result of Participants.
    ''' </summary>
    Public Shared ReadOnly AMs As Integer() = {6201, 6202, 6203}

    ''' <summary>
    ''' Resets the shared database to a known state for one test, so it must be the first call of
    ''' every test; it may be called repeatedly because every insert is preceded by a delete of the
    ''' same rows.
    ''' </summary>
    Public Shared Sub Seed()
        TestHost.Prepare()
        GreekCulture()
        FormDriver.ClearDialogs()
        ' The StudentIDs are read before the Students rows are deleted, because Absence refers to
        ' pupils by StudentID and those rows could not be found afterwards.
        Dim ids = TestHost.Sql("SELECT StudentID FROM Students WHERE AM IN (6201, 6202, 6203)").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToList()
        For Each id In ids
            TestHost.Sql("DELETE FROM Absence WHERE StudentID=@p0", id)
        Next
        ' Approvals and activities are found through Activities_ActAM, so both must be deleted
        ' before the participant rows that the subqueries depend on.
        TestHost.Sql("DELETE FROM Activities_ddk_Approve WHERE ActivityID IN (SELECT ActivityID FROM Activities_ActAM WHERE ActAM IN (6201, 6202, 6203))")
        TestHost.Sql("DELETE FROM Activities WHERE ActivityID IN (SELECT ActivityID FROM Activities_ActAM WHERE ActAM IN (6201, 6202, 6203))")
        TestHost.Sql("DELETE FROM Activities_ActAM WHERE ActAM IN (6201, 6202, 6203)")
        TestHost.Sql("DELETE FROM Students WHERE AM IN (6201, 6202, 6203)")
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (6201, N'Γεωργίου', N'Ελένη', @p0)", ClassName)
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (6202, N'Δημητρίου', N'Κώστας', @p0)", ClassName)
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (6203, N'Ευαγγέλου', N'Μαρία', @p0)", ClassName)
        ' A Students row with the AM_Kanenas AM is added only if none exists, so repeated seeds
        ' never duplicate it.
        TestHost.Sql("IF NOT EXISTS (SELECT * FROM Students WHERE AM=@p0) INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (@p0, N'Κανένας', N'', N'')", Global.Melvirel.MyModule.AM_Kanenas)
        TestHost.Sql("DELETE FROM tblUsers WHERE xGUID=@p0", LeaderGuid)
        TestHost.Sql("DELETE FROM Teachers WHERE FullName=@p0", Leader)
        TestHost.Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'ACT62', @p0)", Leader)
        ' The leader gets privilege 0, while the ordinary teacher of TeacherWithAnAbsenceToday
        ' gets 5; userApproved is 1 for both.
        TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (N'act62', N'Δράσεων', N'Αρχηγός', N'ACT62', N'ΦΑ', N'x', @p0, 0, 1)", LeaderGuid)
        ' The categories are filled through the form's own routine only when the table is empty,
        ' which lets Categories_AreEdited_AndReset leave it empty without breaking later tests.
        If CInt(TestHost.Sql("SELECT COUNT(*) FROM Activities_Categories").Rows(0)(0)) = 0 Then Global.Melvirel.My.MyProject.Forms.FrmActivities_Categories.FillActivitiesWithData()
        ' Every table written above is copied again into the public variables, so forms that read
        ' the copies see the new pupils, teacher and cleared activities instead of those of an
        ' earlier run.
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentChoices_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTeachers_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableActivities_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblDeclareTestTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableAbsence_()
        ' Logging in comes last, after the teacher's Teachers and tblUsers rows exist.
        LogIn(Leader, LeaderGuid)
    End Sub

    ''' <summary>
    ''' Returns the class node from the second level under the tree's first root node (root, then
    ''' groups, then classes); Single fails the test if the class is missing or appears under two
    ''' groups.
    ''' </summary>
    Public Shared Function ClassNode(f As Global.Melvirel.FrmAddActivity) As TreeNode
        Return f.tvStudents.Nodes(0).Nodes.Cast(Of TreeNode).SelectMany(Function(g) g.Nodes.Cast(Of TreeNode)).Single(Function(n) n.Text = ClassName)
    End Function

    ''' <summary>Fills FrmAddActivity as the user does: the category chain, the description and the whole class Β6.</summary>
    Public Shared Sub Fill(f As Global.Melvirel.FrmAddActivity, description As String)
        ' The three category texts are set parent first, the order in which a user picks them.
        f.cbCategory.Text = Category
        f.cbSubCategory.Text = SubCategory
        f.cbActName.Text = ActName
        f.txtActDesc.Text = description
        ' Checking the class node is what puts the class's pupils into the activity; the tests
        ' read the participant count label afterwards.
        ClassNode(f).Checked = True
    End Sub

    ''' <summary>
    ''' MAX picks the newest activity when earlier runs left others with the same description; when
    ''' none matches, the MAX is NULL and CInt on DBNull throws, so the test fails at this point.
    ''' </summary>
    Public Shared Function ActivityId(description As String) As Integer
        Return CInt(TestHost.Sql("SELECT MAX(ActivityID) FROM Activities WHERE ActDesc=@p0", description).Rows(0)(0))
    End Function

    ''' <summary>
    ''' Sorted by ActAM so the result can be compared with literal arrays such as {6201, 6203}.
    ''' </summary>
    Public Shared Function Participants(id As Integer) As Integer()
        Return TestHost.Sql("SELECT ActAM FROM Activities_ActAM WHERE ActivityID=@p0 ORDER BY ActAM", id).Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray()
    End Function

    ''' <summary>An activity as FrmAddActivity saves it, written straight to the tables (for the jobs that start from an existing one).</summary>
    Public Shared Function AddActivityRow(description As String, dates As String, periods As String, Optional includeInDDK As Boolean = True, Optional teacher As String = Leader) As Integer
        ' Rows(0) takes the first category whose third-level name is ActName and throws if the
        ' categories table has none.
        Dim catId = TestHost.Sql("SELECT Activities_CategoryID FROM Activities_Categories WHERE Activity_ThirdName=@p0", ActName).Rows(0)(0)
        Dim id As Integer
        ' A dedicated connection runs the insert and the identity query as one batch on the same
        ' session, which @@IDENTITY needs to return this insert's ID.
        Using cn As New Data.SqlClient.SqlConnection($"Data Source={TestHost.Server};Initial Catalog={Global.Melvirel.MyModule.InitialCatalog};User ID={Global.Melvirel.MyModule.UserID};Password={Global.Melvirel.MyModule.Password}")
            cn.Open()
            ' ActAM holds the participants as a comma list, while the same three pupils also go
            ' into Activities_ActAM below; both forms are written so the stored activity matches
            ' one saved by the form.
            Dim cmd As New Data.SqlClient.SqlCommand("INSERT INTO Activities (ActName, ActDesc, ActPeriod, ActDate, ActTmSynd, ActAM, ActRpt, ActRptText, ActRptString, ActTeacherName, ActSupervisor, ActCategory, NonSchoolTime, DDKGrade, IncludeInDDK, AbsenceSetByClassTeacher, ActCategoryID, ActivityLocked) VALUES (@n, @d, @p, @dt, @c, N'6201,6202,6203', 0, N'', N'', @t, N'', @cat, @ns, @g, @ddk, 0, @cid, 0); SELECT CAST(@@IDENTITY AS int)", cn)
            cmd.Parameters.AddWithValue("@n", ActName)
            cmd.Parameters.AddWithValue("@d", description)
            cmd.Parameters.AddWithValue("@p", periods)
            cmd.Parameters.AddWithValue("@dt", dates)
            cmd.Parameters.AddWithValue("@c", ClassName)
            cmd.Parameters.AddWithValue("@t", teacher)
            cmd.Parameters.AddWithValue("@cat", Category)
            ' Periods "99;99" stand for out of school hours: they set NonSchoolTime to 1, and the
            ' list shows them as out of school hours in AddActivity_OutOfSchoolHours_ForAClass.
            cmd.Parameters.AddWithValue("@ns", If(periods = "99;99", 1, 0))
            ' An activity in the ΔΔΚ gets DDKGrade 2 and IncludeInDDK 1; one left out gets 0 for
            ' both, as the pupil's own activity in the DDK search test does.
            cmd.Parameters.AddWithValue("@g", If(includeInDDK, 2, 0))
            cmd.Parameters.AddWithValue("@ddk", If(includeInDDK, 1, 0))
            cmd.Parameters.AddWithValue("@cid", catId)
            ' ExecuteScalar returns the result of the trailing SELECT, which is the new
            ' ActivityID.
            id = CInt(cmd.ExecuteScalar())
        End Using
        ' One participant row per seeded pupil, not yet absent and with no absence teacher or
        ' date.
        For Each am In AMs
            TestHost.Sql("INSERT INTO Activities_ActAM (ActivityID, ActAM, tstWarned, actAbscent, actAbscentTeacher, AbActDate) VALUES (@p0, @p1, 0, 0, N'', N'')", id, am)
        Next
        ' The activities copy is refreshed so FrmActivities, opened after this call, lists the new
        ' row.
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableActivities_()
        Return id
    End Function

    ''' <summary>
    ''' Prints through the click with the school's name set to the marker (the print dialog answered
    ''' OK) and gives the text of the PDF that holds the marker: other runs print to the same folder,
    ''' and of these prints Mono's printing keeps little more than the school's name.
    ''' </summary>
    Public Shared Function PrintMarked(marker As String, click As Action) As String
        ' The current name is kept so the Finally block can restore it even when the click or the
        ' PDF search throws.
        Dim school = TestHost.Sql("SELECT SchoolName FROM Settings").Rows(0)(0)
        Try
            TestHost.Sql("UPDATE Settings SET SchoolName=@p0", marker)
            ' The settings copy is refreshed after each update, so the print reads the marker and
            ' later tests read the real name again.
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
            Return FormDriver.Printed(click, marker)
        Finally
            TestHost.Sql("UPDATE Settings SET SchoolName=@p0", school)
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        End Try
    End Function
End Class

''' <summary>FrmActivities and FrmAddActivity: the list of activities, a new activity, its recurrence, editing, copying and deletion.</summary>
Public Class ActivityTests

    ''' <summary>
    ''' Finds the list row by its ActivityID cell; SingleOrDefault gives Nothing when the row is
    ''' gone, which the deletion checks rely on.
    ''' </summary>
    Private Shared Function Row(f As Global.Melvirel.FrmActivities, id As Integer) As DataGridViewRow
        Return f.dgvActivities.Rows.Cast(Of DataGridViewRow).SingleOrDefault(Function(r) CInt(r.Cells("ActivityID").Value) = id)
    End Function

    ''' <summary>An out-of-school-hours activity for the whole class, added from the list.</summary>
    <Fact>
    Public Sub AddActivity_OutOfSchoolHours_ForAClass()
        ActivityFixture.Seed()
        Dim f As New Global.Melvirel.FrmActivities(True)
        f.Show()
        Pump()
        Dim count As String = Nothing
        ' The handler is registered before the click that opens FrmAddActivity modally and runs
        ' once the dialog is shown.
        FormDriver.OnDialog(Of Global.Melvirel.FrmAddActivity)(
            Sub(a)
                ActivityFixture.Fill(a, "Θεατρική παράσταση Χριστουγέννων")
                ' The label is read right after the class is checked and before saving, so it
                ' shows the count for the whole class: 3 pupils.
                count = a.lblStudentsInActivity.Text
                a.chkNonSchoolTime.Checked = True
                a.cbDDKGrade.SelectedItem = "2"
                a.cmdSave.PerformClick()
                ' The form is closed only if saving did not close it, so the modal call returns in
                ' either case.
                If a.Visible Then a.Close()
            End Sub)
        f.cmdAddActivity.PerformClick()
        Pump()
        ' Zero pending dialogs proves the handler was called, so the values it captured are real.
        Assert.Equal(0, FormDriver.PendingDialogs)
        Assert.Equal("Συμμετέχουν 3 μαθητές/τριες στη δραστηριότητα.", count)

        Dim id = ActivityFixture.ActivityId("Θεατρική παράσταση Χριστουγέννων")
        Dim act = TestHost.Sql("SELECT * FROM Activities WHERE ActivityID=@p0", id).Rows(0)
        Assert.Equal(ActivityFixture.ActName, act("ActName"))
        Assert.Equal(ActivityFixture.Category, act("ActCategory"))
        Assert.Equal("99;99", act("ActPeriod"))
        ' No date was picked, so the saved date is the server's today in yyyy/MM/dd form.
        Assert.Equal(Global.Melvirel.MyModule.GetDateTimeFromSQLServer().ToString("yyyy/MM/dd"), act("ActDate"))
        Assert.Equal(ActivityFixture.ClassName, act("ActTmSynd"))
        Assert.Equal("6201,6202,6203", act("ActAM"))
        Assert.Equal(ActivityFixture.Leader, act("ActTeacherName"))
        Assert.Equal(1, CInt(act("NonSchoolTime")))
        ' Choosing a ΔΔΚ grade of 2 is saved as DDKGrade 2 with IncludeInDDK 1.
        Assert.Equal(1, CInt(act("IncludeInDDK")))
        Assert.Equal(2, CInt(act("DDKGrade")))
        ' The stored category ID must point back to the row whose third name is the chosen
        ' activity name.
        Dim cat = TestHost.Sql("SELECT Activity_ThirdName FROM Activities_Categories WHERE Activities_CategoryID=@p0", act("ActCategoryID")).Rows(0)
        Assert.Equal(ActivityFixture.ActName, cat(0))
        Assert.Equal({6201, 6202, 6203}, ActivityFixture.Participants(id))

        Dim r = Row(f, id)
        Assert.NotNull(r)
        Assert.Equal("Εκτός ωραρίου σχολείου", r.Cells("Περίοδος(οι)").Value)
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' frmActivityRecurrence builds the rule and FrmAddActivity expands it into the activity's dates:
    ''' every weekday three times from a Friday, and Monday and Wednesday every week four times.
    ''' </summary>
    <Theory>
    <InlineData("WeekDays", "2026/12/18;2026/12/21;2026/12/22", "καθημερινά")>
    <InlineData("Weekly", "2026/12/21;2026/12/23;2026/12/28;2026/12/30", "κάθε 1 εβδομάδες τη(ν)")>
    Public Sub Recurrence_ExpandsIntoTheActivitysDates(kind As String, dates As String, text As String)
        ActivityFixture.Seed()
        Dim description = "Πρόβες θεάτρου " & kind
        ' The My.Forms default instance is used and disposed in the Finally block, so the next use
        ' of My.Forms.FrmAddActivity gets a new form instead of this one.
        Dim f = Global.Melvirel.My.MyProject.Forms.FrmAddActivity
        Dim rule As String = Nothing
        Try
        f.Show()
        Pump()
        ActivityFixture.Fill(f, description)
        f.chkNonSchoolTime.Checked = True
        f.cbDDKGrade.SelectedItem = "2"
        ' The recurrence dialog opens when cbRpt is checked, so its handler must be registered
        ' first.
        FormDriver.OnDialog(Of Global.Melvirel.frmActivityRecurrence)(
            Sub(r)
                ' Weekdays from Friday 18 December, three times, give the 18th, then Monday 21 and
                ' Tuesday 22, skipping the weekend; the weekly rule from Monday 21, four times on
                ' Monday and Wednesday, gives the 21st, 23rd, 28th and 30th.
                If kind = "WeekDays" Then
                    r.rbDaily.Checked = True
                    r.rbDlWeekDays.Checked = True
                    r.dtpStartDate.Value = New Date(2026, 12, 18)
                    r.txtEndAfter.Text = "3"
                Else
                    r.rbWeekly.Checked = True
                    r.rbWklEvery.Checked = True
                    r.txtWklEvery.Text = "1"
                    r.cbWklMon.Checked = True
                    r.cbWklWed.Checked = True
                    r.dtpStartDate.Value = New Date(2026, 12, 21)
                    r.txtEndAfter.Text = "4"
                End If
                r.cmdOk.PerformClick()
                ' The rule string is read from the dialog after OK, so it can be compared with the
                ' label's Tag and the saved ActRptString.
                rule = r.strRecurrence
            End Sub)
        f.cbRpt.Checked = True
        Pump()
        Assert.Equal(0, FormDriver.PendingDialogs)
        Assert.Contains(text, f.lblReccurence.Text)
        Assert.Equal(rule, f.lblReccurence.Tag)
        ' Once a recurrence is set the single date picker is disabled, because the dates come from
        ' the rule.
        Assert.False(f.dtpActDate.Enabled)
        f.cmdSave.PerformClick()
        Pump()
        Finally
            f.Dispose()
        End Try

        ' The description includes the kind, so each InlineData case finds its own activity.
        Dim act = TestHost.Sql("SELECT ActDate, ActRpt, ActRptString FROM Activities WHERE ActivityID=@p0", ActivityFixture.ActivityId(description)).Rows(0)
        Assert.Equal(dates, act("ActDate"))
        Assert.Equal(1, CInt(act("ActRpt")))
        Assert.Equal(rule, act("ActRptString"))
        FormDriver.NoErrors()
    End Sub

    ''' <summary>Editing from the list drops a pupil and changes the description; copying makes a second activity with the same participants; deleting removes it and its participants.</summary>
    <Fact>
    Public Sub EditCopyAndDelete_FromTheList()
        ActivityFixture.Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().ToString("yyyy/MM/dd")
        ' The activity is written directly, already holding all three pupils and the whole class,
        ' so the edit starts from a known record.
        Dim id = ActivityFixture.AddActivityRow("Θεατρικό εργαστήρι", today, "99;99")
        Dim f As New Global.Melvirel.FrmActivities(True)
        f.Show()
        Pump()
        ' Setting CurrentCell picks the activity that the edit, copy and delete buttons act on.
        f.dgvActivities.CurrentCell = Row(f, id).Cells("Όνομα")
        Pump()

        Dim loaded As String = Nothing
        FormDriver.OnDialog(Of Global.Melvirel.FrmAddActivity)(
            Sub(a)
                loaded = a.txtActDesc.Text & " | " & a.cbActName.Text & " | " & a.lblStudentsInActivity.Text
                a.txtActDesc.Text = "Θεατρικό εργαστήρι (αλλαγή)"
                ' Pupil nodes start with the AM and a space, so "6202 " matches exactly one pupil
                ' of the class.
                Dim pupil = ActivityFixture.ClassNode(a).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text.StartsWith("6202 "))
                pupil.Checked = False
                a.cmdSave.PerformClick()
                If a.Visible Then a.Close()
            End Sub)
        f.cmdEditActivity.PerformClick()
        Pump()
        Assert.Equal("Θεατρικό εργαστήρι | " & ActivityFixture.ActName & " | Συμμετέχουν 3 μαθητές/τριες στη δραστηριότητα.", loaded)
        Dim act = TestHost.Sql("SELECT ActDesc, ActAM, ActTmSynd FROM Activities WHERE ActivityID=@p0", id).Rows(0)
        Assert.Equal("Θεατρικό εργαστήρι (αλλαγή)", act("ActDesc"))
        Assert.Equal("6201,6203", act("ActAM"))
        ' With a pupil unchecked the class is no longer taken whole, and ActTmSynd is saved empty
        ' while ActAM keeps the two remaining pupils.
        Assert.Equal("", act("ActTmSynd"))
        Assert.Equal({6201, 6203}, ActivityFixture.Participants(id))
        ' The list shows the new description without being reopened.
        Assert.Equal("Θεατρικό εργαστήρι (αλλαγή)", Row(f, id).Cells("Περιγραφή").Value)

        ' Copy
        f.dgvActivities.CurrentCell = Row(f, id).Cells("Όνομα")
        ' The queued Yes answers the confirmation raised by the copy, before FrmAddActivity opens
        ' with the copied data.
        TestHost.Answers.Enqueue(DialogResult.Yes)
        FormDriver.OnDialog(Of Global.Melvirel.FrmAddActivity)(
            Sub(a)
                a.txtActDesc.Text = "Θεατρικό εργαστήρι (αντίγραφο)"
                a.cmdSave.PerformClick()
                If a.Visible Then a.Close()
            End Sub)
        f.cmdCopyActivity.PerformClick()
        Pump()
        Dim copy = ActivityFixture.ActivityId("Θεατρικό εργαστήρι (αντίγραφο)")
        Assert.NotEqual(id, copy)
        Assert.Equal({6201, 6203}, ActivityFixture.Participants(copy))
        ' The copy takes the participants of the edited original, and the original keeps them too.
        Assert.Equal({6201, 6203}, ActivityFixture.Participants(id))

        ' Delete the copy
        f.dgvActivities.CurrentCell = Row(f, copy).Cells("Όνομα")
        ' The queued Yes confirms the deletion.
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdDeleteActivity.PerformClick()
        Pump()
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM Activities WHERE ActivityID=@p0", copy).Rows(0)(0))
        ' Deleting the activity also removes its Activities_ActAM rows.
        Assert.Empty(ActivityFixture.Participants(copy))
        Assert.Null(Row(f, copy))
        ' Only the copy leaves the list; the original is still there.
        Assert.NotNull(Row(f, id))

        ' A record whose category ID matches no category row (its category kept as " -subcategory")
        ' opens with its own name, not the subcategory's first.
        TestHost.Sql("UPDATE Activities SET ActName=N'Σκηνογράφος', ActCategory=N' -4. Θέατρο', ActCategoryID=0 WHERE ActivityID=@p0", id)
        ' The copy is refreshed so the edit reads the changed record and not the one cached before
        ' the update.
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableActivities_()
        f.dgvActivities.CurrentCell = Row(f, id).Cells("Όνομα")
        FormDriver.OnDialog(Of Global.Melvirel.FrmAddActivity)(
            Sub(a)
                loaded = a.cbSubCategory.Text & " | " & a.cbActName.Text
                ' Closed without saving, because only the loaded texts are checked.
                a.Close()
            End Sub)
        f.cmdEditActivity.PerformClick()
        Pump()
        Assert.Equal("4. Θέατρο | Σκηνογράφος", loaded)
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>An activity in school hours cannot be deleted once absences were recorded for its pupils in its periods.</summary>
    <Fact>
    Public Sub Delete_IsRefused_WhenAbsencesWereRecorded()
        ActivityFixture.Seed()
        Dim day = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        ' Periods 2 to 4 in school hours; the absence below falls in period 3, inside that range,
        ' on the activity's date.
        Dim id = ActivityFixture.AddActivityRow("Επίσκεψη σε μουσείο", day.ToString("yyyy/MM/dd"), "2;3;4")
        TestHost.Sql("INSERT INTO Absence (StudentID, AbDate, TmSynd, Subject, Period, Teacher) VALUES (@p0, @p1, @p2, N'Ιστορία', 3, @p3)", StudentId(6202), day, ActivityFixture.ClassName, ActivityFixture.Leader)
        Dim f As New Global.Melvirel.FrmActivities(True)
        f.Show()
        Pump()
        f.dgvActivities.CurrentCell = Row(f, id).Cells("Όνομα")
        ' Consecutive periods are shown in the list as a range, first to last.
        Assert.Equal("2 - 4", Row(f, id).Cells("Περίοδος(οι)").Value)
        ' No answer is queued for this click: it must stop at the refusal that names the pupil
        ' with the absence, so the row is still there afterwards.
        f.cmdDeleteActivity.PerformClick()
        Pump()
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("6202 Δημητρίου Κώστας") AndAlso m.Contains("Η διαγραφή δεν μπορεί να συνεχίσει."))
        Assert.Equal(1, TestHost.Sql("SELECT COUNT(*) FROM Activities WHERE ActivityID=@p0", id).Rows(0)(0))

        ' With the absence gone, the same click, confirmed with Yes, deletes the activity.
        TestHost.Sql("DELETE FROM Absence WHERE StudentID=@p0", StudentId(6202))
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdDeleteActivity.PerformClick()
        Pump()
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM Activities WHERE ActivityID=@p0", id).Rows(0)(0))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' A second teacher who is not the activity leader; TeacherWithAnAbsenceToday logs in as this
    ''' teacher.
    ''' </summary>
    Private Const Teacher As String = "Καθηγητής Δράσεων"
    Private Const TeacherGuid As String = "activity-test-teacher"

    ''' <summary>An ordinary teacher (privilege 5, no approved duty) at the keyboard, with absence 3 of 6202 recorded today.</summary>
    Private Shared Sub TeacherWithAnAbsenceToday()
        ' The user, teacher and extra-duty rows of an earlier run are deleted first, so the
        ' teacher starts with no duties.
        TestHost.Sql("DELETE FROM tblUsers WHERE xGUID=@p0", TeacherGuid)
        TestHost.Sql("DELETE FROM Teachers WHERE FullName=@p0", Teacher)
        TestHost.Sql("DELETE FROM tblExtraDuties WHERE dtTeacherName=@p0", Teacher)
        TestHost.Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'ACT63', @p0)", Teacher)
        TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (N'act63', N'Δράσεων', N'Καθηγητής', N'ACT63', N'ΦΑ', N'x', @p0, 5, 1)", TeacherGuid)
        ' Teachers and extra duties are copied again before the login, so the login sees the new
        ' teacher and an empty duty list.
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTeachers_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblExtraDuties_()
        LogIn(Teacher, TeacherGuid)
        ' The absence is recorded by the leader, for 6202 in period 3 today, so it falls inside
        ' periods 2 to 4 used by the tests that follow.
        TestHost.Sql("INSERT INTO Absence (StudentID, AbDate, TmSynd, Subject, Period, Teacher) VALUES (@p0, @p1, @p2, N'Ιστορία', 3, @p3)", StudentId(6202), Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date, ActivityFixture.ClassName, ActivityFixture.Leader)
    End Sub

    ''' <summary>
    ''' A teacher without the right to change recorded absences (an ordinary one, or one whose ΔΔΚ
    ''' duty still awaits approval) cannot save an activity in periods where its pupils already have
    ''' absences: the save stops, and no offer to change the absences is made.
    ''' </summary>
    <Fact>
    Public Sub Save_IsRefused_WhenAbsencesWereRecorded_ForATeacherWithoutTheRight()
        ActivityFixture.Seed()
        TeacherWithAnAbsenceToday()
        ' Two passes: first the plain teacher, then the same teacher with a ΔΔΚ-type duty (type
        ' 13) not yet approved; both must be refused.
        For Each pendingDuty In {False, True}
            If pendingDuty Then
                ' dtApproved 0 leaves the duty pending, and the copy is refreshed so the form sees
                ' it.
                TestHost.Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 13, N'', 0)", Teacher)
                Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblExtraDuties_()
            End If
            Dim description = "Επίσκεψη σε εργοστάσιο " & If(pendingDuty, "(καθήκον σε αναμονή)", "")
            ' Messages and answers are cleared each pass, so the assertions only see this pass's
            ' output.
            TestHost.Messages.Clear()
            TestHost.Answers.Clear()
            ' The queued OK and Yes answer any message boxes the save may raise; what is left is
            ' cleared after the click so it cannot answer a later question.
            TestHost.Answers.Enqueue(DialogResult.OK)
            TestHost.Answers.Enqueue(DialogResult.Yes)
            Dim f As New Global.Melvirel.FrmActivities(True)
            f.Show()
            Pump()
            FormDriver.OnDialog(Of Global.Melvirel.FrmAddActivity)(
                Sub(a)
                    ActivityFixture.Fill(a, description)
                    a.cbDDKGrade.SelectedItem = "2"
                    ' Periods 2 to 4 in school hours (NonSchoolTime is not checked) cover period
                    ' 3, where 6202 already has an absence.
                    a.cbFromPer.Text = "2"
                    a.cbToPer.Text = "4"
                    a.cmdSave.PerformClick()
                    If a.Visible Then a.Close()
                End Sub)
            f.cmdAddActivity.PerformClick()
            Pump()
            TestHost.Answers.Clear()
            f.Close()
            f.Dispose()
            Assert.Equal(0, FormDriver.PendingDialogs)
            ' The refusal must name the pupil with the absence, and the offer to change absences
            ' must be missing.
            Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Αδύνατη αποθήκευση") AndAlso m.Contains("6202 Δημητρίου Κώστας") AndAlso m.Contains("έχουν ήδη περαστεί απουσίες"))
            Assert.DoesNotContain(TestHost.Messages, Function(m) m.Contains("έχετε δικαίωμα να αλλάξετε τις απουσίες"))
            ' Nothing with this description was saved.
            Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM Activities WHERE ActDesc=@p0", description).Rows(0)(0))
        Next
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' The same teacher cannot change who is responsible for the absences of his activity once
    ''' absences were recorded in its periods: the activity stays as it was.
    ''' </summary>
    <Fact>
    Public Sub Edit_OfTheAbsenceResponsibility_IsRefused_WhenAbsencesWereRecorded_ForATeacherWithoutTheRight()
        ActivityFixture.Seed()
        TeacherWithAnAbsenceToday()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().ToString("yyyy/MM/dd")
        ' The activity belongs to the logged-in teacher, so the edit is refused because of the
        ' absences and not because of ownership.
        Dim id = ActivityFixture.AddActivityRow("Περίπατος στη φύση", today, "2;3;4", teacher:=Teacher)
        TestHost.Answers.Enqueue(DialogResult.OK)
        TestHost.Answers.Enqueue(DialogResult.Yes)
        Dim f As New Global.Melvirel.FrmActivities(True)
        f.Show()
        Pump()
        f.dgvActivities.CurrentCell = Row(f, id).Cells("Όνομα")
        Pump()
        FormDriver.OnDialog(Of Global.Melvirel.FrmAddActivity)(
            Sub(a)
                ' Only the absence-responsibility flag changes; the pupils and periods stay the
                ' same.
                a.chkAbsenceSetByClassTeacher.Checked = True
                a.cmdSave.PerformClick()
                If a.Visible Then a.Close()
            End Sub)
        f.cmdEditActivity.PerformClick()
        Pump()
        TestHost.Answers.Clear()
        f.Close()
        f.Dispose()
        Assert.Equal(0, FormDriver.PendingDialogs)
        Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Αδύνατη αποθήκευση") AndAlso m.Contains("6202 Δημητρίου Κώστας") AndAlso m.Contains("δεν μπορεί να αλλάξει"))
        Assert.DoesNotContain(TestHost.Messages, Function(m) m.Contains("έχετε δικαίωμα να αλλάξετε τις απουσίες"))
        ' The saved flag is still false, so the refused edit wrote nothing.
        Assert.False(CBool(TestHost.Sql("SELECT AbsenceSetByClassTeacher FROM Activities WHERE ActivityID=@p0", id).Rows(0)(0)))
        FormDriver.NoErrors()
    End Sub

    ''' <summary>The list filtered by date, period, teacher and pupil.</summary>
    <Fact>
    Public Sub List_IsFilteredByDatePeriodTeacherAndPupil()
        ActivityFixture.Seed()
        Dim day = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        ' Activity a is today in periods 2-3, b is tomorrow in 5-6, so the date and period filters
        ' each keep just one of them.
        Dim a = ActivityFixture.AddActivityRow("Ποδόσφαιρο", day.ToString("yyyy/MM/dd"), "2;3")
        Dim b = ActivityFixture.AddActivityRow("Χορωδία", day.AddDays(1).ToString("yyyy/MM/dd"), "5;6")
        ' Pupil 6201 is removed from b only, so filtering by that pupil keeps a alone.
        TestHost.Sql("DELETE FROM Activities_ActAM WHERE ActivityID=@p0 AND ActAM=6201", b)
        Dim f As New Global.Melvirel.FrmActivities(True)
        f.Show()
        Pump()
        ' Returns, in the order a then b, the IDs of the activities whose rows are visible now.
        Dim visible = Function() {a, b}.Where(Function(i) Row(f, i).Visible).ToArray()
        Assert.Equal({a, b}, visible())

        ' Mono refuses to hide the row at the binding's position (Windows does not once CurrentCell is
        ' cleared, as FilterActivities does), so the row that stays visible is clicked first.
        Dim pick = Sub(i As Integer) CType(f.BindingContext(f.dgvActivities.DataSource), CurrencyManager).Position = Row(f, i).Index
        pick(a)
        ' With the date filter on and the picker still at today, only a stays.
        f.chkDate.Checked = True
        Pump()
        Assert.Equal({a}, visible())
        Assert.Contains("Ημερομηνία: ", f.lblFilterText.Text)
        ' b is picked first because it stays visible once the date moves to tomorrow.
        pick(b)
        f.dtpDate.Value = day.AddDays(1)
        Pump()
        Assert.Equal({b}, visible())
        ' The date filter is switched off before the period filter, so b is kept by period 5
        ' alone.
        f.chkDate.Checked = False
        pick(b)
        f.cbPeriod.SelectedItem = "5"
        Pump()
        Assert.Equal({b}, visible())
        Assert.Contains("Περίοδος: 5", f.lblFilterText.Text)
        ' Index 0 clears the period filter, which leaves both rows to the pupil filter.
        f.cbPeriod.SelectedIndex = 0
        pick(a)
        f.cbStudent.SelectedItem = "6201 Γεωργίου Ελένη " & ActivityFixture.ClassName
        Pump()
        Assert.Equal({a}, visible())
        ' After the pupil filter is cleared, filtering by the leader shows both, since
        ' AddActivityRow gives both activities that teacher.
        f.cbStudent.SelectedIndex = 0
        f.cbTeacher.SelectedItem = ActivityFixture.Leader
        Pump()
        Assert.Equal({a, b}, visible())
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>FrmActivities_Absence marks a participant absent on the activity's day.</summary>
    <Fact>
    Public Sub Absence_MarksAParticipantAbsent()
        ActivityFixture.Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().ToString("yyyy/MM/dd")
        ' Out-of-school periods, so the absence form marks the pupil without touching period
        ' absences.
        Dim id = ActivityFixture.AddActivityRow("Εκδρομή στο βουνό", today, "99;99")
        Dim f As New Global.Melvirel.FrmActivities(True)
        f.Show()
        Pump()
        f.dgvActivities.CurrentCell = Row(f, id).Cells("Όνομα")
        Dim counts As String = Nothing
        FormDriver.OnDialog(Of Global.Melvirel.FrmActivities_Absence)(
            Sub(a)
                ' The row is found by its ΑΜ cell; the absent column's cell is made current and
                ' then clicked, as a user would click it.
                Dim r = a.dgvActivity_Absence.Rows.Cast(Of DataGridViewRow).Single(Function(x) CInt(x.Cells("ΑΜ").Value) = 6203)
                a.dgvActivity_Absence.CurrentCell = r.Cells("ΑΠΩΝ/ΑΠΟΥΣΑ")
                Raise(a.dgvActivity_Absence, "OnCellClick", New DataGridViewCellEventArgs(r.Cells("ΑΠΩΝ/ΑΠΟΥΣΑ").ColumnIndex, r.Index))
                ' The labels are read after the click and before saving: 3 participants, 2
                ' present, 1 absent.
                counts = a.lblTotal.Text & "/" & a.lblPresent.Text & "/" & a.lblAbscent.Text
                a.cmdSave.PerformClick()
                If a.Visible Then a.Close()
            End Sub)
        f.cmdAbsence.PerformClick()
        Pump()
        Assert.Equal("3/2/1", counts)
        ' Sorted by ActAM, so index 0 is 6201 and index 2 is 6203, the pupil marked absent.
        Dim rows = TestHost.Sql("SELECT ActAM, actAbscent, actAbscentTeacher, AbActDate FROM Activities_ActAM WHERE ActivityID=@p0 ORDER BY ActAM", id).Rows.Cast(Of DataRow).ToList()
        Assert.False(CBool(rows(0)("actAbscent")))
        Assert.True(CBool(rows(2)("actAbscent")))
        ' The absence records who marked it (the logged-in leader) and the activity's date.
        Assert.Equal(ActivityFixture.Leader, rows(2)("actAbscentTeacher"))
        Assert.Equal(today, rows(2)("AbActDate"))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' The ΔΔΚ approval: frmActivities_Approve lists the ΔΔΚ activities, a tick approves one with the
    ''' approver's name and a comment, and an approved activity can no longer be edited from the list.
    ''' </summary>
    <Fact>
    Public Sub Approve_ActivityForDDK_LocksItsEditing()
        ActivityFixture.Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().ToString("yyyy/MM/dd")
        ' AddActivityRow includes the activity in the ΔΔΚ by default, so it appears in the
        ' approval list.
        Dim id = ActivityFixture.AddActivityRow("Παράσταση για το ΔΔΚ", today, "99;99")
        Dim ap As New Global.Melvirel.frmActivities_Approve
        ap.Show()
        Pump()
        Dim r = ap.dgvActivities.Rows.Cast(Of DataGridViewRow).Single(Function(x) CInt(x.Cells("ActivityID").Value) = id)
        Assert.False(CBool(r.Cells("Εγκρίθηκε").Value))
        ' A content click on the approval cell writes the Activities_ddk_Approve row; Single also
        ' proves exactly one row was made.
        Raise(ap.dgvActivities, "OnCellContentClick", New DataGridViewCellEventArgs(r.Cells("Εγκρίθηκε").ColumnIndex, r.Index))
        Pump()
        Dim appr = TestHost.Sql("SELECT * FROM Activities_ddk_Approve WHERE ActivityID=@p0", id).Rows.Cast(Of DataRow).Single()
        Assert.True(CBool(appr("Approved")))
        Assert.Equal(ActivityFixture.Leader, appr("ApprovalTeacher"))
        Assert.Equal(Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date, CDate(appr("ApprovedDateDate")).Date)
        ' The row is looked up again after the click, since the grid may have been reloaded.
        r = ap.dgvActivities.Rows.Cast(Of DataGridViewRow).Single(Function(x) CInt(x.Cells("ActivityID").Value) = id)
        Assert.True(CBool(r.Cells("Εγκρίθηκε").Value))
        ' The comment typed in the grid is stored in the existing approval row, and the count of 1
        ' proves no second row was added.
        r.Cells("Σχόλια").Value = "Εγκρίνεται με 2 μονάδες"
        Pump()
        Assert.Equal("Εγκρίνεται με 2 μονάδες", TestHost.Sql("SELECT ApprovalComments FROM Activities_ddk_Approve WHERE ActivityID=@p0", id).Rows(0)(0))
        Assert.Equal(1, TestHost.Sql("SELECT COUNT(*) FROM Activities_ddk_Approve WHERE ActivityID=@p0", id).Rows(0)(0))
        ap.Close()
        ap.Dispose()

        Dim f As New Global.Melvirel.FrmActivities(True)
        f.Show()
        Pump()
        f.dgvActivities.CurrentCell = Row(f, id).Cells("Όνομα")
        ' With the activity approved, editing from the list shows a refusal instead of opening
        ' FrmAddActivity, so no dialog handler is registered.
        f.cmdEditActivity.PerformClick()
        Pump()
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η δραστηριότητα έχει ήδη εγκριθεί από τον υπεύθυνο του ΔΔΚ"))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>"Αποθήκευση και Έγκριση ΔΔΚ" saves a new ΔΔΚ activity already approved.</summary>
    <Fact>
    Public Sub SaveAndApprove_NewActivity()
        ActivityFixture.Seed()
        Dim f = Global.Melvirel.My.MyProject.Forms.FrmAddActivity
        Try
            f.Show()
            Pump()
            ActivityFixture.Fill(f, "Χορωδία εκδήλωσης")
            f.chkNonSchoolTime.Checked = True
            f.cbDDKGrade.SelectedItem = "2"
            ' The button is shown for the leader, who may approve.
            Assert.True(f.btnSaveAndApprove.Visible)
            f.btnSaveAndApprove.PerformClick()
            Pump()
        Finally
            f.Dispose()
        End Try
        Dim id = ActivityFixture.ActivityId("Χορωδία εκδήλωσης")
        Dim appr = TestHost.Sql("SELECT * FROM Activities_ddk_Approve WHERE ActivityID=@p0", id).Rows.Cast(Of DataRow).Single()
        Assert.True(CBool(appr("Approved")))
        Assert.Equal(ActivityFixture.Leader, appr("ApprovalTeacher"))
        ' The approval made on save carries the leader's name and an automatic comment.
        Assert.Equal("Αυτόματα με τη Δημιουργία", appr("ApprovalComments"))
        FormDriver.NoErrors()
    End Sub

    ''' <summary>FrmActivities_Categories: a category renamed, one added and one deleted with its button, then all deleted and the built-in list restored.</summary>
    <Fact>
    Public Sub Categories_AreEdited_AndReset()
        ActivityFixture.Seed()
        Dim f As New Global.Melvirel.FrmActivities_Categories
        f.Show()
        Pump()
        Assert.True(f.cmdReset.Visible)
        ' The grid is bound to a DataTable, so edits to the table's rows show up in the grid and
        ' are saved by btnSave.
        Dim table = CType(f.dgvMain.DataSource, DataTable)
        ' The row count before any change is kept, to check that reset restores the same number of
        ' rows.
        Dim builtIn = table.Rows.Count
        Dim globe = table.Rows.Cast(Of DataRow).Single(Function(r) CStr(r("Όνομα Δραστηριότητας")) = "Globe")
        globe("Όνομα Δραστηριότητας") = "Globe 2027"
        ' The new row is skipped because its cells hold no value; the SEMEP row's second cell is
        ' made current, so the delete button removes that row.
        f.dgvMain.CurrentCell = f.dgvMain.Rows.Cast(Of DataGridViewRow).Single(Function(r) Not r.IsNewRow AndAlso CStr(r.Cells("Όνομα Δραστηριότητας").Value) = "SEMEP").Cells(1)
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.btnDelete.PerformClick()
        Pump()
        ' The first column is left as Nothing for the new row; "1,2" is its ddkGrade.
        table.Rows.Add(Nothing, "Κ. ΝΕΑ ΚΑΤΗΓΟΡΙΑ", "1. Ρομποτική", "Διαγωνισμός ρομποτικής", "1,2")
        f.btnSave.PerformClick()
        Pump()
        Dim names = TestHost.Sql("SELECT Activity_ThirdName FROM Activities_Categories").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList()
        Assert.Contains("Globe 2027", names)
        Assert.DoesNotContain("SEMEP", names)
        Assert.Contains("Διαγωνισμός ρομποτικής", names)
        Assert.Equal("1,2", TestHost.Sql("SELECT ddkGrade FROM Activities_Categories WHERE Activity_ThirdName=@p0", "Διαγωνισμός ρομποτικής").Rows(0)(0))

        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdDeleteAll.PerformClick()
        Pump()
        ' The queued No answers the question raised when the now empty table is saved, and the
        ' table is left with no categories.
        TestHost.Answers.Enqueue(DialogResult.No)
        f.btnSave.PerformClick()
        Pump()
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM Activities_Categories").Rows(0)(0))
        ' Reset, confirmed with Yes, brings back the same number of rows as before, with SEMEP
        ' back and the added category gone.
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdReset.PerformClick()
        Pump()
        names = TestHost.Sql("SELECT Activity_ThirdName FROM Activities_Categories").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList()
        Assert.Equal(builtIn, names.Count)
        Assert.Contains("SEMEP", names)
        Assert.DoesNotContain("Διαγωνισμός ρομποτικής", names)
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>The participant list and the action record form (Έντυπο Καταγραφής Δράσης) are printed.</summary>
    <Fact>
    Public Sub Prints_TheParticipantListAndTheActionRecordForm()
        ActivityFixture.Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().ToString("yyyy/MM/dd")
        Dim id = ActivityFixture.AddActivityRow("Ομάδα ρομποτικής του σχολείου", today, "99;99")
        Dim f As New Global.Melvirel.FrmActivities(True)
        f.Show()
        Pump()
        ' Selection is cleared, then the one row is both current and selected, so each print acts
        ' on this activity alone.
        f.dgvActivities.ClearSelection()
        f.dgvActivities.CurrentCell = Row(f, id).Cells("Όνομα")
        Row(f, id).Selected = True
        ' Each print must produce a PDF that holds the school's name.
        Assert.NotNull(FormDriver.Printed(Sub() f.cmdPrintStudentList.PerformClick(), "Σχολείο"))
        Assert.NotNull(FormDriver.Printed(Sub() f.cmdPrintEntypoDrasis.PerformClick(), "Σχολείο"))
        ' Previewed: the date and the periods stand 150 right of the margin, past their labels.
        Dim page = CType(Absences.PreviewPages(Sub() f.cmdPrintStudentList.PerformClick()).First(), Drawing.Bitmap)
        ' The left 200 pixels are cut off, so the search only finds the date and periods and not
        ' their labels.
        Dim values = page.Clone(New Drawing.Rectangle(200, 0, page.Width - 200, page.Height), page.PixelFormat)
        Dim font As New Drawing.Font("Arial", 12, Drawing.FontStyle.Bold Or Drawing.FontStyle.Underline)
        ' The long date is written in the culture Seed sets, and "99 - 99" is how the
        ' out-of-school periods are printed.
        Assert.True(Absences.Shows(values, CDate(today).ToString("dddd, dd MMMM yyyy"), font))
        Assert.True(Absences.Shows(values, "99 - 99", font))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' The participant list of an activity with a pupil marked absent is printed: the absent pupil is
    ''' found by the AM (here a pupil whose AM is another participant's StudentID, as happens in a school).
    ''' </summary>
    <Fact>
    Public Sub ParticipantList_IsPrinted_WithAnAbsentPupil()
        ActivityFixture.Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().ToString("yyyy/MM/dd")
        Dim id = ActivityFixture.AddActivityRow("Επίσκεψη στη Βουλή", today, "99;99")
        ' The new pupil's AM is set to the StudentID of 6201, so a lookup of the absent pupil that
        ' used StudentID instead of AM would land on another participant.
        Dim am = StudentId(6201)
        TestHost.Sql("DELETE FROM Students WHERE AM=@p0", am)
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (@p0, N'Ζήσης', N'Νίκος', N'Β7')", am)
        ' This pupil is added as a fourth participant, already marked absent by the leader today.
        TestHost.Sql("INSERT INTO Activities_ActAM (ActivityID, ActAM, tstWarned, actAbscent, actAbscentTeacher, AbActDate) VALUES (@p0, @p1, 0, 1, @p2, @p3)", id, am, ActivityFixture.Leader, today)
        ' The students copy is refreshed so the print sees the new pupil.
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        Dim f As New Global.Melvirel.FrmActivities(True)
        Try
        f.Show()
        Pump()
        f.dgvActivities.ClearSelection()
        f.dgvActivities.CurrentCell = Row(f, id).Cells("Όνομα")
        Row(f, id).Selected = True
        Assert.NotNull(ActivityFixture.PrintMarked("ACTABSENT1", Sub() f.cmdPrintStudentList.PerformClick()))
        FormDriver.NoErrors()
        Finally
            f.Close()
            f.Dispose()
            ' The extra pupil is removed and the copy refreshed even when an assertion fails, so
            ' later seeds are not disturbed by it.
            TestHost.Sql("DELETE FROM Students WHERE AM=@p0", am)
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        End Try
    End Sub

    ''' <summary>
    ''' FrmDDK's other prints: the class lists, the class grading and a pupil's yearly participation
    ''' report (also the version for the pupil to check) and diploma with the report.
    ''' </summary>
    <Fact>
    Public Sub DDK_PrintsTheClassListsGradingAndParticipation()
        ActivityFixture.Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().ToString("yyyy/MM/dd")
        Dim id = ActivityFixture.AddActivityRow("Περιβαλλοντική ομάδα", today, "99;99")
        ' The approval row is written directly, so the activity counts for the ΔΔΚ prints.
        TestHost.Sql("INSERT INTO Activities_ddk_Approve (ActivityID, Approved, ApprovalTeacher, ApprovalComments, ApprovedDateDate) VALUES (@p0, 1, @p1, N'', GETDATE())", id, ActivityFixture.Leader)
        Dim f As New Global.Melvirel.FrmDDK
        Try
            f.Show()
            Pump()
            ' Showing every class lets Β6 appear in dgvClasses.
            f.chkShowAll.Checked = True
            Pump()
            Dim cls = f.dgvClasses.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Τμήμα").Value) = ActivityFixture.ClassName)
            f.dgvClasses.ClearSelection()
            f.dgvClasses.CurrentCell = cls.Cells(0)
            cls.Selected = True
            Pump()
            ' Each print gets its own marker, so the PDF found is the one this click produced and
            ' not one left by an earlier print.
            Assert.NotNull(ActivityFixture.PrintMarked("DDKCLASS1", Sub() f.cmdPrint.PerformClick()))
            Assert.NotNull(ActivityFixture.PrintMarked("DDKGRADES2", Sub() f.mnuPrint_Class_Grades.PerformClick()))
            ' The class grid and then the pupil grid are set before the pupil prints, since those
            ' act on the current pupil.
            f.dgvStudents.CurrentCell = f.dgvStudents.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("AM").Value) = "6201").Cells("AM")
            f.dgvStudents.CurrentRow.Selected = True
            Pump()
            Assert.NotNull(ActivityFixture.PrintMarked("DDKPUPIL3", Sub() f.cmdPrint_Student_Symmetoxi.PerformClick()))
            Assert.NotNull(ActivityFixture.PrintMarked("DDKCHECK4", Sub() f.cmdPrint_Student_SymmetoxiToVerify.PerformClick()))
            Assert.NotNull(ActivityFixture.PrintMarked("DDKDIPLOMA5", Sub() f.cmdPrint_Student_Diploma_with_analytikh.PerformClick()))
            FormDriver.NoErrors()
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' ΔΔΚ: FrmDDK (opened from the list) shows a pupil's activities; frmDDK_Search lists the pupils
    ''' of the approved activities of a category with their units and opens FrmDDK at the pupil;
    ''' the pupil's diploma is printed.
    ''' </summary>
    <Fact>
    Public Sub DDK_ShowsThePupilsActivities_SearchesAndPrintsTheDiploma()
        ActivityFixture.Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().ToString("yyyy/MM/dd")
        Dim id = ActivityFixture.AddActivityRow("Παράσταση αποφοίτησης", today, "99;99")
        TestHost.Sql("INSERT INTO Activities_ddk_Approve (ActivityID, Approved, ApprovalTeacher, ApprovalComments, ApprovedDateDate) VALUES (@p0, 1, @p1, N'', GETDATE())", id, ActivityFixture.Leader)
        ' And one of pupil 6202 alone, outside the ΔΔΚ.
        Dim own = ActivityFixture.AddActivityRow("Own6202", today, "99;99", False)
        TestHost.Sql("UPDATE Activities SET ActTmSynd=N'', ActAM=N'6202' WHERE ActivityID=@p0", own)
        TestHost.Sql("DELETE FROM Activities_ActAM WHERE ActivityID=@p0 AND ActAM<>6202", own)

        ' Opened from the activity list.
        Dim list As New Global.Melvirel.FrmActivities(True)
        list.Show()
        Pump()
        Dim opened = False
        FormDriver.OnDialog(Of Global.Melvirel.FrmDDK)(
            Sub(d)
                ' When opened from the list, FrmDDK must show its approve and search menus and the
                ' show-all box.
                opened = d.mnuApprove.Visible AndAlso d.mnuSearch.Visible AndAlso d.chkShowAll.Visible
                d.Close()
            End Sub)
        list.cmdDDK.PerformClick()
        Pump()
        Assert.True(opened)
        list.Close()
        list.Dispose()

        Dim f As New Global.Melvirel.FrmDDK
        f.Show()
        Pump()
        f.chkShowAll.Checked = True
        Pump()
        Dim cls = f.dgvClasses.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Τμήμα").Value) = ActivityFixture.ClassName)
        f.dgvClasses.CurrentCell = cls.Cells(0)
        Pump()
        ' The class grid picks Β6, whose three seeded pupils fill the pupil grid.
        Assert.Equal(3, f.dgvStudents.Rows.Count)
        f.dgvStudents.CurrentCell = f.dgvStudents.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("AM").Value) = "6202").Cells("AM")
        Pump()
        Assert.Contains("Δημητρίου Κώστας", f.lblStudentName.Text)
        ' Mono's RichTextBox reads the list's RTF (\ansicpg1253 with Greek letters written as they are)
        ' without the code page, so only the date of the activity can be read back.
        ' The class's activity under the whole-class heading, then the pupil's own under the pupil's.
        Dim listed = f.rtxtActivities.Text.TrimEnd()
        ' Splitting on today's date gives one more piece than there are matches, so the result of
        ' 2 means both of 6202's activities are listed.
        Assert.Equal(2, Split(listed, Global.Melvirel.MyModule.GetDateTimeFromSQLServer().ToString("dd/MM/yyyy")).Length - 1)
        ' The pupil's own activity is listed last.
        Assert.EndsWith("Own6202", listed)
        Assert.Contains("4.", f.rtxtActivities.Text)

        f.dgvStudents.CurrentRow.Selected = True
        Assert.NotNull(FormDriver.Printed(Sub() f.cmdPrint_Student_Diploma.PerformClick(), "Σχολείο"))
        f.Close()
        f.Dispose()

        ' The search by category.
        Dim s As New Global.Melvirel.frmDDK_Search
        s.Show()
        Pump()
        Dim cat = s.dgvActivities.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Activity_ThirdName").Value) = ActivityFixture.ActName)
        Raise(s.dgvActivities, "OnCellContentClick", New DataGridViewCellEventArgs(s.dgvActivities.Columns("Selected").Index, cat.Index))
        Pump()
        Assert.Equal(3, s.dgvStudents.Rows.Count)
        ' Each pupil's ΔΔΚ total is 2, the grade of the one approved activity; the activity of
        ' 6202 alone is not in the ΔΔΚ and adds nothing.
        Assert.All(s.dgvStudents.Rows.Cast(Of DataGridViewRow), Sub(r) Assert.Equal(2, CInt(r.Cells("Σύνολο ΔΔΚ").Value)))
        Dim pupil = s.dgvStudents.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("ΑΜ").Value) = 6203)
        ' Double-clicking pupil 6203 opens FrmDDK at that pupil; the visible FrmDDK is then taken
        ' from the open forms.
        Raise(s.dgvStudents, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, pupil.Index))
        Pump()
        Dim shown = Application.OpenForms.OfType(Of Global.Melvirel.FrmDDK).Single(Function(x) x.Visible)
        Assert.Contains("Ευαγγέλου Μαρία", shown.lblStudentName.Text)
        shown.Close()
        shown.Dispose()
        s.Close()
        s.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>frmActivities_Approve prints the action record form of the chosen ΔΔΚ activity.</summary>
    <Fact>
    Public Sub Approve_PrintsTheActionRecordForm()
        ActivityFixture.Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().ToString("yyyy/MM/dd")
        Dim id = ActivityFixture.AddActivityRow("Εθελοντική δράση για το ΔΔΚ", today, "99;99")
        Dim ap As New Global.Melvirel.frmActivities_Approve
        Try
            ap.Show()
            Pump()
            Dim r = ap.dgvActivities.Rows.Cast(Of DataGridViewRow).Single(Function(x) CInt(x.Cells("ActivityID").Value) = id)
            ap.dgvActivities.CurrentCell = r.Cells("ActivityID")
            ' The marker picks out this print's PDF, whose text must contain the form's title.
            Dim text = ActivityFixture.PrintMarked("APPROVEFORM1", Sub() ap.cmdPrintEntypoDrasis.PerformClick())
            Assert.NotNull(text)
            Assert.Contains("ΕΝΤΥΠΟ ΚΑΤΑΓΡΑΦΗΣ ΔΡΑΣΗΣ", text)
            FormDriver.NoErrors()
        Finally
            ap.Close()
            ap.Dispose()
        End Try
    End Sub
End Class
