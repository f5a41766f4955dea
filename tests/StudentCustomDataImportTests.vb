' Exercises frmCustomDataImport against the test database: each test seeds rows with TestHost.Sql,
' opens the form, changes a bound grid or its DataTable, clicks a save button and reads the tables
' back. Every test begins with RegistrationHost.Seed and deletes the rows it is about to insert,
' so a rerun finds the same state. Application.DoEvents follows each Show, tab switch and click so
' the form's handlers have run before anything is checked. Pastes are put on the clipboard by
' CopyAsExcel and delivered by calling the form's private key handler through CallPrivate.
Imports Xunit
Imports Melvirel

''' <summary>
''' frmCustomDataImport: the teachers' names and workload (a new teacher gets an empty week in the
''' timetable, a rename follows into the timetable), user accounts made for teachers without a
''' PMP (user name in Latin letters, PMP from 4000 up), and the timetable grid filtered, edited
''' and saved.
''' </summary>
Public Class StudentCustomDataImportTests

    ''' <summary>
    ''' Returns the first row whose cell in the given column reads as value; the Nothing check skips
    ''' empty cells such as the new-row placeholder, and First throws when nothing matches, so a
    ''' missing row fails the test right here.
    ''' </summary>
    Private Shared Function Row(grid As DataGridView, column As String, value As String) As DataGridViewRow
        Return grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(column).Value IsNot Nothing AndAlso r.Cells(column).Value.ToString() = value)
    End Function

    <Fact>
    Public Sub TeacherNames_SaveRenameAndAddWithTimetable()
        RegistrationHost.Seed()
        ' Both the old and the new names are cleared from Teachers and TimeTable, so the Single
        ' calls below find exactly one row each.
        For Each n In {"Λαμπρόπουλος Άγγελος", "Λαμπροπούλου Αγγελική", "Μιχαηλίδου Εύα"}
            TestHost.Sql("DELETE FROM Teachers WHERE FullName=@p0", n)
            TestHost.Sql("DELETE FROM TimeTable WHERE TeacherName=@p0", n)
        Next
        ' PMP P9001 identifies the row across the rename, and the one history lesson in TimeTable
        ' shows whether the timetable follows the new name.
        TestHost.Sql("INSERT INTO Teachers (PMP, FullName, TotSub, TPforSub, NoSubs, TPforSub2) VALUES (N'P9001', N'Λαμπρόπουλος Άγγελος', 7, 0, 0, 0)")
        TestHost.Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (N'Λαμπρόπουλος Άγγελος', N'Τρίτη', 3, N'Ιστορία', N'Β89', N'Α1')")
        Dim f As New frmCustomDataImport
        f.Show()
        Application.DoEvents()
        f.TabControl1.SelectedTab = f.TabPage3
        Application.DoEvents()
        Dim r = Row(f.dgvTeacherNames, "Ονοματεπώνυμο", "Λαμπρόπουλος Άγγελος")
        r.Cells("Ονοματεπώνυμο").Value = "Λαμπροπούλου Αγγελική"
        r.Cells("TotSub").Value = 5
        Dim t = CType(f.dgvTeacherNames.DataSource, DataTable)
        ' The new teacher goes into the bound DataTable rather than through the grid: seven values
        ' in column order, with only the third, the name, filled.
        t.Rows.Add(DBNull.Value, "", "Μιχαηλίδου Εύα", DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value)
        f.cmdSaveTeacherNames.PerformClick()
        Application.DoEvents()

        ' The renamed teacher must be one row that kept PMP P9001, took the edited TotSub 5 and
        ' still has NoSubs 0, and no row may keep the old name.
        Dim renamed = TestHost.Sql("SELECT PMP, TotSub, NoSubs FROM Teachers WHERE FullName=N'Λαμπροπούλου Αγγελική'").Rows.Cast(Of DataRow).Single()
        Assert.Equal("P9001", renamed("PMP"))
        Assert.Equal(5, CInt(renamed("TotSub")))
        Assert.Equal(0, CInt(renamed("NoSubs")))
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM Teachers WHERE FullName=N'Λαμπρόπουλος Άγγελος'").Rows(0)(0))
        Assert.Equal("Ιστορία", TestHost.Sql("SELECT Subject FROM TimeTable WHERE TeacherName=N'Λαμπροπούλου Αγγελική'").Rows(0)(0))
        ' TotSub was left null in the grid, yet the saved row is expected to hold 7, and the new
        ' teacher gets 40 TimeTable rows with an empty Subject as its empty week.
        Dim added = TestHost.Sql("SELECT TotSub FROM Teachers WHERE FullName=N'Μιχαηλίδου Εύα'").Rows.Cast(Of DataRow).Single()
        Assert.Equal(7, CInt(added("TotSub")))
        Assert.Equal(40, TestHost.Sql("SELECT COUNT(*) FROM TimeTable WHERE TeacherName=N'Μιχαηλίδου Εύα' AND Subject=''").Rows(0)(0))

        ' A user for the teacher without a PMP: surname in Latin letters plus the initial of the name.
        TestHost.Sql("DELETE FROM tblUsers WHERE UserName LIKE 'Michailidou%'")
        f.txtPassword.Text = "Kodikos-9"
        f.cmdAutoGenarateUsers.PerformClick()
        Application.DoEvents()
        Dim u = TestHost.Sql("SELECT UserName, userFirstName, userLastName, userPMP, userPassword, userPrivilages, userApproved FROM tblUsers WHERE UserName LIKE 'Michailidou%'").Rows.Cast(Of DataRow).Single()
        ' The user name is the surname in Latin letters followed by the first name's initial,
        ' while first and last name are stored in Greek as the teacher row has them.
        Assert.Equal("MichailidouE", u("UserName"))
        Assert.Equal("Εύα", u("userFirstName"))
        Assert.Equal("Μιχαηλίδου", u("userLastName"))
        ' Only a lower bound is checked for the new PMP, and the same number must appear on the
        ' teacher row, which ties the account to that teacher.
        Assert.True(CInt(u("userPMP")) >= 4000)
        Assert.Equal(MyModule.Encrypt("Kodikos-9", "Kodikos-9"), u("userPassword"))
        Assert.Equal(5, CInt(u("userPrivilages")))
        Assert.Equal(u("userPMP"), TestHost.Sql("SELECT PMP FROM Teachers WHERE FullName=N'Μιχαηλίδου Εύα'").Rows(0)(0))
        f.Close()
        f.Dispose()
        RegistrationHost.Seed()
    End Sub

    <Fact>
    Public Sub Timetable_FilterEditAddDeleteAndSave()
        RegistrationHost.Seed()
        TestHost.Sql("DELETE FROM TimeTable WHERE TeacherName=@p0", RegistrationHost.TeacherFullName)
        For Each p In {1, 2, 3}
            TestHost.Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (@p0, N'Τετάρτη', @p1, N'Φιλολογία', N'Α89', N'Α3')", RegistrationHost.TeacherFullName, p)
        Next
        Dim f As New frmCustomDataImport
        f.Show()
        Application.DoEvents()
        f.chkAllowNewEntries.Checked = True
        f.TabControl1.SelectedTab = f.TabPage2
        Application.DoEvents()
        ' With the name filter and TmSynd Α89 set, exactly the three seeded rows must show; the
        ' new-row placeholder is not counted.
        f.txtTeacherName.Text = "Ιωάννου"
        f.txtTmSynd.Text = "Α89"
        Assert.Equal(3, f.dgvTeachers.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
        Dim t = CType(f.dgvTeachers.DataSource, DataTable)
        ' Changes go straight to the DataTable: period 1 gets a new subject, period 3 is marked
        ' deleted, and two Πέμπτη rows are added, one for the seeded teacher and one for a name
        ' the test never inserts.
        t.Select("[Περίοδος]=1").Single()("Μάθημα") = "Αρχαία"
        t.Select("[Περίοδος]=3").Single().Delete()
        t.Rows.Add(DBNull.Value, RegistrationHost.TeacherFullName, "Πέμπτη", 4, "Λογοτεχνία", "Α4", "Α89")
        t.Rows.Add(DBNull.Value, "Άγνωστος Καθηγητής", "Πέμπτη", 5, "Λογοτεχνία", "Α4", "Α89")
        TestHost.Messages.Clear()
        f.cmdSavedgvTeachers.PerformClick()
        Application.DoEvents()
        ' The save must show no message, yet the row for the never-inserted name is expected to be
        ' left out of TimeTable.
        Assert.Empty(TestHost.Messages)
        ' Day descending puts Τετάρτη before Πέμπτη, so the expected order is edited period 1,
        ' untouched period 2, then the added period 4, with deleted period 3 gone.
        Dim rows = TestHost.Sql("SELECT [Day], Period, Subject, Room FROM TimeTable WHERE TeacherName=@p0 ORDER BY [Day] DESC, Period", RegistrationHost.TeacherFullName)
        Assert.Equal({"Τετάρτη 1 Αρχαία", "Τετάρτη 2 Φιλολογία", "Πέμπτη 4 Λογοτεχνία"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r("Day") & " " & r("Period") & " " & r("Subject")).ToArray())
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM TimeTable WHERE TeacherName=N'Άγνωστος Καθηγητής'").Rows(0)(0))
        ' Reloaded after the save: nothing left to save.
        Assert.False(f.needsSaving())
        Assert.Equal(3, f.dgvTeachers.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
        f.Close()
        f.Dispose()
    End Sub
    ''' <summary>Puts text on the clipboard as Excel copies cells: the CSV format, as a stream.</summary>
    Private Shared Sub CopyAsExcel(csv As String)
        ' Clipboard calls need a single-threaded apartment, so the data is set on a new STA
        ' thread, and Join blocks until it is on the clipboard before the test pastes.
        Dim t As New Threading.Thread(Sub()
                                          Dim d As New DataObject()
                                          ' The CSV format is given as a MemoryStream of bytes in
                                          ' Text.Encoding.Default rather than as a string.
                                          d.SetData(DataFormats.CommaSeparatedValue, New IO.MemoryStream(Text.Encoding.Default.GetBytes(csv)))
                                          Clipboard.SetDataObject(d, True)
                                      End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        t.Join()
    End Sub

    ''' <summary>
    ''' Ctrl+V in the timetable grid pastes rows copied from Excel (fields split on ';') from the
    ''' current cell on, over the rows there and appending rows past the end, which the save then
    ''' writes; rows wider than the columns left from the current cell are refused.
    ''' </summary>
    <Fact>
    Public Sub Timetable_PasteFromExcelAndSave()
        RegistrationHost.Seed()
        TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd=N'Γ89'")
        TestHost.Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (@p0, N'Τετάρτη', 1, N'Φιλολογία', N'Γ89', N'Α3')", RegistrationHost.TeacherFullName)
        Dim f As New frmCustomDataImport
        f.Show()
        Application.DoEvents()
        f.chkAllowNewEntries.Checked = True
        f.TabControl1.SelectedTab = f.TabPage2
        Application.DoEvents()
        f.txtTmSynd.Text = "Γ89"
        Dim grid = f.dgvTeachers
        Dim ctrlV As New KeyEventArgs(Keys.Control Or Keys.V)
        ' Each line holds six ';'-separated fields in grid order: name, day, period, subject, room
        ' and TmSynd.
        Dim copied = RegistrationHost.TeacherFullName & ";Παρασκευή;6;Βιολογία;Β5;Γ89" & vbCrLf &
                     RegistrationHost.TeacherFullName & ";Παρασκευή;7;Χημεία;Β6;Γ89" & vbCrLf

        ' Six fields from the day column on do not fit the grid's columns: refused.
        CopyAsExcel(copied)
        TestHost.Messages.Clear()
        grid.CurrentCell = grid.Rows(0).Cells("Μέρα")
        ' CallPrivate invokes the form's private dgvTeacherNames_KeyDown with the timetable grid
        ' as sender and the hand-built Ctrl+V, as a key press in that grid would.
        CallPrivate(f, "dgvTeacherNames_KeyDown", grid, ctrlV)
        Application.DoEvents()
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("The copy values doesn't mach with the columns headers"))
        Assert.Equal("Τετάρτη", grid.Rows(0).Cells("Μέρα").Value)

        CopyAsExcel(copied)
        ' From the first row's name on: the first row is overwritten, the second appended.
        grid.CurrentCell = grid.Rows(0).Cells("Ονοματεπώνυμο")
        CallPrivate(f, "dgvTeacherNames_KeyDown", grid, ctrlV)
        Application.DoEvents()
        ' Row 0 already holds the first pasted line, so its subject reads Βιολογία before anything
        ' is saved.
        Assert.Equal("Βιολογία", grid.Rows(0).Cells("Μάθημα").Value)
        f.cmdSavedgvTeachers.PerformClick()
        Application.DoEvents()
        ' The seeded period-1 lesson no longer exists after the save; only the two pasted lines
        ' remain, periods 6 and 7 with rooms Β5 and Β6.
        Dim rows = TestHost.Sql("SELECT [Day], Period, Subject, Room FROM TimeTable WHERE TmSynd=N'Γ89' AND TeacherName=@p0 ORDER BY Period", RegistrationHost.TeacherFullName)
        Assert.Equal({"Παρασκευή 6 Βιολογία Β5", "Παρασκευή 7 Χημεία Β6"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r("Day") & " " & r("Period") & " " & r("Subject") & " " & r("Room")).ToArray())
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>A paste lands on the rows the grid shows after it was sorted and a row deleted.</summary>
    <Fact>
    Public Sub Timetable_PasteFollowsTheSortedGridAfterADelete()
        RegistrationHost.Seed()
        TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd=N'Γ86'")
        For Each p In {1, 2, 3}
            TestHost.Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (@p0, N'Τετάρτη', @p1, N'Φιλολογία', N'Γ86', N'Α3')", RegistrationHost.TeacherFullName, p)
        Next
        Dim f As New frmCustomDataImport
        f.Show()
        Application.DoEvents()
        f.chkAllowNewEntries.Checked = True
        f.TabControl1.SelectedTab = f.TabPage2
        Application.DoEvents()
        f.txtTmSynd.Text = "Γ86"
        Dim grid = f.dgvTeachers
        ' Sorted descending, the grid shows periods 3, 2, 1; deleting the DataRowView of grid row
        ' 0 removes period 3, so row 0 then shows period 2.
        grid.Sort(grid.Columns("Περίοδος"), System.ComponentModel.ListSortDirection.Descending)
        CType(grid.Rows(0).DataBoundItem, DataRowView).Delete()
        Application.DoEvents()
        ' Two fields pasted from the subject column fill the subject and the column after it, the
        ' room.
        CopyAsExcel("Χημεία;Β6" & vbCrLf)
        grid.CurrentCell = grid.Rows(0).Cells("Μάθημα")
        CallPrivate(f, "dgvTeacherNames_KeyDown", grid, New KeyEventArgs(Keys.Control Or Keys.V))
        f.cmdSavedgvTeachers.PerformClick()
        Application.DoEvents()
        Dim rows = TestHost.Sql("SELECT Period, Subject, Room FROM TimeTable WHERE TmSynd=N'Γ86' ORDER BY Period")
        ' Period 2 must take Χημεία in room Β6 while period 1 keeps its lesson and period 3 stays
        ' deleted, so the paste followed the rows as the sorted grid shows them.
        Assert.Equal({"1 Φιλολογία Α3", "2 Χημεία Β6"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r("Period") & " " & r("Subject") & " " & r("Room")).ToArray())
        f.Close()
        f.Dispose()
    End Sub
End Class
