Imports System.Windows.Forms
Imports Xunit

''' <summary>frmClubs and frmClubs_CreateNew: clubs are created, set up, renamed and deleted.</summary>
Public Class ClubTests

    Private Shared Sub Seed()
        TestHost.Prepare()
        GreekCulture()
        FormDriver.ClearDialogs()
        TestHost.Sql("DELETE FROM tblClubs WHERE Name LIKE N'Όμιλος Δοκιμής%'")
        LogIn(ActivityFixture.Leader, ActivityFixture.LeaderGuid)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTeachers_()
    End Sub

    Private Shared Function ClubRow(f As Global.Melvirel.frmClubs, name As String) As DataGridViewRow
        Return f.dgvClubNames.Rows.Cast(Of DataGridViewRow).SingleOrDefault(Function(r) CStr(r.Cells("Όνομα Ομίλου").Value) = name)
    End Function

    ''' <summary>Pupils of class Δ6 with no club rows, and an enabled, visible, approved club of the given name (ClubCode its id, as frmClubs_CreateNew makes it).</summary>
    Private Shared Function AddClub(name As String, Optional descr As String = "") As Integer
        TestHost.Sql("INSERT INTO tblClubs (Name, Descr, MaxSt, Enabled, Visible, Locked, Approved, ClubRoom) VALUES (@p0, @p1, 20, 1, 1, 0, 1, N'')", name, descr)
        Dim id = CInt(TestHost.Sql("SELECT MAX(tblClubsID) FROM tblClubs WHERE Name=@p0", name).Rows(0)(0))
        TestHost.Sql("UPDATE tblClubs SET ClubCode=@p1 WHERE tblClubsID=@p0", id, CStr(id))
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblClubs_()
        Return id
    End Function

    Private Const Pupils As String = "Δ6"

    Private Shared Sub AddPupils()
        For Each id In TestHost.Sql("SELECT StudentID FROM Students WHERE AM IN (6401, 6402)").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToList()
            TestHost.Sql("DELETE FROM tblClubsStudents WHERE StudentID=@p0", id)
        Next
        TestHost.Sql("DELETE FROM Students WHERE AM IN (6401, 6402)")
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (6401, N'Καλογήρου', N'Λήδα', @p0)", Pupils)
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (6402, N'Λαμπράκης', N'Μάριος', @p0)", Pupils)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
    End Sub

    Private Shared Function ChoicesOf(am As Integer) As DataRow
        Return TestHost.Sql("SELECT Choice1, Choice2, Choice3, club FROM tblClubsStudents WHERE StudentID=(SELECT StudentID FROM Students WHERE AM=@p0)", am).Rows.Cast(Of DataRow).SingleOrDefault()
    End Function

    ''' <summary>Right-clicks a grid's cell and picks the item of that text from the menu the click filled.</summary>
    Private Shared Sub PickFromMenu(dgv As DataGridView, menu As ContextMenuStrip, column As String, row As Integer, item As String)
        Dim r = dgv.GetCellDisplayRectangle(dgv.Columns(column).Index, row, False)
        Raise(dgv, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, r.X + 3, r.Y + 3, 0))
        Dim it = menu.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = item)
        Raise(menu, "OnItemClicked", New ToolStripItemClickedEventArgs(it))
        Pump()
    End Sub

    ''' <summary>
    ''' Pupils' club choices: the class is ticked in the tree, a first choice is picked from the menu
    ''' (and becomes the pupil's club), a second typed as the club's code; the choices are saved and shown
    ''' by name when the pupils are listed again. A class of three characters is listed under its grade.
    ''' </summary>
    <Fact>
    Public Sub StudentChoices_ArePickedTypedAndShownAgain()
        Seed()
        AddPupils()
        TestHost.Sql("DELETE FROM Students WHERE AM=6403")
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (6403, N'Μαυρίδη', N'Νεφέλη', N'Δ10')")
        Dim chess = AddClub("Όμιλος Δοκιμής Σκακιού")
        Dim drama = AddClub("Όμιλος Δοκιμής Θεάτρου")
        Dim f As New Global.Melvirel.frmClubs
        Try
            f.Show()
            Pump()
            f.TabControl1.SelectedTab = f.TabPage2
            Pump()
            Dim cls = f.tvStudents.Nodes(0).Nodes.Cast(Of TreeNode).SelectMany(Function(g) g.Nodes.Cast(Of TreeNode)).Single(Function(n) n.Text = Pupils)
            Assert.Contains("Δ10", cls.Parent.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            cls.Checked = True
            Pump()
            Dim grid = f.dgvStudentClubChoices
            Assert.Equal({6401, 6402}, grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("AM").Value)).ToArray())

            PickFromMenu(grid, f.cmsClubs, "Επιλογή 1", 0, "Όμιλος Δοκιμής Σκακιού")
            Dim c = ChoicesOf(6401)
            Assert.Equal({CStr(chess), "0", "0", CStr(chess)}, {CStr(c("Choice1")), CStr(c("Choice2")), CStr(c("Choice3")), CStr(c("club"))})
            Assert.Equal("Όμιλος Δοκιμής Σκακιού", grid.Rows(0).Cells("Όμιλος").Value)

            grid.Rows(0).Cells("Επιλογή 2").Value = CStr(drama)
            Pump()
            c = ChoicesOf(6401)
            Assert.Equal({CStr(chess), CStr(drama), "0", CStr(chess)}, {CStr(c("Choice1")), CStr(c("Choice2")), CStr(c("Choice3")), CStr(c("club"))})
            Assert.Equal("Όμιλος Δοκιμής Θεάτρου", grid.Rows(0).Cells("Επιλογή 2").Value)
            Assert.Null(ChoicesOf(6402))

            cls.Checked = False
            cls.Checked = True
            Pump()
            Assert.Equal({"Όμιλος Δοκιμής Σκακιού", "Όμιλος Δοκιμής Θεάτρου", "", "Όμιλος Δοκιμής Σκακιού"},
                         {"Επιλογή 1", "Επιλογή 2", "Επιλογή 3", "Όμιλος"}.Select(Function(n) CStr(grid.Rows(0).Cells(n).Value)).ToArray())
            FormDriver.NoErrors()
        Finally
            TestHost.Sql("DELETE FROM Students WHERE AM=6403")
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>A teacher's club is picked from the menu and then made its supervisor; the empty item removes the teacher's row; a club typed as its code is saved and shown by name.</summary>
    <Fact>
    Public Sub TeacherClub_IsPicked_MadeSupervisor_AndCleared()
        Seed()
        Dim chess = AddClub("Όμιλος Δοκιμής Ρητορικής")
        Dim club = AddClub("Όμιλος Δοκιμής Χορού")
        TestHost.Sql("DELETE FROM tblClubsTeachers WHERE TeacherName=@p0", ActivityFixture.Leader)
        TestHost.Sql("IF NOT EXISTS (SELECT * FROM Teachers WHERE FullName=@p0) INSERT INTO Teachers (PMP, FullName) VALUES (N'ACT62', @p0)", ActivityFixture.Leader)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTeachers_()
        Dim f As New Global.Melvirel.frmClubs
        Try
            f.Show()
            Pump()
            f.TabControl1.SelectedTab = f.TabPage6
            Pump()
            Dim grid = f.dgvTeachersClubChoices
            Dim row = grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Όνομα Καθηγητή").Value) = ActivityFixture.Leader).Index
            PickFromMenu(grid, f.cmsTeacherClubs, "Όμιλος", row, "Όμιλος Δοκιμής Ρητορικής")
            Dim t = TestHost.Sql("SELECT ClubsID, Supervisor FROM tblClubsTeachers WHERE TeacherName=@p0", ActivityFixture.Leader).Rows.Cast(Of DataRow).Single()
            Assert.Equal(chess, CInt(t("ClubsID")))
            Assert.Equal("Όμιλος Δοκιμής Ρητορικής", grid.Rows(row).Cells("Όμιλος").Value)

            Dim cell = grid.GetCellDisplayRectangle(grid.Columns("Υπεύθυνος").Index, row, False)
            Raise(grid, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, cell.X + 3, cell.Y + 3, 0))
            Assert.True(CBool(TestHost.Sql("SELECT Supervisor FROM tblClubsTeachers WHERE TeacherName=@p0", ActivityFixture.Leader).Rows(0)(0)))

            PickFromMenu(grid, f.cmsTeacherClubs, "Όμιλος", row, "")
            Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblClubsTeachers WHERE TeacherName=@p0", ActivityFixture.Leader).Rows(0)(0))

            ' A club typed into the grid as its code is saved and shown by name.
            grid.Rows(row).Cells("Όμιλος").Value = CStr(club)
            Pump()
            Assert.Equal(club, CInt(TestHost.Sql("SELECT ClubsID FROM tblClubsTeachers WHERE TeacherName=@p0", ActivityFixture.Leader).Rows.Cast(Of DataRow).Single()(0)))
            Assert.Equal("Όμιλος Δοκιμής Χορού", grid.Rows(row).Cells("Όμιλος").Value)
            FormDriver.NoErrors()
        Finally
            TestHost.Sql("DELETE FROM tblClubsTeachers WHERE TeacherName=@p0", ActivityFixture.Leader)
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>The club descriptions, a club's presence list (with its pupil) and a class's choice sheet are printed.</summary>
    <Fact>
    Public Sub Prints_DescriptionsClubListAndClassChoiceSheet()
        Seed()
        AddPupils()
        Dim chess = AddClub("Όμιλος Δοκιμής Αστρονομίας", "Παρατήρηση του ουρανού")
        TestHost.Sql("INSERT INTO tblClubsStudents (StudentID, Choice1, Choice2, Choice3, club) SELECT StudentID, @p0, N'0', N'0', @p0 FROM Students WHERE AM=6401", CStr(chess))
        ' The class's teacher, whom the choice sheet names.
        TestHost.Sql("DELETE FROM tblExtraDuties WHERE dtClass=@p0", Pupils)
        TestHost.Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 2, @p1, 1)", ActivityFixture.Leader, Pupils)
        Dim f As New Global.Melvirel.frmClubs
        Try
            f.Show()
            Pump()
            ' Mono's libgdiplus loses all the text of these prints from the PDF (it is drawn into layout
            ' rectangles), so each is read from its own print preview's pages.
            Dim font As New Drawing.Font("Arial", 12)
            Dim pages = Absences.PreviewPages(Sub() f.msPrint_Clubs_ClubDescription.PerformClick())
            ' The club's row: its description, and the last word of its name, which wraps in its cell.
            Assert.Contains(pages, Function(p) Absences.Shows(p, "Αστρονομίας", font) AndAlso Absences.Shows(p, "Παρατήρηση του ουρανού", font))
            ' The club's presence list: one page with its pupil, not the class's other pupil.
            Dim page = Absences.PreviewPages(Sub() f.msPrint_Students_Clubs_Presence.DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Όμιλος Δοκιμής Αστρονομίας").PerformClick()).Single()
            Assert.True(Absences.Shows(page, "Καλογήρου Λήδα", font))
            Assert.False(Absences.Shows(page, "Λαμπράκης Μάριος", font))
            ' The class's sheet: one portrait page, a header row and 25 pupil rows of 7 boxes.
            RegistrationHost.PrintedPage(Sub() f.msPrint_Students_Class_ChoseClub.DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = Pupils).PerformClick(), "595 x 841", 26 * 7)
            FormDriver.NoErrors()
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>The club's telephone catalogue prints its pupil's mobile, while the parents' mobiles are not stored (NULL).</summary>
    <Fact>
    Public Sub TelephoneCatalogue_PrintsWithMobilesNotStored()
        Seed()
        AddPupils()
        Dim club = AddClub("Όμιλος Δοκιμής Φωτογραφίας")
        TestHost.Sql("INSERT INTO tblClubsStudents (StudentID, Choice1, Choice2, Choice3, club) SELECT StudentID, @p0, N'0', N'0', @p0 FROM Students WHERE AM=6401", CStr(club))
        TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=N'6401'")
        TestHost.Sql("INSERT INTO tblRegistration_Students (AM, LastName, FirstName, StMobNo) VALUES (N'6401', N'Καλογήρου', N'Λήδα', N'69006401')")
        Dim f As New Global.Melvirel.frmClubs
        Try
            f.Show()
            Pump()
            Dim font As New Drawing.Font("Arial", 12)
            Dim page = Absences.PreviewPages(Sub() f.msPrint_Students_Clubs_Telephones.DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Όμιλος Δοκιμής Φωτογραφίας").PerformClick()).Single()
            Assert.True(Absences.Shows(page, "Καλογήρου Λήδα", font))
            Assert.True(Absences.Shows(page, "69006401", font))
            FormDriver.NoErrors()
        Finally
            TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=N'6401'")
            f.Close()
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Club_IsCreated_SetUp_Renamed_AndDeleted()
        Seed()
        Dim f As New Global.Melvirel.frmClubs
        f.Show()
        Pump()
        FormDriver.OnDialog(Of Global.Melvirel.frmClubs_CreateNew)(
            Sub(c)
                c.txtClubName.Text = "Όμιλος Δοκιμής Ρομποτικής"
                c.cmdSave.PerformClick()
                If c.Visible Then c.Close()
            End Sub)
        f.btnNewClub.PerformClick()
        Pump()
        Dim club = TestHost.Sql("SELECT * FROM tblClubs WHERE Name=@p0", "Όμιλος Δοκιμής Ρομποτικής").Rows.Cast(Of DataRow).Single()
        Dim id = CInt(club("tblClubsID"))
        Assert.Equal(CStr(id), club("ClubCode"))
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Οι αλλαγές αποθηκεύτηκαν με επιτυχία."))

        Dim r = ClubRow(f, "Όμιλος Δοκιμής Ρομποτικής")
        Assert.NotNull(r)
        f.dgvClubNames.CurrentCell = r.Cells("Όνομα Ομίλου")
        Pump()
        Assert.Equal("Όμιλος Δοκιμής Ρομποτικής", f.lblSelectedClubName.Text)
        f.txtDescr.Text = "Κατασκευή και προγραμματισμός ρομπότ"
        f.txtMaxSt.Text = "15"
        f.chkEnabled.Checked = True
        f.chkVisible.Checked = True
        f.chkApproved.Checked = True
        Pump()
        club = TestHost.Sql("SELECT * FROM tblClubs WHERE tblClubsID=@p0", id).Rows(0)
        Assert.Equal("Κατασκευή και προγραμματισμός ρομπότ", club("Descr"))
        Assert.Equal(15, CInt(club("MaxSt")))
        Assert.Equal(1, CInt(club("Enabled")))
        Assert.Equal(1, CInt(club("Visible")))
        Assert.Equal(1, CInt(club("Approved")))
        Assert.Equal(0, CInt(club("Locked")))

        FormDriver.OnDialog(Of Global.Melvirel.frmClubs_CreateNew)(
            Sub(c)
                c.txtClubName.Text = "Όμιλος Δοκιμής Ρομποτικής ΙΙ"
                c.cmdSave.PerformClick()
                If c.Visible Then c.Close()
            End Sub)
        f.btnEditClub.PerformClick()
        Pump()
        Assert.Equal("Όμιλος Δοκιμής Ρομποτικής ΙΙ", TestHost.Sql("SELECT Name FROM tblClubs WHERE tblClubsID=@p0", id).Rows(0)(0))
        Assert.NotNull(ClubRow(f, "Όμιλος Δοκιμής Ρομποτικής ΙΙ"))

        f.dgvClubNames.CurrentCell = ClubRow(f, "Όμιλος Δοκιμής Ρομποτικής ΙΙ").Cells("Όνομα Ομίλου")
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdDelete.PerformClick()
        Pump()
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblClubs WHERE tblClubsID=@p0", id).Rows(0)(0))
        Assert.Null(ClubRow(f, "Όμιλος Δοκιμής Ρομποτικής ΙΙ"))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>The clubs' settings dialog opens on the clubs tab alone; the "no ΑΜ on prints" setting ticked there is saved and taken up by frmClubs.</summary>
    <Fact>
    Public Sub ClubSettings_ShowTheClubsTabAndSaveTheAmSetting()
        Seed()
        Dim f As New Global.Melvirel.frmClubs
        Try
            f.Show()
            Pump()
            Dim pages = CStr(ExamFixture.WhileShown(Of Global.Melvirel.FrmGeneralSettings)(Sub() f.msPrint_ClubSettings.PerformClick(),
                Function(d)
                    d.chkclubs_doNOTprintAM.Checked = True
                    d.cmdSave.PerformClick()
                    Return String.Join(",", d.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Name))
                End Function))
            Assert.Equal("TabPage19", pages)
            Assert.True(CBool(TestHost.Sql("SELECT clubs_doNOTprintAM FROM Settings").Rows(0)(0)))
            Assert.True(CBool(Field(f, "clubs_doNOTprintAM")))
        Finally
            TestHost.Sql("UPDATE Settings SET clubs_doNOTprintAM=0")
            f.Close()
            f.Dispose()
        End Try
    End Sub
End Class
