Imports Xunit
Imports Melvirel

''' <summary>
''' frmRegistration_RegisterStudent: a new registration with parents, siblings, registration and
''' custom field saved, opened again through frmRegistration_OpenStudent, and deleted.
''' </summary>
Public Class RegistrationTests
    Private Const CustomFieldCode As Integer = 81

    Private Shared Sub Seed()
        RegistrationHost.Seed()
        TestHost.Sql("DELETE FROM tblRegistration_CustomFields WHERE CustomFieldCode=@p0", CustomFieldCode)
        TestHost.Sql("INSERT INTO tblRegistration_CustomFields (CustomFieldCode, CustomFieldLongText, CustomFieldOrder, CustomFieldType, CustomFieldEnabled) VALUES (@p0, N'Συμμετοχή στη χορωδία', 1, 1, 1)", CustomFieldCode)
    End Sub

    <Fact>
    Public Sub NewRegistration_SaveOpenAndDelete()
        Seed()
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        RegistrationHost.FillNewStudent(f, "8101", "Χριστοδούλου")
        f.mnuFile_Save.PerformClick()
        Application.DoEvents()
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η αποθήκευση ολοκληρώθηκε με επιτυχία"))

        Dim st = TestHost.Sql("SELECT * FROM tblRegistration_Students WHERE AM=8101").Rows.Cast(Of DataRow).Single()
        Assert.Equal("Χριστοδούλου", st("LastName"))
        Assert.Equal("Λευκωσία", st("TownVillage"))
        Assert.Equal(5, CInt(st("DefaultTel")))
        Assert.Equal("Θετική", st("OMP"))
        Assert.Equal(CInt(st("tblRegistration_StudentsID")), f._StudentID)

        Dim reg = TestHost.Sql("SELECT * FROM tblRegistration_Registration WHERE AM=8101").Rows.Cast(Of DataRow).Single()
        Assert.Equal("Α1", reg("Class"))
        Assert.Equal(RegistrationHost.SchoolYear(), reg("SchoolYear"))
        Assert.Equal("Α-8101", reg("ReceiptNo"))
        Assert.Equal("Θετική", reg("OMP"))
        Assert.Equal("Μαρία Ιωάννου", reg("Registrant"))

        Dim siblings = TestHost.Sql("SELECT BrotherName, YearOfBirth FROM tblRegistration_OtherInfo WHERE AM=8101 AND BrotherName<>'' ORDER BY YearOfBirth")
        Assert.Equal(2, siblings.Rows.Count)
        Assert.Equal("Μαρία Χριστοδούλου", siblings.Rows(0)("BrotherName"))
        Assert.Equal("Θεία", TestHost.Sql("SELECT ContactRelationship FROM tblRegistration_OtherInfo WHERE AM=8101 AND ContactPerson=N'Άννα Κυριάκου'").Rows(0)(0))
        Assert.True(CBool(TestHost.Sql("SELECT CustomFieldAns FROM tblRegistration_OtherInfo WHERE AM=8101 AND CustomFieldCode=@p0", CustomFieldCode).Rows(0)(0)))
        f.Close()
        f.Dispose()

        ' Opened again through File > Open: frmRegistration_OpenStudent lists it once "show all" is ticked.
        Dim g As New frmRegistration_RegisterStudent
        g.Show()
        Application.DoEvents()
        RegistrationHost.WhenShown(Of frmRegistration_OpenStudent)(
            Sub(o)
                o.chkShowAll.Checked = True
                o.txtSearch.Text = "Χριστοδούλου"
                o.dgvOpen.CurrentCell = o.dgvOpen.Rows(0).Cells("AM")
                CallPrivate(o, "DgvOpen_CellDoubleClick", Nothing, Nothing)
            End Sub)
        g.mnuFile_Open.PerformClick()
        Application.DoEvents()
        Assert.Equal(CInt(st("tblRegistration_StudentsID")), g._StudentID)
        Assert.Equal("Χριστοδούλου", g.txtLastName.Text)
        Assert.Equal("8101", g.txtStudentAM.Text)
        Assert.Equal("Α1", g.cmbClass.Text)
        Assert.Equal("Α-8101", g.txtReceiptNo.Text)
        Assert.Equal(2, g.dgvChildDetails.Rows.Count)
        Assert.Equal("Πέτρος Χριστοδούλου", g.dgvChildDetails.Rows(1).Cells(0).Value)
        Assert.True(g.chkCustomField1_Yes.Checked)
        Assert.True(g.cbFather.Checked AndAlso g.cbMother.Checked)

        ' Delete the student: all its rows go.
        TestHost.Answers.Enqueue(DialogResult.Yes)
        g.mnuFile_Delete_Student.PerformClick()
        Application.DoEvents()
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Students WHERE AM=8101").Rows(0)(0))
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Registration WHERE AM=8101").Rows(0)(0))
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_OtherInfo WHERE AM=8101").Rows(0)(0))
        Assert.Equal(-1, g._StudentID)
        Assert.Equal("", g.txtLastName.Text)
        g.Close()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' The registration card (Settings.CardToPrint 3, the 2018 limited card) goes through the
    ''' print dialog to the default printer, cups-pdf: pages 1-3, the custom-fields page, the
    ''' registration page and the closing page. libgdiplus places text drawn in a layout
    ''' rectangle on a printer page off its rectangle (it clips away), so of the card's text only
    ''' the school name and the custom-fields heading reach the PDF; the school name, unique to the
    ''' test, tells this job's PDF from other runs'.
    ''' </summary>
    <Fact>
    Public Sub PrintCard_DefaultCardIsPrintedAsPdf()
        Seed()
        Dim restore = RegistrationHost.PrintSettings("Λύκειο8102")
        Try
            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            RegistrationHost.FillNewStudent(f, "8102", "Ευαγγέλου")
            f.mnuFile_Save.PerformClick()
            Dim since = DateTime.Now
            RegistrationHost.PrintDialogOK()
            f.ToolStripFile_Print.PerformClick()
            Application.DoEvents()
            Dim pdf = RegistrationHost.WaitForPdf(since, "Λύκειο8102")
            Assert.NotNull(pdf)
            Assert.Equal(6, RegistrationHost.PdfPages(pdf))
            Assert.Contains("Γενικές Ερωτήσεις", RegistrationHost.PdfText(pdf))
            f.Close()
            f.Dispose()
        Finally
            restore()
        End Try
    End Sub

    ''' <summary>A stored student with last year's registration (class A) and this year's (class B), as SaveChanges writes them.</summary>
    Private Shared Function SeedTwoYears(am As Integer, lastName As String) As Integer
        TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", am)
        TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=@p0", am)
        TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=@p0", am)
        TestHost.Sql("INSERT INTO tblRegistration_Students (AM, ID, Sex, LastName, FirstName, FatherName, MotherName, BirthPlace, DateOfBirth, HomeAddress, PostalCode, TownVillage, F_MobPhone, M_MobPhone, StMobNo, DefaultTel, OMP, OriginatingSchool) " &
                     "VALUES (@p0, N'', N'Θ', @p1, N'Άννα', N'Ανδρέας', N'Σοφία', N'Λεμεσός', '2011/03/04', N'Οδός Ερμού 3', N'3010', N'Λεμεσός', N'99000001', N'', N'', 2, N'Κλασική', N'')", am, lastName)
        Dim row = "INSERT INTO tblRegistration_Registration (AM, Class, Segment, SchoolYear, RegistrationNumber, SchoolOfOrigin, Promoted, Katetaxthi, TransferSubjects, Comments, ReceiptNo, RegDate, Registrant, reSchoolYear, reSegment, reRegDate, reRegistrant, reReceiptNo, ExcursionReceiptNo, ExcursionreReceiptNo, OMP, FinalGrade, Stasimos, reOMP) " &
                  "VALUES (@p0, @p1, N'', @p2, @p0, N'Σχολείο', 1, 0, N'', N'', @p3, @p4, N'Ιωάννου Μαρία', N'', N'', '1900/01/01', N'', N'', N'', N'', N'Κλασική', 0, 0, N'')"
        TestHost.Sql(row, am, "Α1", RegistrationHost.SchoolYear(-1), "R-" & am & "-1", MyModule.GetDateTimeFromSQLServer().AddYears(-1).ToString("yyyy/MM/dd"))
        TestHost.Sql(row, am, "Β1", RegistrationHost.SchoolYear(), "R-" & am & "-2", MyModule.GetDateTimeFromSQLServer().ToString("yyyy/MM/dd"))
        Return CInt(TestHost.Sql("SELECT tblRegistration_StudentsID FROM tblRegistration_Students WHERE AM=@p0", am).Rows(0)(0))
    End Function

    ''' <summary>File > Delete > Registration removes this school year's registration only; last year's stays.</summary>
    <Fact>
    Public Sub DeleteRegistration_RemovesOnlyThisYearsRegistration()
        Seed()
        Dim id = SeedTwoYears(8103, "Κωνσταντίνου")
        Dim f As New frmRegistration_RegisterStudent With {._StudentID = id}
        f.Show()
        Application.DoEvents()
        Assert.Equal("Κωνσταντίνου", f.txtLastName.Text)
        Assert.Equal("Α1", f.cmbClass.Text)
        Assert.Equal("Β1", f.cmbClass2.Text)
        Assert.Equal("R-8103-2", f.txtReceiptNo2.Text)

        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.mnuFile_Delete_Registration.PerformClick()
        Application.DoEvents()
        Dim left = TestHost.Sql("SELECT SchoolYear, Class FROM tblRegistration_Registration WHERE AM=8103")
        Assert.Equal(1, left.Rows.Count)
        Assert.Equal(RegistrationHost.SchoolYear(-1), left.Rows(0)("SchoolYear"))
        Assert.Equal(1, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Students WHERE AM=8103").Rows(0)(0))
        Assert.Equal(id, f._StudentID)
        Assert.Equal("", f.txtReceiptNo2.Text)
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' A pupil with only last year's registration: the track (ΟΜΠ) changed in the form goes into
    ''' the student row, while last year's registration keeps the track it was stored with.
    ''' </summary>
    <Fact>
    Public Sub Save_PastYearPupil_StoresTheEditedTrack()
        Seed()
        Dim id = SeedTwoYears(8110, "Θεοδώρου")
        TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=8110 AND SchoolYear=@p0", RegistrationHost.SchoolYear())
        Dim f As New frmRegistration_RegisterStudent With {._StudentID = id}
        f.Show()
        Application.DoEvents()
        Assert.Equal("Κλασική", f.txtOMP.Text)
        f.txtOMP.Text = "Θετική"
        TestHost.Messages.Clear()
        f.mnuFile_Save.PerformClick()
        Application.DoEvents()
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η αποθήκευση ολοκληρώθηκε με επιτυχία"))
        Assert.Equal("Θετική", TestHost.Sql("SELECT OMP FROM tblRegistration_Students WHERE AM=8110").Rows(0)(0))
        Assert.Equal("Κλασική", TestHost.Sql("SELECT OMP FROM tblRegistration_Registration WHERE AM=8110").Rows(0)(0))
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' The registration number (AM) rules of ValidateDataBeforeSaving: a number another student
    ''' holds, a number that is not a number, and differing numbers in the three registrations each
    ''' stop the save with the program's message and write nothing.
    ''' </summary>
    <Fact>
    Public Sub Save_RefusesDuplicateNonNumericAndDifferingRegistrationNumbers()
        Seed()
        SeedTwoYears(8104, "Γεωργίου")
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        RegistrationHost.FillNewStudent(f, "8105", "Σάββα")

        TestHost.Messages.Clear()
        f.txtStudentAM.Text = "8104"
        Application.DoEvents()
        Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Διπλός Αριθμός Μητρώου") AndAlso m.Contains("8104 Γεωργίου Άννα") AndAlso m.Contains("Ιωάννου Μαρία"))
        f.txtRegistrationNumber.Text = "8104"
        f.txtRegistrationNumber2.Text = "8104"
        f.txtRegistrationNumber3.Text = "8104"
        f.mnuFile_Save.PerformClick()
        Application.DoEvents()
        Assert.Equal(1, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Students WHERE AM=8104").Rows(0)(0))
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Students WHERE LastName=N'Σάββα'").Rows(0)(0))

        TestHost.Messages.Clear()
        f.txtStudentAM.Text = "81Α5"
        f.mnuFile_Save.PerformClick()
        Application.DoEvents()
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Ο ΑΜ πρέπει να είναι αριθμός."))

        TestHost.Messages.Clear()
        f.txtStudentAM.Text = "8105"
        f.txtRegistrationNumber2.Text = "8106"
        f.mnuFile_Save.PerformClick()
        Application.DoEvents()
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Έχετε καταχωρήσει διαφορετικό ΑΜ σε κάποια από τις τρεις εγγραφές"))
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Students WHERE LastName=N'Σάββα'").Rows(0)(0))

        ' Corrected, it saves under 8105.
        f.txtRegistrationNumber2.Text = "8105"
        f.mnuFile_Save.PerformClick()
        Application.DoEvents()
        Assert.Equal(8105, CInt(TestHost.Sql("SELECT AM FROM tblRegistration_Students WHERE LastName=N'Σάββα'").Rows(0)(0)))
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Test mode: Settings > Start testing copies the four registration tables to *_Testing and
    ''' turns the form red; what is registered meanwhile is dropped by Settings > End testing,
    ''' which puts the copied rows back and drops the copies.
    ''' </summary>
    <Fact>
    Public Sub TestMode_CopiesTablesAndRestoresThemAtTheEnd()
        Seed()
        SeedTwoYears(8107, "Λοΐζου")
        Dim before = TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Students").Rows(0)(0)
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        f.mnuSettings.PerformClick()
        Assert.True(f.mnuSettings_StartTesting.Enabled)
        Assert.False(f.mnuSettings_EndTesting.Enabled)

        f.mnuSettings_StartTesting.PerformClick()
        Application.DoEvents()
        Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Δοκιμαστική Περίοδος"))
        Assert.Equal(Drawing.Color.Red, f.BackColor)
        For Each t In {"tblRegistration_Students", "tblRegistration_Registration", "tblRegistration_OtherInfo", "tblRegistration_CustomFields"}
            Assert.Equal(TestHost.Sql("SELECT COUNT(*) FROM " & t).Rows(0)(0), TestHost.Sql("SELECT COUNT(*) FROM " & t & "_Testing").Rows(0)(0))
        Next
        f.mnuSettings.PerformClick()
        Assert.False(f.mnuSettings_StartTesting.Enabled)
        Assert.True(f.mnuSettings_EndTesting.Enabled)

        ' A practice registration and a practice deletion.
        RegistrationHost.FillNewStudent(f, "8108", "Δοκιμαστικός")
        f.mnuFile_Save.PerformClick()
        TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=8107")
        Assert.Equal(1, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Students WHERE AM=8108").Rows(0)(0))

        f.mnuSettings_EndTesting.PerformClick()
        Application.DoEvents()
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Students WHERE AM=8108").Rows(0)(0))
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Registration WHERE AM=8108").Rows(0)(0))
        Assert.Equal(2, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Registration WHERE AM=8107").Rows(0)(0))
        Assert.Equal(before, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Students").Rows(0)(0))
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM sys.objects WHERE name LIKE 'tblRegistration[_]%[_]Testing'").Rows(0)(0))
        Assert.NotEqual(Drawing.Color.Red, f.BackColor)
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' The Roman-name boxes fill themselves on focus through GreekToRoman: αυ/ευ before a voiced
    ''' letter give av/ev and before a voiceless one af/ef, γγ gives ng and γκ gk (the second
    ''' letter keeps its case), μπ at the start gives B, and a box already filled is left alone.
    ''' </summary>
    <Fact>
    Public Sub GreekToRoman_FillsTheRomanNames()
        Seed()
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        f.mnuFileNew.PerformClick()
        f.txtLastName.Text = "Ευθυμίου"
        f.txtFirstName.Text = "Ευάγγελος"
        CallPrivate(f, "TxtLastNameRoman_GotFocus", f.txtLastNameRoman, EventArgs.Empty)
        CallPrivate(f, "TxtFirstNameRoman_GotFocus", f.txtFirstNameRoman, EventArgs.Empty)
        Assert.Equal("Efthymiou", f.txtLastNameRoman.Text)
        Assert.Equal("Evangelos", f.txtFirstNameRoman.Text)
        f.txtLastName.Text = "Παπαδόπουλος"
        CallPrivate(f, "TxtLastNameRoman_GotFocus", f.txtLastNameRoman, EventArgs.Empty)
        Assert.Equal("Efthymiou", f.txtLastNameRoman.Text)
        f.Close()
        f.Dispose()

        Dim cases As New Dictionary(Of String, String) From {
            {"Αυγουστίνος", "Avgoustinos"}, {"Σταύρος", "Stavros"}, {"Ναύτης", "Naftis"}, {"Ευαγγέλου", "Evangelou"},
            {"ΑΓΓΕΛΟΣ", "ANGELOS"}, {"Αγγελική", "Angeliki"}, {"Γκόγκος", "Gkogkos"}, {"Μπάμπης", "Bampis"},
            {"Αϊβαλιώτης", "Aivaliotis"}, {"Γεώργιος", "Georgios"}, {"Ξανθή", "Xanthi"}, {"Εύα", "Eva"},
            {"Μαρία Παπαδοπούλου", "Maria Papadopoulou"}, {"ΠΑΠΑΔΟΠΟΥΛΟΣ", "PAPADOPOULOS"}}
        Dim g As New frmRegistration_RegisterStudent
        For Each c In cases
            Assert.Equal(c.Value, CStr(g.GreekToRoman(c.Key)))
        Next
        g.Dispose()
    End Sub

    ''' <summary>
    ''' The other card layouts Settings.CardToPrint chooses: the full 2018 card (1), the general
    ''' card (0, old and new forms by Settings.PrintNewCard) and the custom card (8); each prints
    ''' its pages to cups-pdf without error. The old general card's text that reaches the PDF is its
    ''' title; the others show the school name.
    ''' </summary>
    <Theory>
    <InlineData(1, False, 6)>
    <InlineData(0, False, 2)>
    <InlineData(0, True, 5)>
    <InlineData(8, False, 1)>
    Public Sub PrintCard_OtherLayoutsPrint(card As Integer, newCard As Boolean, pages As Integer)
        Seed()
        Dim school = "Λύκειο8109" & card & If(newCard, "N", "")
        Dim restore = RegistrationHost.PrintSettings(school, card, newCard)
        Try
            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=8109")
            TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=8109")
            TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=8109")
            RegistrationHost.FillNewStudent(f, "8109", "Ονουφρίου")
            f.mnuFile_Save.PerformClick()
            TestHost.Messages.Clear()
            Dim since = DateTime.Now
            RegistrationHost.PrintDialogOK()
            f.mnuFile_Print_Default.PerformClick()
            Application.DoEvents()
            Dim pdf = RegistrationHost.WaitForPdf(since, If(card = 0 And Not newCard, "ΑΤΟΜΙΚΟ ΔΕΛΤΙΟ", school))
            Assert.NotNull(pdf)
            Assert.Equal(pages, RegistrationHost.PdfPages(pdf))
            Assert.Empty(TestHost.Messages)
            f.Close()
            f.Dispose()
        Finally
            restore()
        End Try
    End Sub

    ''' <summary>
    ''' Each card layout printed from its preview (the print dialog cancelled, the preview rendered)
    ''' comes out whole, as a straight print does. Mono's preview print button does nothing, and
    ''' Mono's preview leaves its own print controller on the document, so the previewed document is
    ''' printed as the Windows preview's button prints it: Document.Print through the standard
    ''' controller a straight print uses.
    ''' </summary>
    <Theory>
    <InlineData(3, False, 6)>
    <InlineData(1, False, 6)>
    <InlineData(0, False, 2)>
    <InlineData(0, True, 5)>
    <InlineData(8, False, 1)>
    Public Sub PrintCard_FromThePreviewPrintsTheWholeCard(card As Integer, newCard As Boolean, pages As Integer)
        Seed()
        Dim school = "Λύκειο8135" & card & If(newCard, "N", "")
        Dim restore = RegistrationHost.PrintSettings(school, card, newCard)
        Try
            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            For Each t In {"tblRegistration_Students", "tblRegistration_Registration", "tblRegistration_OtherInfo"}
                TestHost.Sql("DELETE FROM " & t & " WHERE AM=8135")
            Next
            RegistrationHost.FillNewStudent(f, "8135", "Παντελή")
            f.mnuFile_Save.PerformClick()
            TestHost.Messages.Clear()
            Dim previewed = 0
            RegistrationHost.WhenShown(Function(d) d.GetType().FullName = "System.Windows.Forms.CommonDialog+DialogForm" AndAlso d.Text = "Print",
                                       Sub(d) d.DialogResult = DialogResult.Cancel)
            RegistrationHost.WhenShown(Of PrintPreviewDialog)(
                Sub(p)
                    p.PrintPreviewControl.Refresh()
                    previewed = CType(GetType(PrintPreviewControl).GetField("page_infos", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(p.PrintPreviewControl), Drawing.Printing.PreviewPageInfo()).Length
                    p.Document.PrintController = New Drawing.Printing.StandardPrintController
                    p.Document.Print()
                    p.Close()
                End Sub)
            Dim since = DateTime.Now
            f.mnuFile_Print_Default.PerformClick()
            Application.DoEvents()
            Assert.Equal(pages, previewed)
            Dim pdf = RegistrationHost.WaitForPdf(since, If(card = 0 And Not newCard, "ΑΤΟΜΙΚΟ ΔΕΛΤΙΟ", school))
            Assert.NotNull(pdf)
            Assert.Equal(pages, RegistrationHost.PdfPages(pdf))
            Assert.Empty(TestHost.Messages)
            f.Close()
            f.Dispose()
        Finally
            RegistrationHost.ClearDialogs()
            restore()
        End Try
    End Sub

    ''' <summary>
    ''' The custom card (8) prints a health answer of two lines, typed in its multi-line box;
    ''' the card prints the first answer row, so the answer is made the student's only one.
    ''' </summary>
    <Fact>
    Public Sub PrintCard_CustomCardPrintsTwoLineAnswer()
        Seed()
        Dim restore = RegistrationHost.PrintSettings("Λύκειο8119", 8)
        Try
            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            For Each t In {"tblRegistration_Students", "tblRegistration_Registration", "tblRegistration_OtherInfo"}
                TestHost.Sql("DELETE FROM " & t & " WHERE AM=8119")
            Next
            RegistrationHost.FillNewStudent(f, "8119", "Λοΐζου")
            f.txtStudentHealthProblems.Text = "Άσθμα" & vbCrLf & "Αλλεργία στη γύρη"
            f.mnuFile_Save.PerformClick()
            TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=8119 AND StudentHealthProblems=N''")
            Dim since = DateTime.Now
            RegistrationHost.PrintDialogOK()
            f.mnuFile_Print_Default.PerformClick()
            Application.DoEvents()
            Dim pdf = RegistrationHost.WaitForPdf(since, "Λύκειο8119")
            Assert.NotNull(pdf)
            Assert.Equal(1, RegistrationHost.PdfPages(pdf))
            f.Close()
            f.Dispose()
        Finally
            restore()
        End Try
    End Sub

    ''' <summary>
    ''' File > Print all registrations > Class A > this year: the cards of every pupil registered
    ''' in class A in the year after Settings.SchoolYear, in one job, one card after the other. The
    ''' second pupil is saved when the print asks, and the form keeps the record that save made.
    ''' </summary>
    <Fact>
    Public Sub PrintAllClassA_PrintsEveryClassACard()
        Seed()
        Dim saved = TestHost.Sql("SELECT SchoolYear FROM Settings").Rows(0)
        Dim restore = RegistrationHost.PrintSettings("Λύκειο8110")
        TestHost.Sql("UPDATE Settings SET SchoolYear=@p0", RegistrationHost.SchoolYear(-1))
        TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE Class=N'Α' AND (SchoolYear=@p0 OR reSchoolYear=@p0)", RegistrationHost.SchoolYear())
        RegistrationHost.Reload()
        Try
            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            For Each p In {({"8110", "Ξενοφώντος"}), ({"8111", "Οικονόμου"})}
                TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", p(0))
                TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=@p0", p(0))
                RegistrationHost.FillNewStudent(f, p(0), p(1))
                f.cmbClass.Text = "Α"
                If p(0) = "8110" Then f.mnuFile_Save.PerformClick()
            Next
            Dim perCard = If(CInt(TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_CustomFields WHERE CustomFieldEnabled=1").Rows(0)(0)) > 0, 6, 4)
            Dim since = DateTime.Now
            TestHost.Answers.Enqueue(DialogResult.Yes)
            RegistrationHost.PrintDialogOK()
            f.mnuFile_PrintAllReg_ClassA_This.PerformClick()
            Application.DoEvents()
            Dim pdf = RegistrationHost.WaitForPdf(since, "Λύκειο8110")
            Assert.NotNull(pdf)
            Assert.Equal(2 * perCard, RegistrationHost.PdfPages(pdf))
            f.txtLastName.Text = "Οικονόμου-Ηλία"
            f.mnuFile_Save.PerformClick()
            Assert.Equal({"Οικονόμου-Ηλία"}, TestHost.Sql("SELECT LastName FROM tblRegistration_Students WHERE AM=8111").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
            f.Close()
            f.Dispose()
        Finally
            TestHost.Sql("UPDATE Settings SET SchoolYear=@p0", saved("SchoolYear"))
            restore()
        End Try
    End Sub

    ''' <summary>
    ''' File > Print all registrations > Class A > the stored year: the cards of the pupils
    ''' registered in class A in Settings.SchoolYear itself, not those of the year after it.
    ''' </summary>
    <Fact>
    Public Sub PrintAllClassA_PreviousYearPrintsThatYearsCards()
        Seed()
        Dim saved = TestHost.Sql("SELECT SchoolYear FROM Settings").Rows(0)
        Dim restore = RegistrationHost.PrintSettings("Λύκειο8114")
        TestHost.Sql("UPDATE Settings SET SchoolYear=@p0", RegistrationHost.SchoolYear(-1))
        TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE Class=N'Α' AND (SchoolYear=@p0 OR reSchoolYear=@p0)", RegistrationHost.SchoolYear(-1))
        RegistrationHost.Reload()
        Try
            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            ' Two pupils registered in class A in the stored year.
            For Each p In {({"8114", "Παύλου"}), ({"8115", "Ρούσου"})}
                TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", p(0))
                TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=@p0", p(0))
                TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=@p0", p(0))
                RegistrationHost.FillNewStudent(f, p(0), p(1))
                f.cmbClass.Text = "Α"
                f.mnuFile_Save.PerformClick()
                TestHost.Sql("UPDATE tblRegistration_Registration SET SchoolYear=@p1 WHERE AM=@p0", p(0), RegistrationHost.SchoolYear(-1))
            Next
            ' One registered in class A in the year after it.
            TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=8116")
            TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=8116")
            TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=8116")
            RegistrationHost.FillNewStudent(f, "8116", "Σωτηρίου")
            f.cmbClass.Text = "Α"
            f.mnuFile_Save.PerformClick()
            Assert.Equal(RegistrationHost.SchoolYear(), TestHost.Sql("SELECT SchoolYear FROM tblRegistration_Registration WHERE AM=8116").Rows(0)(0))
            Dim perCard = If(CInt(TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_CustomFields WHERE CustomFieldEnabled=1").Rows(0)(0)) > 0, 6, 4)
            Dim since = DateTime.Now
            RegistrationHost.PrintDialogOK()
            f.mnuFile_PrintAllReg_ClassA_Prev.PerformClick()
            Application.DoEvents()
            Dim pdf = RegistrationHost.WaitForPdf(since, "Λύκειο8114")
            Assert.NotNull(pdf)
            Assert.Equal(2 * perCard, RegistrationHost.PdfPages(pdf))
            f.Close()
            f.Dispose()
        Finally
            TestHost.Sql("UPDATE Settings SET SchoolYear=@p0", saved("SchoolYear"))
            restore()
        End Try
    End Sub

    ''' <summary>
    ''' The e-mail and refugee boxes: "no e-mail" clears both parents' boxes and a parent's box
    ''' clears it; the parent chosen without an address hands the choice to the other (3, the
    ''' mother); a parent's refugee origin and ID are cleared when the answer is not "ΝΑΙ".
    ''' </summary>
    <Fact>
    Public Sub EmailAndRefugeeBoxes_SavedAsTheyAreLeft()
        Seed()
        TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=8117")
        TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=8117")
        TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=8117")
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        RegistrationHost.FillNewStudent(f, "8117", "Τσιάκκα")
        f.txtF_Email.Text = ""
        f.txtM_Email.Text = "mitera8117@example.org"
        f.chkEmailFather.Checked = True
        f.chkEmailMother.Checked = True
        f.chkNoEmail.Checked = True
        Assert.False(f.chkEmailFather.Checked OrElse f.chkEmailMother.Checked)
        f.chkEmailFather.Checked = True
        Assert.False(f.chkNoEmail.Checked)

        f.cbMotherRefugee.SelectedItem = "ΝΑΙ"
        Assert.True(f.txtMotherRefugee_ID.Enabled)
        f.txtMotherRefugee_From.Text = "Κερύνεια"
        f.txtMotherRefugee_ID.Text = "M-8117"
        f.cbMotherRefugee.SelectedItem = "ΟΧΙ"
        Assert.False(f.txtMotherRefugee_ID.Enabled)
        Assert.Equal("", f.txtMotherRefugee_From.Text)
        f.cbFatherRefugee.SelectedItem = "ΝΑΙ"
        f.txtFatherRefugee_From.Text = "Αμμόχωστος"
        f.txtFatherRefugee_ID.Text = "F-8117"
        f.mnuFile_Save.PerformClick()
        Dim st = TestHost.Sql("SELECT DefaultEmail, FatherRefugee, FatherRefugee_From, FatherRefugee_ID, MotherRefugee, MotherRefugee_From, MotherRefugee_ID FROM tblRegistration_Students WHERE AM=8117").Rows.Cast(Of DataRow).Single()
        Assert.Equal(3, CInt(st("DefaultEmail")))
        Assert.True(CBool(st("FatherRefugee")))
        Assert.Equal("Αμμόχωστος", st("FatherRefugee_From"))
        Assert.Equal("F-8117", st("FatherRefugee_ID"))
        Assert.False(CBool(st("MotherRefugee")))
        Assert.Equal("", st("MotherRefugee_From"))
        Assert.Equal("", st("MotherRefugee_ID"))
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' The type-ahead lists of the form are filled from the stored registrations: surnames,
    ''' fathers' names (from fathers and from boys), birth places and schools of origin.
    ''' </summary>
    <Fact>
    Public Sub AutoComplete_OffersStoredValues()
        Seed()
        SeedTwoYears(8118, "Υψηλάντη")
        TestHost.Sql("UPDATE tblRegistration_Students SET FatherName=N'Φιλόθεος', BirthPlace=N'Πάφος8118' WHERE AM=8118")
        TestHost.Sql("UPDATE tblRegistration_Registration SET SchoolOfOrigin=N'Δημοτικό8118' WHERE AM=8118")
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        Assert.Contains("Υψηλάντη", f.txtLastName.AutoCompleteCustomSource.Cast(Of String))
        Assert.Contains("Φιλόθεος", f.txtFatherName.AutoCompleteCustomSource.Cast(Of String))
        Assert.Contains("Πάφος8118", f.txtBirthPlace.AutoCompleteCustomSource.Cast(Of String))
        Assert.Contains("Δημοτικό8118", f.txtSchoolOfOrigin.AutoCompleteCustomSource.Cast(Of String))
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' A custom field's Yes and No boxes stay opposite whichever is clicked, and the answer saved
    ''' is the one last given (field 1 too).
    ''' </summary>
    <Fact>
    Public Sub CustomField_NoAfterYesSavesNo()
        Seed()
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=8112")
        TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=8112")
        TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=8112")
        RegistrationHost.FillNewStudent(f, "8112", "Πολυδώρου")
        Assert.True(f.chkCustomField1_Yes.Checked)
        Assert.False(f.chkCustomField1_No.Checked)
        f.chkCustomField1_No.Checked = True
        Assert.False(f.chkCustomField1_Yes.Checked)
        f.mnuFile_Save.PerformClick()
        Assert.False(CBool(TestHost.Sql("SELECT CustomFieldAns FROM tblRegistration_OtherInfo WHERE AM=8112 AND CustomFieldCode=@p0", CustomFieldCode).Rows(0)(0)))
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>Closing the form with unsaved changes asks; Yes saves them, Cancel keeps the form open.</summary>
    <Fact>
    Public Sub Closing_WithChanges_CancelKeepsTheFormAndYesSaves()
        Seed()
        TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=8113")
        TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=8113")
        TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=8113")
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        RegistrationHost.FillNewStudent(f, "8113", "Ραφαήλ")
        Assert.EndsWith("*", f.Text)
        TestHost.Answers.Enqueue(DialogResult.Cancel)
        f.Close()
        Application.DoEvents()
        Assert.False(f.IsDisposed)
        Assert.True(f.Visible)
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Students WHERE AM=8113").Rows(0)(0))
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.Close()
        Application.DoEvents()
        Assert.Equal("Ραφαήλ", TestHost.Sql("SELECT LastName FROM tblRegistration_Students WHERE AM=8113").Rows(0)(0))
        Assert.Equal(1, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Registration WHERE AM=8113").Rows(0)(0))
        f.Dispose()
    End Sub
End Class
