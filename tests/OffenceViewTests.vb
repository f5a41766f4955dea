' Drives the offence list form and the pupil punishment form against seeded data, and checks grid
' contents, row colours, opened dialogs and printed output. Each test seeds through
' OffenceFixture, files one or more offences as drafts or submitted reports, and may log in as
' another user. It then shows the form, pumps messages and reads the grids through Ids. Dialog
' handlers and print answers are registered with FormDriver before the click that triggers them.
' Print tests record the time before clicking so that only output made afterwards matches. Each
' test closes and disposes its form and checks FormDriver.NoErrors.
Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>The lists of offences (frmViewEditOffences) and of a pupil's punishments (FrmViewStudentPunishments).</summary>
Public Class OffenceViewTests

    ''' <summary>
    ''' Reads each row's OffenceID, so tests compare offence IDs and not row positions; the order is
    ''' the grid's display order.
    ''' </summary>
    Private Shared Function Ids(dgv As DataGridView) As List(Of Integer)
        Return dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("OffenceID").Value)).ToList()
    End Function

    ''' <summary>
    ''' A draft and a submitted offence from the same reporter both appear in the single-tab list.
    ''' The draft row is white, and the free-text and AM search boxes narrow the list.
    ''' </summary>
    <Fact>
    Public Sub ViewEditOffences_ListsMyOffences_AndSearches()
        OffenceFixture.Seed()
        ' temp:=True files the report as a draft and False as submitted; each call returns the new
        ' offence's ID, which the asserts below look for.
        Dim draft = OffenceFixture.FileOffence("Ζωγραφιές στο θρανίο", temp:=True)
        Dim sent = OffenceFixture.FileOffence("Φασαρία στο διάδρομο", temp:=False)

        Dim f As New Global.Melvirel.frmViewEditOffences(-1)
        f.Show()
        ' Pump runs before any grid is read, so the form's loading has finished; each property
        ' change below is followed by Pump for the same reason.
        Pump()
        ' A teacher without duties sees only the first tab, with both of his reports.
        Assert.Equal(1, f.TabOff.TabPages.Count)
        Assert.Contains(draft, Ids(f.dgvMyOffences))
        Assert.Contains(sent, Ids(f.dgvMyOffences))
        Dim draftRow = f.dgvMyOffences.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("OffenceID").Value) = draft)
        Assert.Equal(Color.White, draftRow.DefaultCellStyle.BackColor)

        ' A word that appears only in the draft's description leaves just the draft.
        f.txtSearch.Text = "θρανίο"
        Pump()
        Assert.Equal({draft}, Ids(f.dgvMyOffences).ToArray())
        f.txtSearch.Text = "Βασιλείου"
        Pump()
        ' The surname matches both reports, so both sides are sorted to ignore row order.
        Assert.Equal({draft, sent}.OrderBy(Function(i) i), Ids(f.dgvMyOffences).OrderBy(Function(i) i))
        ' The text search is emptied first so that only the AM filter applies: 6101 matches both
        ' reports and 6109 matches none.
        f.txtSearch.Text = ""
        f.txtSearchAM.Text = "6101"
        Pump()
        Assert.Equal({draft, sent}.OrderBy(Function(i) i), Ids(f.dgvMyOffences).OrderBy(Function(i) i))
        f.txtSearchAM.Text = "6109"
        Pump()
        Assert.Empty(Ids(f.dgvMyOffences))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>The assistant head sees the submitted report of his class (not the draft), filters it by his name and opens it.</summary>
    <Fact>
    Public Sub ViewEditOffences_AssistantHeadSeesAndOpensHisClasssReport()
        OffenceFixture.Seed()
        Dim draft = OffenceFixture.FileOffence("Πρόχειρη καταγγελία", temp:=True)
        Dim sent = OffenceFixture.FileOffence("Ύβρεις προς καθηγητή", temp:=False)
        ' The reports are filed before LogIn switches user, so the default user files them and the
        ' assistant head views them.
        LogIn(OffenceFixture.BD, OffenceFixture.BDGuid)

        Dim f As New Global.Melvirel.frmViewEditOffences(-1)
        f.Show()
        Pump()
        ' The assistant head's duties add a second tab to the single one a plain teacher gets.
        Assert.Equal(2, f.TabOff.TabPages.Count)
        Assert.Contains(sent, Ids(f.dgvOtherOffences))
        Assert.DoesNotContain(draft, Ids(f.dgvOtherOffences))
        ' The teacher filter starts preselected on the logged-in assistant head.
        Assert.Equal(OffenceFixture.BD, f.cbTeacherBD.Text)
        Assert.Contains(OffenceFixture.ClassName, f.cbClassBD.Items.Cast(Of Object).Select(Function(o) CStr(o)))
        f.cbClassBD.SelectedItem = OffenceFixture.ClassName
        Pump()
        Assert.Contains(sent, Ids(f.dgvOtherOffences))

        ' The class tab is made current before the double-click.
        f.TabOff.SelectedTab = f.MyClassOff
        Pump()
        Dim row = f.dgvOtherOffences.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("OffenceID").Value) = sent)
        ' Before the report is opened, its read flag is still false.
        Assert.False(CBool(row.Cells("Διαβάστηκε").Value))
        f.dgvOtherOffences.CurrentCell = row.Cells("Παράπτωμα")
        Dim opened As String = Nothing
        ' Registered before the double-click, this handler runs when Frmoffense appears: it
        ' records the offence name and closes the dialog so the test can go on.
        FormDriver.OnDialog(Of Global.Melvirel.Frmoffense)(
            Sub(o)
                opened = o.txtOffenceName.Text
                o.Close()
            End Sub)
        ' OnCellDoubleClick is protected, so Raise calls it by name with the column and row the
        ' user would double-click.
        Raise(f.dgvOtherOffences, "OnCellDoubleClick", New DataGridViewCellEventArgs(row.Cells("Παράπτωμα").ColumnIndex, row.Index))
        Pump()
        Assert.Equal("Ύβρεις προς καθηγητή", opened)
        ' Opening it marked it as read by the assistant head; the reloaded list shows it.
        row = f.dgvOtherOffences.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("OffenceID").Value) = sent)
        Assert.True(CBool(row.Cells("Διαβάστηκε").Value))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    <Fact>
    Public Sub ViewEditOffences_PrintsTheSelectedOffences()
        OffenceFixture.Seed()
        Dim sent = OffenceFixture.FileOffence("Ζημιά στον προβολέα", temp:=False)
        Dim f As New Global.Melvirel.frmViewEditOffences(-1)
        f.Show()
        Pump()
        Dim row = f.dgvMyOffences.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("OffenceID").Value) = sent)
        ' The selection is cleared first so that only the chosen report is printed.
        f.dgvMyOffences.ClearSelection()
        row.Selected = True
        ' since is taken before the click so that WaitForPdf ignores older PDFs.
        Dim since = DateTime.Now
        FormDriver.PrintDialogOK()
        f.btnPrint.PerformClick()
        Pump()
        ' The expected text is the description sentence as the printout words it, including the
        ' final full stop.
        Assert.NotNull(FormDriver.WaitForPdf(since, "Περιγραφή του συμβάντος: Ζημιά στον προβολέα."))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>The assistant head browses his class, finds the pupil's punishment, opens the report from it and prints the pupil's behaviour sheet.</summary>
    <Fact>
    Public Sub StudentPunishments_ListsThePupilsPunishments()
        OffenceFixture.Seed()
        Dim id = OffenceFixture.FileOffence("Σκασιαρχείο", temp:=False)
        ' The punishment given here is read back below as the punishment text shown in the grid.
        OffenceFixture.Punish(id, 1, 1)

        Dim f As New Global.Melvirel.FrmViewStudentPunishments(0, False)
        f.Show()
        Pump()
        Dim cls = f.dgvClasses.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Τμήμα").Value) = OffenceFixture.ClassName)
        ' A class that holds a punished pupil is coloured red in the class list.
        Assert.Equal(Color.Red, cls.Cells(0).Style.BackColor)
        f.dgvClasses.CurrentCell = cls.Cells(0)
        Pump()
        ' Making the class current loads its pupils; the fixture's class has two.
        Assert.Equal(2, f.dgvStudents.Rows.Count)
        Dim pupil = f.dgvStudents.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("AM").Value) = 6102)
        f.dgvStudents.CurrentCell = pupil.Cells("AM")
        Pump()
        ' The name label joins the pupil's AM with the surname and first name.
        Assert.Equal("6102 Βασιλείου Άννα", f.lblStudentsName.Text)
        ' Assert.Single both checks that there is exactly one punishment row and returns it.
        Dim pun = Assert.Single(f.dgvPunishments.Rows.Cast(Of DataGridViewRow))
        Assert.Equal("Σκασιαρχείο", pun.Cells("Παράπτωμα").Value)
        Assert.Equal("2 μέρες αποβολή", pun.Cells("Ποινή").Value)
        Assert.Equal(OffenceFixture.BD, pun.Cells("Καθηγητής που επέβαλε ποινή").Value)

        Dim opened As String = Nothing
        FormDriver.OnDialog(Of Global.Melvirel.Frmoffense)(
            Sub(o)
                opened = o.txtOffenceName.Text
                o.Close()
            End Sub)
        ' The current cell is set to the same cell the raised double-click names.
        f.dgvPunishments.CurrentCell = pun.Cells("Παράπτωμα")
        Raise(f.dgvPunishments, "OnCellDoubleClick", New DataGridViewCellEventArgs(pun.Cells("Παράπτωμα").ColumnIndex, pun.Index))
        Pump()
        Assert.Equal("Σκασιαρχείο", opened)

        Dim since = DateTime.Now
        FormDriver.PrintDialogOK()
        ' cmdPrintDSM prints the pupil's behaviour sheet.
        f.cmdPrintDSM.PerformClick()
        Pump()
        ' Mono's printing keeps only the school's name of this sheet (see SubmittedOffence_IsPrinted).
        Assert.NotNull(FormDriver.WaitForPdf(since, "Σχολείο"))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' The assistant head prints the punishment overview of his class from the menu. Mono's
    ''' libgdiplus leaves out the text this print draws into its boxes, so the printout is found by its
    ''' landscape A4 page without text and its boxes: per pupil a row, and one of six cells per punishment.
    ''' The preview, printed again, shows the pupils again.
    ''' </summary>
    <Fact>
    Public Sub StudentPunishments_PrintsTheClassOverview()
        OffenceFixture.Seed()
        Dim id = OffenceFixture.FileOffence("Αντιγραφή σε διαγώνισμα", temp:=False)
        OffenceFixture.Punish(id, 0, 0)
        Dim f As New Global.Melvirel.FrmViewStudentPunishments(0, False)
        ' Try/Finally closes the form even when an assertion fails partway.
        Try
            f.Show()
            Pump()
            Dim cls = f.dgvClasses.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Τμήμα").Value) = OffenceFixture.ClassName)
            ' The class row is made both current and selected, with any other selection cleared,
            ' before the menu print.
            f.dgvClasses.ClearSelection()
            f.dgvClasses.CurrentCell = cls.Cells("Τμήμα")
            cls.Selected = True
            Pump()
            Dim since = DateTime.Now
            FormDriver.PrintDialogOK()
            f.msMainMenu_Print_PrintClassPunishmentOverview.PerformClick()
            Pump()
            ' No dialog is left waiting, so the queued print-dialog answer was used.
            Assert.Equal(0, FormDriver.PendingDialogs)
            ' For two pupils the count is 2 * (1 + 6) = 14: one row box and six cells per pupil,
            ' on the landscape A4 page.
            Assert.NotNull(RegistrationHost.PrintedPage(since, "841 x 595", 2 * (1 + 6)))
            ' Each rendering of the preview must show a pupil's name on its first page in 12-point
            ' bold Arial.
            For Each run In Absences.PreviewRenderedTwice(Sub() f.msMainMenu_Print_PrintClassPunishmentOverview.PerformClick())
                Assert.True(Absences.Shows(run(0).Image, "Αντωνίου Πέτρος", New Font("Arial", 12, FontStyle.Bold)))
            Next
            FormDriver.NoErrors()
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>A validator who filters by the class's assistant head still sees his own draft, and not the assistant head's.</summary>
    <Fact>
    Public Sub ViewEditOffences_DutyTeacherFilter_ShowsOnlyTheUsersOwnDrafts()
        OffenceFixture.Seed()
        LogIn(OffenceFixture.BD, OffenceFixture.BDGuid)
        ' The assistant head files his draft first; after LogIn switches to the reporter, the
        ' reporter files his own.
        Dim hisDraft = OffenceFixture.FileOffence("Πρόχειρο του υποδιευθυντή", temp:=True)
        LogIn(OffenceFixture.Reporter, OffenceFixture.ReporterGuid)
        Dim myDraft = OffenceFixture.FileOffence("Πρόχειρο του καταγγέλλοντα", temp:=True)
        ' Privilege 1 is set in the database, then the users table is copied again so the
        ' program's copy holds the new privilege.
        TestHost.Sql("UPDATE tblUsers SET userPrivilages=1 WHERE xGUID=@p0", OffenceFixture.ReporterGuid)
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblUsersTable_()

        Dim f As New Global.Melvirel.frmViewEditOffences(-1)
        f.Show()
        Pump()
        ' Filtering by the assistant head keeps the user's own draft in his list and must not
        ' bring in the assistant head's draft.
        f.cbTeacherBD.SelectedItem = OffenceFixture.BD
        Pump()
        Assert.Contains(myDraft, Ids(f.dgvMyOffences))
        Assert.DoesNotContain(hisDraft, Ids(f.dgvAllOffences))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>The assistant head has read his class's report and keeps its punishment as a draft: the report shows orange (seen, not settled), not green.</summary>
    <Fact>
    Public Sub ViewEditOffences_ADraftPunishmentIsNotShownAsSettled()
        OffenceFixture.Seed()
        Dim sent = OffenceFixture.FileOffence("Θόρυβος στη βιβλιοθήκη", temp:=False)
        LogIn(OffenceFixture.BD, OffenceFixture.BDGuid)
        Dim o As New Global.Melvirel.Frmoffense(sent)
        o.Show()
        Pump()
        ' The punishment panel is opened, the first punishment is ticked, and the day and count
        ' choices are set.
        o.cmdPunish.PerformClick()
        Pump()
        o.chklbPunishment.SetItemChecked(0, True)
        o.cbPun_PerDay.SelectedIndex = 1
        o.cbPun_No.SelectedIndex = 0
        ' is_Dirty marks the form as changed, as user edits would, and the queued Yes answers the
        ' confirmation shown by the draft save.
        o.is_Dirty = True
        TestHost.Answers.Enqueue(DialogResult.Yes)
        o.cmdPun_TempSave.PerformClick()
        Pump()
        ' It is cleared again so that closing does not ask about unsaved changes.
        o.is_Dirty = False
        o.Close()
        o.Dispose()
        ' Every pupil row of the offence must be marked both as read by the assistant head and as
        ' a punishment kept as a draft.
        Assert.All(TestHost.Sql("SELECT ofViewedByBD, ofPun_SavedTemp FROM tblOffences_Students WHERE of_st_OffenceID=@p0", sent).Rows.Cast(Of DataRow),
                   Sub(r) Assert.True(CBool(r("ofViewedByBD")) AndAlso CBool(r("ofPun_SavedTemp"))))

        Dim f As New Global.Melvirel.frmViewEditOffences(-1)
        f.Show()
        Pump()
        Dim row = f.dgvOtherOffences.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("OffenceID").Value) = sent)
        Assert.Equal(Color.Orange, row.Cells("Παράπτωμα").Style.BackColor)
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub
End Class
