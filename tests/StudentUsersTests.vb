Imports Xunit
Imports Melvirel

''' <summary>
''' frmStudentUsers_CreateCodes: verification codes for the parents' web portal, one per pupil,
''' one shared by several pupils, one shared by siblings (same parent's mobile), codes for a
''' teacher, and their deletion.
''' </summary>
Public Class StudentUsersTests

    Private Shared Function Node(nodes As TreeNodeCollection, text As String) As TreeNode
        For Each n As TreeNode In nodes
            If n.Text = text Then Return n
            Dim found = Node(n.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Shared Function Codes(am As Integer) As DataTable
        Return TestHost.Sql("SELECT isTeacher, UserID, StudentID, StudentVerificationPassPhrase FROM tblStudentUsers_UserMappings WHERE StudentAM=@p0 ORDER BY tblStudentUsers_UserMappingsID", am)
    End Function

    <Fact>
    Public Sub CreateCodes_SingleSharedSiblingsAndTeacher_ThenDelete()
        RegistrationHost.Seed()
        TestHost.Sql("DELETE FROM tblStudentUsers_UserMappings WHERE StudentAM IN (8501, 8502, 8503)")
        For Each s In {({"8501", "Ανδρέου", "Άρτεμις", "Α85", "99850101"}), ({"8502", "Βαρνάβα", "Λουκάς", "Α85", "99850201"}), ({"8503", "Ανδρέου", "Στέφανος", "Β85", "99850101"})}
            TestHost.Sql("DELETE FROM Students WHERE AM=@p0", s(0))
            TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", s(0))
            TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (@p0, @p1, @p2, @p3, N'')", s(0), s(1), s(2), s(3))
            TestHost.Sql("INSERT INTO tblRegistration_Students (AM, LastName, FirstName, F_MobPhone, M_MobPhone, StMobNo) VALUES (@p0, @p1, @p2, @p3, N'', N'')", s(0), s(1), s(2), s(4))
        Next
        RegistrationHost.Reload()
        Dim ids = TestHost.Sql("SELECT AM, StudentID FROM Students WHERE AM IN (8501, 8502, 8503)").Rows.Cast(Of DataRow).ToDictionary(Function(r) CInt(r("AM")), Function(r) CInt(r("StudentID")))

        Dim f As New frmStudentUsers_CreateCodes
        f.Show()
        Application.DoEvents()
        Assert.NotNull(Node(f.tvStudents.Nodes, "Τάξη Α"))
        Dim n8501 = Node(f.tvStudents.Nodes, "8501 Ανδρέου Άρτεμις")

        ' One code for one pupil; the pupil's entry in the alphabetical list is ticked with it.
        n8501.Checked = True
        Assert.True(Node(f.tvStudents.Nodes, "8501 Ανδρέου Άρτεμις (Α85)").Checked)
        Assert.Equal("Έχετε επιλέξει 1 μαθητές/τριες.", f.lblSelectedStudents.Text)
        f.btnCreateSingle.PerformClick()
        Application.DoEvents()
        Dim c1 = Codes(8501).Rows.Cast(Of DataRow).Single()
        Assert.Equal(0, CInt(c1("isTeacher")))
        Assert.Equal(ids(8501), CInt(c1("StudentID")))
        Assert.Equal(13, CStr(c1("StudentVerificationPassPhrase")).Length)
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η δημιουργία κωδικών ολοκληρώθηκε με επιτυχία."))
        Assert.False(n8501.Checked)

        ' One code shared by a whole class.
        Node(f.tvStudents.Nodes, "Α85").Checked = True
        f.btnCreateMultiple.PerformClick()
        Application.DoEvents()
        Dim shared1 = Codes(8501).Rows(1)("StudentVerificationPassPhrase")
        Assert.Equal(shared1, Codes(8502).Rows(0)("StudentVerificationPassPhrase"))
        Assert.NotEqual(c1("StudentVerificationPassPhrase"), shared1)

        ' Siblings (the same father's mobile) get one code even when only one is ticked.
        f.chkSameForSiblings.Checked = True
        Node(f.tvStudents.Nodes, "8503 Ανδρέου Στέφανος").Checked = True
        f.btnCreateSingle.PerformClick()
        Application.DoEvents()
        Dim c3 = Codes(8503).Rows.Cast(Of DataRow).Single()
        Assert.Equal(c3("StudentVerificationPassPhrase"), Codes(8501).Rows(2)("StudentVerificationPassPhrase"))
        f.chkSameForSiblings.Checked = False

        ' A teacher gets access to a pupil through the teacher's own user.
        Dim usersID = CInt(TestHost.Sql("SELECT UsersID FROM tblUsers WHERE userPMP=@p0", RegistrationHost.TeacherPMP).Rows(0)(0))
        f.cmbTeachers.SelectedValue = usersID
        Node(f.tvStudents.Nodes, "8502 Βαρνάβα Λουκάς").Checked = True
        f.btnCreateForTeacher.PerformClick()
        Application.DoEvents()
        Dim t = Codes(8502).Rows.Cast(Of DataRow).Single(Function(r) CInt(r("isTeacher")) = 1)
        Assert.Equal(usersID, CInt(t("UserID")))

        ' Delete the code of the sibling pair through the pass phrase: both rows go.
        Dim row = f.dgvStudentUserCodes.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("Κωδικός Επαλήθευσης").Value.ToString() = CStr(c3("StudentVerificationPassPhrase")))
        f.dgvStudentUserCodes.CurrentCell = row.Cells("ΑΜ")
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.btnDeleteAllPassPhrase.PerformClick()
        Application.DoEvents()
        Assert.Equal(0, Codes(8503).Rows.Count)
        Assert.Equal(2, Codes(8501).Rows.Count)

        ' Delete one selected code.
        row = f.dgvStudentUserCodes.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("Κωδικός Επαλήθευσης").Value.ToString() = CStr(c1("StudentVerificationPassPhrase")))
        f.dgvStudentUserCodes.ClearSelection()
        row.Selected = True
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.btnDelete.PerformClick()
        Application.DoEvents()
        Assert.Equal(1, Codes(8501).Rows.Count)

        ' Delete all.
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.btnDeleteAll.PerformClick()
        Application.DoEvents()
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblStudentUsers_UserMappings").Rows(0)(0))
        Assert.Equal(0, f.dgvStudentUserCodes.Rows.Count)
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' A selected code shows the pupil's phones and the SMS that carried the code; Print gives
    ''' one page of instructions per selected code on the default printer (cups-pdf). The portal's
    ''' address is asked of the central server, here at a closed port of 127.0.0.1, so the
    ''' program's default address is used.
    ''' </summary>
    <Fact>
    Public Sub Codes_ContactsSmsHistoryAndPrintedInstructions()
        RegistrationHost.Seed()
        Global.Melvirel.My.MySettings.Default.PublicIPUrl = "http://127.0.0.1:9/"
        Global.Melvirel.My.MySettings.Default.PublicIPUrl2 = "http://127.0.0.1:9/"
        Global.Melvirel.My.MySettings.Default.PublicIPResolver = "127.0.0.1"
        Dim dsPublic = Global.Melvirel.My.MySettings.Default.DS_Public
        Global.Melvirel.My.MySettings.Default.DS_Public = "127.0.0.1\SQLEXPRESS,9"
        MyModule.DS_Public = "127.0.0.1\SQLEXPRESS,9"
        Try
            TestHost.Sql("DELETE FROM tblStudentUsers_UserMappings WHERE StudentAM IN (8511, 8512)")
            For Each s In {({"8511", "Ζαχαρίου", "Ειρήνη", "99851101"}), ({"8512", "Θεοχάρους", "Άδωνις", "99851201"})}
                TestHost.Sql("DELETE FROM Students WHERE AM=@p0", s(0))
                TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", s(0))
                TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (@p0, @p1, @p2, N'Γ85', N'')", s(0), s(1), s(2))
                TestHost.Sql("INSERT INTO tblRegistration_Students (AM, LastName, FirstName, FatherName, F_MobPhone, M_MobPhone, StMobNo) VALUES (@p0, @p1, @p2, N'Κώστας', @p3, N'', N'')", s(0), s(1), s(2), s(3))
            Next
            RegistrationHost.Reload()
            Dim f As New frmStudentUsers_CreateCodes
            f.Show()
            Application.DoEvents()
            Node(f.tvStudents.Nodes, "Γ85").Checked = True
            f.btnCreateSingle.PerformClick()
            Application.DoEvents()
            Dim code = CStr(Codes(8511).Rows(0)("StudentVerificationPassPhrase"))
            ' The SMS that carried the code, to the father's mobile.
            Dim id = CInt(TestHost.Sql("INSERT INTO tblMessage (MessageText, DateTimeToDeliver) VALUES (@p0, '2026/12/01 10:00'); SELECT CAST(@@IDENTITY AS int)", "Κωδικός επαλήθευσης: " & code).Rows(0)(0))
            TestHost.Sql("INSERT INTO tblMessageRecepient (MessageID, RecepientPhone) VALUES (@p0, N'99851101')", id)

            Dim rows = f.dgvStudentUserCodes.Rows.Cast(Of DataGridViewRow).Where(Function(r) {"8511", "8512"}.Contains(r.Cells("ΑΜ").Value.ToString())).ToList()
            f.dgvStudentUserCodes.CurrentCell = rows(0).Cells("ΑΜ")
            Application.DoEvents()
            Dim details = f.rtbStudentContactDetails.Text
            Assert.Contains("Κινητό Πατέρα: 99851101", details)
            Assert.Contains("Στάληκε SMS στο τηλέφωνο:", details)
            Assert.Contains("99851101 - Πατέρα - Κώστας", details)

            f.dgvStudentUserCodes.ClearSelection()
            For Each r In rows
                r.Selected = True
            Next
            Dim since = DateTime.Now
            RegistrationHost.PrintDialogOK()
            f.btnPrint.PerformClick()
            Application.DoEvents()
            ' Text drawn in layout rectangles does not reach the PDF (see RegistrationTests), so the
            ' job is told by its two pages without text.
            Dim pdf = RegistrationHost.WaitForPdf(since, Function(p) RegistrationHost.PdfPages(p) = 2 AndAlso RegistrationHost.PdfText(p).Trim() = "")
            Assert.NotNull(pdf)

            ' SMS: frmSMS opens with the instructions and the code, the pupil ticked in its contacts.
            TestHost.Sql("DELETE FROM tblSMSGroups")
            TestHost.Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'1.', N'Μαθητές', N''), (N'1.1.', N'Γ85', N''), (N'1.1.1.', N'8511 Ζαχαρίου Ειρήνη', N'')")
            f.dgvStudentUserCodes.ClearSelection()
            f.dgvStudentUserCodes.CurrentCell = rows(0).Cells("ΑΜ")
            Dim sms As String = Nothing
            Dim ticked As Boolean = False
            RegistrationHost.WhenShown(Of frmSMS)(
                Sub(s)
                    sms = s.txtSMS.Text
                    ticked = s.tvContacts.Nodes(0).Nodes(0).Nodes(0).Checked
                    s.Close()
                End Sub)
            f.btnSMS.PerformClick()
            Application.DoEvents()
            Assert.Contains("http://www.schoolportal.example/", sms)
            Assert.EndsWith(code, sms)
            Assert.True(ticked)
            TestHost.Sql("DELETE FROM tblSMSGroups")
            f.Close()
            f.Dispose()
        Finally
            Global.Melvirel.My.MySettings.Default.DS_Public = dsPublic
        End Try
    End Sub

    ''' <summary>A school with no pupils yet (a new installation): the window opens with the tree's root and its alphabetical list.</summary>
    <Fact>
    Public Sub CreateCodes_OpensOnASchoolWithoutPupils()
        Using TestHost.OwnCatalog()
            RegistrationHost.Seed()
            Dim f As New frmStudentUsers_CreateCodes
            f.Show()
            Application.DoEvents()
            Assert.NotNull(Node(f.tvStudents.Nodes, "Αλφαβητικά"))
            f.Close()
            f.Dispose()
        End Using
    End Sub

    ''' <summary>Print dialog cancelled, the instructions are previewed; printed from the preview, each selected code still gets its page.</summary>
    <Fact>
    Public Sub PrintFromPreview_GivesEachSelectedCodeItsPage()
        RegistrationHost.Seed()
        TestHost.Sql("DELETE FROM tblStudentUsers_UserMappings WHERE StudentAM IN (8521, 8522)")
        For Each s In {({"8521", "Ιωαννίδου", "Ελπίδα"}), ({"8522", "Καλλέργη", "Νεφέλη"})}
            TestHost.Sql("DELETE FROM Students WHERE AM=@p0", s(0))
            TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (@p0, @p1, @p2, N'Δ85', N'')", s(0), s(1), s(2))
        Next
        RegistrationHost.Reload()
        Dim f As New frmStudentUsers_CreateCodes
        f.Show()
        Application.DoEvents()
        Node(f.tvStudents.Nodes, "Δ85").Checked = True
        f.btnCreateSingle.PerformClick()
        Application.DoEvents()
        Dim rows = f.dgvStudentUserCodes.Rows.Cast(Of DataGridViewRow).Where(Function(r) {"8521", "8522"}.Contains(r.Cells("ΑΜ").Value.ToString())).ToList()
        f.dgvStudentUserCodes.CurrentCell = rows(0).Cells("ΑΜ")
        f.dgvStudentUserCodes.ClearSelection()
        rows.ForEach(Sub(r) r.Selected = True)
        Dim pages As New List(Of Integer)
        RegistrationHost.WhenShown(Function(d) d.GetType().Name = "DialogForm" AndAlso d.Text = "Print", Sub(d) CType(d.CancelButton, Button).PerformClick())
        RegistrationHost.WhenShown(Of PrintPreviewDialog)(
            Sub(p)
                For i = 1 To 2
                    Dim pc As New Drawing.Printing.PreviewPrintController
                    p.Document.PrintController = pc
                    p.Document.Print()
                    pages.Add(pc.GetPreviewPageInfo().Length)
                Next
                p.Close()
            End Sub)
        f.btnPrint.PerformClick()
        Application.DoEvents()
        f.Close()
        f.Dispose()
        Assert.Equal({2, 2}, pages.ToArray())
    End Sub
End Class
