Imports System.Windows.Forms
Imports Xunit

''' <summary>frmClubs and frmClubs_CreateNew: clubs are created, set up, renamed and deleted.</summary>
Public Class ClubTests

    Private Shared Sub Seed()
        TestHost.Prepare()
        OffenceFixture.GreekCulture()
        FormDriver.ClearDialogs()
        TestHost.Sql("DELETE FROM tblClubs WHERE Name LIKE N'Όμιλος Δοκιμής%'")
        OffenceFixture.LogIn(ActivityFixture.Leader, ActivityFixture.LeaderGuid)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTeachers_()
    End Sub

    Private Shared Function ClubRow(f As Global.Melvirel.frmClubs, name As String) As DataGridViewRow
        Return f.dgvClubNames.Rows.Cast(Of DataGridViewRow).SingleOrDefault(Function(r) CStr(r.Cells("Όνομα Ομίλου").Value) = name)
    End Function

    <Fact>
    Public Sub Club_IsCreated_SetUp_Renamed_AndDeleted()
        Seed()
        Dim f As New Global.Melvirel.frmClubs
        f.Show()
        FormDriver.Pump()
        FormDriver.OnDialog(Of Global.Melvirel.frmClubs_CreateNew)(
            Sub(c)
                c.txtClubName.Text = "Όμιλος Δοκιμής Ρομποτικής"
                c.cmdSave.PerformClick()
                If c.Visible Then c.Close()
            End Sub)
        f.btnNewClub.PerformClick()
        FormDriver.Pump()
        Dim club = TestHost.Sql("SELECT * FROM tblClubs WHERE Name=@p0", "Όμιλος Δοκιμής Ρομποτικής").Rows.Cast(Of DataRow).Single()
        Dim id = CInt(club("tblClubsID"))
        Assert.Equal(CStr(id), club("ClubCode"))
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Οι αλλαγές αποθηκεύτηκαν με επιτυχία."))

        Dim r = ClubRow(f, "Όμιλος Δοκιμής Ρομποτικής")
        Assert.NotNull(r)
        f.dgvClubNames.CurrentCell = r.Cells("Όνομα Ομίλου")
        FormDriver.Pump()
        Assert.Equal("Όμιλος Δοκιμής Ρομποτικής", f.lblSelectedClubName.Text)
        f.txtDescr.Text = "Κατασκευή και προγραμματισμός ρομπότ"
        f.txtMaxSt.Text = "15"
        f.chkEnabled.Checked = True
        f.chkVisible.Checked = True
        f.chkApproved.Checked = True
        FormDriver.Pump()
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
        FormDriver.Pump()
        Assert.Equal("Όμιλος Δοκιμής Ρομποτικής ΙΙ", TestHost.Sql("SELECT Name FROM tblClubs WHERE tblClubsID=@p0", id).Rows(0)(0))
        Assert.NotNull(ClubRow(f, "Όμιλος Δοκιμής Ρομποτικής ΙΙ"))

        f.dgvClubNames.CurrentCell = ClubRow(f, "Όμιλος Δοκιμής Ρομποτικής ΙΙ").Cells("Όνομα Ομίλου")
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdDelete.PerformClick()
        FormDriver.Pump()
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblClubs WHERE tblClubsID=@p0", id).Rows(0)(0))
        Assert.Null(ClubRow(f, "Όμιλος Δοκιμής Ρομποτικής ΙΙ"))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub
End Class
