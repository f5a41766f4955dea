' Each test seeds pupils through TestHost.Sql, opens frmRegistration_RegisterStudent, clicks a
' Settings menu item and then checks the outcome. Depending on the test, that outcome is the
' workbook handed back by RegistrationHost.ShownWorkbook, files on disk, or rows in the
' registration tables. Rows and Cell turn a returned sheet into text and look up a value by pupil
' key and header. SeedStudent and WriteSheet build the input, in the database and as .xlsx files.
' Dialog answers and the picked file must be queued before the click, one answer per prompt in the
' order the form asks. The time taken just before each click, with a text from the expected rows,
' is what ShownWorkbook uses to find the result.
Imports Xunit
Imports Melvirel
Imports ClosedXML.Excel

''' <summary>
''' frmRegistration_RegisterStudent's Excel and CSV work: the exports (through the Excel stand-in,
''' which saves what Excel would show into Office under the temp folder), the changes since the
''' MySchool export, and the MySchool / OtherSchool imports from .xlsx files the tests write.
''' </summary>
Public Class RegistrationExcelTests
    ''' <summary>The values of a sheet as rows of text, the header row first.</summary>
    Private Shared Function Rows(ws As IXLWorksheet) As List(Of List(Of String))
        ' The sheet needs at least one used cell, because ClosedXML returns Nothing from RangeUsed
        ' on an empty sheet.
        Dim result As New List(Of List(Of String))
        Dim used = ws.RangeUsed()
        ' Indexes are relative to the used range, so row 1 is the first used row and column 1 the
        ' first used column. Blank cells inside the range read as "", which keeps every row as
        ' long as the header and lets Cell index a row by header position.
        For r = 1 To used.RowCount()
            Dim line As New List(Of String)
            For c = 1 To used.ColumnCount()
                ' GetString returns the value as text, which is why a boolean cell is compared
                ' with "TRUE" below.
                line.Add(used.Cell(r, c).GetString())
            Next
            result.Add(line)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Finds the first row whose cells include key as a whole value, in any column, so key must not
    ''' equal any other cell. Cell(r, "8201", "Τμήμα") finds the 8201 row, then takes the value at
    ''' the header's index of "Τμήμα". A missing key throws from First, and a missing header gives
    ''' index -1, which throws.
    ''' </summary>
    Private Shared Function Cell(rows As List(Of List(Of String)), key As String, column As String) As String
        Dim row = rows.First(Function(r) r.Contains(key))
        Return row(rows(0).IndexOf(column))
    End Function

    ''' <summary>
    ''' Clears the pupil's rows in all three registration tables first, so the test can run again
    ''' against the same database. Without the clear, the final SELECT could meet duplicate AMs.
    ''' </summary>
    Private Shared Function SeedStudent(am As Integer, lastName As String, firstName As String) As Integer
        TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", am)
        TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=@p0", am)
        TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=@p0", am)
        ' The parents' mobiles are built from the AM: for 8203 the father's is "99" & 8203 & "1" =
        ' 9982031, the value the Print changes test expects. LargeFamily 1 is what the export
        ' shows as TRUE, and DefaultTel 3 selects the mother's mobile as the SMS number.
        TestHost.Sql("INSERT INTO tblRegistration_Students (AM, ID, Sex, LastName, FirstName, FatherName, MotherName, BirthPlace, DateOfBirth, HomeAddress, PostalCode, TownVillage, F_MobPhone, M_MobPhone, StMobNo, DefaultTel, OMP, OriginatingSchool, LargeFamily, Passport, FatherLastName, MotherLastName, GuardianName, GuardianLastName, HomeLandLine, stEmail, F_Email, M_Email, Nationality, Citizenship, ReligiousStatus, RefFrom, F_Profession, M_Profession, F_Origin, M_Origin, F_Origin_Town, M_Origin_Town) " &
                     "VALUES (@p0, N'812345', N'Α', @p1, @p2, N'Ανδρέας', N'Σοφία', N'Λάρνακα', '2011/03/04', N'Οδός Ζήνωνος 5', N'6020', N'Λάρνακα', N'99" & am & "1', N'99" & am & "2', N'', 3, N'Θετική', N'Γυμνάσιο Λάρνακας', 1, N'', @p1, @p1, N'', N'', N'24000000', N'', N'', N'', N'Κυπριακή', N'Κυπριακή', N'Ορθόδοξος', N'', N'Υπάλληλος', N'Δασκάλα', N'Κύπρος', N'Κύπρος', N'Λάρνακα', N'Λάρνακα')", am, lastName, firstName)
        ' Registers the pupil this school year in class Β, section Β3, with registration number
        ' equal to the AM and receipt "ΑΠ" & AM. The registration date is the SQL Server date
        ' written as yyyy/MM/dd.
        TestHost.Sql("INSERT INTO tblRegistration_Registration (AM, Class, Segment, SchoolYear, RegistrationNumber, SchoolOfOrigin, Promoted, Katetaxthi, TransferSubjects, Comments, ReceiptNo, RegDate, Registrant, reSchoolYear, reSegment, reRegDate, reRegistrant, reReceiptNo, ExcursionReceiptNo, ExcursionreReceiptNo, OMP, FinalGrade, Stasimos, reOMP) " &
                     "VALUES (@p0, N'Β', N'Β3', @p1, @p0, N'Γυμνάσιο Λάρνακας', 1, 0, N'', N'', @p2, @p3, N'Ιωάννου Μαρία', N'', N'', '1900/01/01', N'', N'', N'', N'', N'Θετική', 0, 0, N'')",
                     am, RegistrationHost.SchoolYear(), "ΑΠ" & am, MyModule.GetDateTimeFromSQLServer().ToString("yyyy/MM/dd"))
        ' Returns the pupil's identity value, read back by AM; this relies on the deletes above
        ' leaving one row per AM.
        Return CInt(TestHost.Sql("SELECT tblRegistration_StudentsID FROM tblRegistration_Students WHERE AM=@p0", am).Rows(0)(0))
    End Function

    ''' <summary>Settings > Export (normal and capitals): this year's registrations in one sheet, as Excel shows them.</summary>
    <Fact>
    Public Sub ExportToExcel_ThisYearsRegistrations()
        RegistrationHost.Seed()
        SeedStudent(8201, "Ζαχαρίου", "Ελένη")
        ' The mother's mobile is stored with a country prefix and a space; with DefaultTel 3 the
        ' export must carry it unchanged into the SMS column.
        TestHost.Sql("UPDATE tblRegistration_Students SET M_MobPhone=N'+357 9982012' WHERE AM=8201")
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        ' DoEvents lets the form finish loading before its menu items are clicked.
        Application.DoEvents()
        ' Taken before the click, so the workbook lookup is tied to this export.
        Dim since = DateTime.Now
        f.mnuSettings_Export_Normal.PerformClick()
        Application.DoEvents()
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η εξαγωγή ολοκληρώθηκε."))
        Using wb = RegistrationHost.ShownWorkbook(since, "8201")
            Assert.NotNull(wb)
            Dim r = Rows(wb.Worksheet(1))
            Assert.Equal("Τάξη", r(0)(0))
            Assert.Equal("Ζαχαρίου", Cell(r, "8201", "Επώνυμο"))
            Assert.Equal("Β3", Cell(r, "8201", "Τμήμα"))
            Assert.Equal(RegistrationHost.SchoolYear(), Cell(r, "8201", "Σχ. Έτος Εγγραφής"))
            ' LargeFamily stored as 1 comes out as the boolean TRUE.
            Assert.Equal("TRUE", Cell(r, "8201", "Πολύτεκνη Οικ."))
            Assert.Equal("+357 9982012", Cell(r, "8201", "Κινητό SMS"))
            ' The birth date is expected in the same yyyy/MM/dd text it was seeded with, not in a
            ' locale date format.
            Assert.Equal("2011/03/04", Cell(r, "8201", "Ημ/νία Γέννησης"))
            Assert.Equal("", Cell(r, "8201", "Ημ/νία Εγγραφής - (Επανεγγραφή)"))
        End Using

        ' Taken again so the capitals export is looked up from its own click rather than from the
        ' first workbook.
        since = DateTime.Now
        f.mnuSettings_Export_AllCaps.PerformClick()
        Application.DoEvents()
        Using wb = RegistrationHost.ShownWorkbook(since, "8201")
            Assert.NotNull(wb)
            ' Capitals drop the accent as well as raising case: Ζαχαρίου becomes ΖΑΧΑΡΙΟΥ, with ί
            ' turned into a plain Ι.
            Assert.Equal("ΖΑΧΑΡΙΟΥ", Cell(Rows(wb.Worksheet(1)), "8201", "Επώνυμο"))
        End Using
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>Settings > Export all: the four registration tables, to four sheets of a workbook and to four CSV files.</summary>
    <Fact>
    Public Sub ExportAll_ToExcelSheetsAndCsvFiles()
        RegistrationHost.Seed()
        SeedStudent(8202, "Πετρίδου", "Χαρά")
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        Dim since = DateTime.Now
        ' The Yes answers the prompt the Export all command asks before it writes.
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.mnuSettings_ExportAll.PerformClick()
        Application.DoEvents()
        Using wb = RegistrationHost.ShownWorkbook(since, "Πετρίδου")
            Assert.NotNull(wb)
            ' One sheet per table.
            Assert.Equal(4, wb.Worksheets.Count)
        End Using

        ' The CSV folder sits under the current directory and is removed first, so the File.Exists
        ' checks only see files written by this click.
        Dim folder = IO.Path.Combine(Environment.CurrentDirectory, "RegistrationCSV")
        If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
        f.mnuSettings_ExportAll_CSV.PerformClick()
        Application.DoEvents()
        For Each t In {"tblRegistration_CustomFields", "tblRegistration_OtherInfo", "tblRegistration_Registration", "tblRegistration_Students"}
            Assert.True(IO.File.Exists(IO.Path.Combine(folder, t & ".csv")), t)
        Next
        ' The files are read as UTF-16 (Encoding.Unicode); reading them in another encoding would
        ' garble the Greek names.
        Dim lines = IO.File.ReadAllLines(IO.Path.Combine(folder, "tblRegistration_Students.csv"), Text.Encoding.Unicode)
        ' Every value is quoted and separated by tabs, and the identity column comes first, ahead
        ' of AM.
        Assert.StartsWith("""tblRegistration_StudentsID""" & vbTab & """AM""", lines(0))
        ' The quote and tab after 8202 make sure the whole AM cell is matched, not a longer number
        ' that begins with it.
        Assert.Contains(lines, Function(l) l.Contains("""8202""" & vbTab) AndAlso l.Contains("""Πετρίδου"""))
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>Writes Sheet1 of an .xlsx as MySchool exports it: a header row, then one row per student, every value as text.</summary>
    Private Shared Sub WriteSheet(path As String, header() As String, ParamArray rows()() As String)
        ' The header goes in row 1 and pupil r in row r + 2.
        Using wb As New XLWorkbook()
            Dim ws = wb.AddWorksheet("Sheet1")
            For c = 0 To header.Length - 1
                ws.Cell(1, c + 1).SetValue(header(c))
            Next
            For r = 0 To rows.Length - 1
                For c = 0 To rows(r).Length - 1
                    ' Empty strings leave the cell blank rather than holding empty text, so a
                    ' footer row written this way has no Μητρώο cell at all. SetValue with a
                    ' String stores text, so AMs and dates stay text as in MySchool's file.
                    If rows(r)(c) <> "" Then ws.Cell(r + 2, c + 1).SetValue(rows(r)(c))
                Next
            Next
            wb.SaveAs(path)
        End Using
    End Sub

    ''' <summary>
    ''' Settings > Print changes: MySchool.xlsx (next to the program) against the registrations. A
    ''' pupil only in the file is listed as new; a pupil whose town and father's mobile differ gets
    ''' one row per field (the file's value, then the registration's).
    ''' </summary>
    <Fact>
    Public Sub PrintChanges_ListsNewStudentsAndChangedFields()
        RegistrationHost.Seed()
        SeedStudent(8203, "Ηλία", "Στέλλα")
        Dim file = IO.Path.Combine(Environment.CurrentDirectory, "MySchool.xlsx")
        ' For 8203 only the town (Αραδίππου against the seeded Λάρνακα) and the father's mobile
        ' (99111111 against 9982031) differ. Name, birth date and identity number match the seeded
        ' values. 8299 has no registration, so it counts as new.
        WriteSheet(file, {"Μητρώο", "Επώνυμο", "Όνομα", "Πόλη (1)", "Κινητό (2) - Πατέρα", "Ημ/νία Γέννησης", "Αρ. Ταυτότητας"},
                   {"8203", "Ηλία", "Στέλλα", "Αραδίππου", "99111111", "2011/03/04", "812345"},
                   {"8299", "Νεοφύτου", "Μάριος", "Λάρνακα", "", "", ""})
        Try
            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            Dim since = DateTime.Now
            f.mnuSettings_PrintChanges.PerformClick()
            Application.DoEvents()
            Using wb = RegistrationHost.ShownWorkbook(since, "8299")
                Assert.NotNull(wb)
                Dim added = Rows(wb.Worksheet("Sheet1"))
                Assert.Equal({"AM", "Επώνυμο", "Όνομα"}, added(0))
                Assert.Equal({"8299", "Νεοφύτου", "Μάριος"}, added(1))
                ' Header plus the one new pupil; the seeded 8203 must not show up here.
                Assert.Equal(2, added.Count)
                Dim changed = Rows(wb.Worksheet("Sheet2"))
                Assert.Equal({"AM", "Επώνυμο", "Όνομα", "Πεδίο", "Παλιά Τιμή", "Νέα Τιμή"}, changed(0))
                Assert.Contains(changed, Function(r) r.SequenceEqual({"8203", "Ηλία", "Στέλλα", "Πόλη (1)", "Αραδίππου", "Λάρνακα"}))
                Assert.Contains(changed, Function(r) r.SequenceEqual({"8203", "Ηλία", "Στέλλα", "Κινητό (2) - Πατέρα", "99111111", "9982031"}))
                ' Header plus two field rows: the matching birth date and identity number add
                ' none.
                Assert.Equal(3, changed.Count)
            End Using
            f.Close()
            f.Dispose()
        Finally
            ' The file is removed even on failure, so the next Print changes test reads only its
            ' own MySchool.xlsx.
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>
    ''' Settings > Print changes with a sheet that ends in a row without Μητρώο (a footer) and a
    ''' pupil whose registration has no birth date: the footer is passed over, and the file's
    ''' date is listed against the empty one.
    ''' </summary>
    <Fact>
    Public Sub PrintChanges_PassesOverRowsWithoutAMAndListsAMissingBirthDate()
        RegistrationHost.Seed()
        SeedStudent(8209, "Κωνσταντίνου", "Άννα")
        ' A NULL birth date is the empty side of the comparison expected in Sheet2.
        TestHost.Sql("UPDATE tblRegistration_Students SET DateOfBirth=NULL WHERE AM=8209")
        Dim file = IO.Path.Combine(Environment.CurrentDirectory, "MySchool.xlsx")
        WriteSheet(file, {"Μητρώο", "Επώνυμο", "Όνομα", "Ημ/νία Γέννησης"},
                   {"8209", "Κωνσταντίνου", "Άννα", "2011/03/04"},
                   {"", "Σύνολο μαθητών: 1", "", ""})
        Try
            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            Dim since = DateTime.Now
            f.mnuSettings_PrintChanges.PerformClick()
            Application.DoEvents()
            Using wb = RegistrationHost.ShownWorkbook(since, "8209")
                Assert.NotNull(wb)
                ' Neither the footer nor the registered 8209 may be counted as a new pupil.
                Assert.DoesNotContain(Rows(wb.Worksheet("Sheet1")), Function(r) r.Contains("Σύνολο μαθητών: 1"))
                Dim changed = Rows(wb.Worksheet("Sheet2"))
                ' The old value is the file's date and the new value is "" for the missing
                ' registration date. Row 0 is the header.
                Assert.Equal({"8209", "Κωνσταντίνου", "Άννα", "Ημ/νία Γέννησης", "2011/03/04", ""}, changed(1))
                ' Names match, so the date is the only change listed.
                Assert.Equal(2, changed.Count)
            End Using
            f.Close()
            f.Dispose()
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>
    ''' Settings > Load data > MySchool: the pupils of the school's own .xlsx, picked in the file
    ''' dialog, are added or updated, with this year's registration; the contact telephone becomes
    ''' the SMS choice (the mother's mobile gives 3). Pupils missing from the file are kept (No).
    ''' </summary>
    <Fact>
    Public Sub LoadData_MySchool_AddsAndUpdatesStudentsFromXlsx()
        RegistrationHost.Seed()
        SeedStudent(8206, "Μιχαήλ", "Ραφαέλα")
        SeedStudent(8207, "Φιλίππου", "Ιάσονας")
        ' Removing 8205 makes it a pupil the import has to add; 8207 is left out of the file, to
        ' check pupils that are absent are kept.
        TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=8205")
        TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=8205")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "MySchool-8205.xlsx")
        ' 8205's contact telephone equals the mother's mobile (99820502), which should give
        ' DefaultTel 3. 8206 only changes town, to Ορμήδεια, and keeps class Β and section Β3.
        WriteSheet(file, {"Μητρώο", "Επώνυμο", "Όνομα", "Φύλο", "Πόλη (1)", "Κινητό (2) - Πατέρα", "Κινητό (3) - Μητέρας", "Τηλέφωνο Επικοινωνίας", "Ημ/νία Γέννησης", "Τάξη", "Τμήμα", "Απ. εκδρομών 1"},
                   {"8205", "Αντωνίου", "Δανάη", "Θ", "Πάφος", "99820501", "99820502", "99820502", "2012/09/15", "Α", "Α2", "Ε-55"},
                   {"8206", "Μιχαήλ", "Ραφαέλα", "Θ", "Ορμήδεια", "", "", "", "", "Β", "Β3", ""})
        Try
            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            ' One answer per prompt, in the order the import asks them. 8207, absent from the
            ' file, is checked below to still exist after the No.
            TestHost.Answers.Enqueue(DialogResult.OK)
            TestHost.Answers.Enqueue(DialogResult.Yes)
            TestHost.Answers.Enqueue(DialogResult.No)
            TestHost.Answers.Enqueue(DialogResult.OK)
            ' The path is set before the click so the file dialog the import opens returns it.
            RegistrationHost.FileDialogPick(file)
            f.mnuSettings_LoadData_MySchool.PerformClick()
            Application.DoEvents()
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η Ανάγνωση Δεδομένων ολοκληρώθηκε με επιτυχία."))

            Dim added = TestHost.Sql("SELECT * FROM tblRegistration_Students WHERE AM=8205").Rows.Cast(Of DataRow).Single()
            Assert.Equal("Αντωνίου", added("LastName"))
            Assert.Equal("Δανάη", added("FirstName"))
            Assert.Equal("Πάφος", added("TownVillage"))
            ' The text 2012/09/15 is stored as a date.
            Assert.Equal(New Date(2012, 9, 15), CDate(added("DateOfBirth")))
            Assert.Equal(3, CInt(added("DefaultTel")))
            Dim reg = TestHost.Sql("SELECT * FROM tblRegistration_Registration WHERE AM=8205").Rows.Cast(Of DataRow).Single()
            Assert.Equal(RegistrationHost.SchoolYear(), reg("SchoolYear"))
            Assert.Equal("Α", reg("Class"))
            Assert.Equal("Α2", reg("Segment"))
            ' The file's "Απ. εκδρομών 1" column lands in ReceiptNo of this year's registration.
            Assert.Equal("Ε-55", reg("ReceiptNo"))

            Assert.Equal("Ορμήδεια", TestHost.Sql("SELECT TownVillage FROM tblRegistration_Students WHERE AM=8206").Rows(0)(0))
            Assert.Equal("Β3", TestHost.Sql("SELECT Segment FROM tblRegistration_Registration WHERE AM=8206").Rows(0)(0))
            ' 8207 was not in the file and is still there.
            Assert.Equal(1, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Students WHERE AM=8207").Rows(0)(0))
            f.Close()
            f.Dispose()
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>
    ''' Settings > Load data > Other school: each sheet's pupils are added as not yet registered
    ''' (AM 0), replacing the earlier unregistered ones (Yes); Settings > Delete not registered
    ''' then removes them.
    ''' </summary>
    <Fact>
    Public Sub LoadData_OtherSchool_AddsUnregisteredStudents_ThenDeleteNotRegistered()
        RegistrationHost.Seed()
        ' An unregistered pupil (AM 0) from before the import; the Yes answers should replace it,
        ' so only the two file pupils remain.
        TestHost.Sql("INSERT INTO tblRegistration_Students (AM, LastName, FirstName) VALUES (0, N'Παλαιός', N'Μη Εγγεγραμμένος')")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "OtherSchool-8208.xlsx")
        ' Μητρώο is blank for both pupils: pupils from another school have no AM here.
        WriteSheet(file, {"Μητρώο", "Επώνυμο", "Όνομα", "Όνομα Πατέρα", "Σχολείο Εγγραφής", "Διεύθυνση (1)"},
                   {"", "Χατζηγεωργίου", "Ορέστης", "Πάμπος", "Δημοτικό Αγίου Δομετίου", "Οδός Ήρας 8"},
                   {"", "Κλεάνθους", "Νεφέλη", "Κλεάνθης", "Δημοτικό Αγίου Δομετίου", "Οδός Δίας 2"})
        Try
            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            TestHost.Answers.Enqueue(DialogResult.OK)
            TestHost.Answers.Enqueue(DialogResult.Yes)
            TestHost.Answers.Enqueue(DialogResult.Yes)
            TestHost.Answers.Enqueue(DialogResult.OK)
            RegistrationHost.FileDialogPick(file)
            f.mnuSettings_LoadData_OtherSchool.PerformClick()
            Application.DoEvents()
            Dim rows = TestHost.Sql("SELECT LastName, FirstName, FatherName, OriginatingSchool, HomeAddress FROM tblRegistration_Students WHERE AM=0 ORDER BY LastName")
            ' Two rows, not three: the earlier AM 0 pupil was replaced.
            Assert.Equal(2, rows.Rows.Count)
            ' Ordered by last name, Κλεάνθους comes before Χατζηγεωργίου.
            Assert.Equal("Κλεάνθους", rows.Rows(0)("LastName"))
            Assert.Equal("Δημοτικό Αγίου Δομετίου", rows.Rows(0)("OriginatingSchool"))
            Assert.Equal("Πάμπος", rows.Rows(1)("FatherName"))
            Assert.Equal("Οδός Ήρας 8", rows.Rows(1)("HomeAddress"))

            ' Opened, an unregistered pupil gets this year's three registration forms with the school of origin.
            Dim id = CInt(TestHost.Sql("SELECT tblRegistration_StudentsID FROM tblRegistration_Students WHERE LastName=N'Κλεάνθους'").Rows(0)(0))
            ' Setting _StudentID before Show makes the form load that pupil instead of a blank
            ' record.
            Dim g As New frmRegistration_RegisterStudent With {._StudentID = id}
            g.Show()
            Application.DoEvents()
            Assert.Equal("Νεφέλη", g.txtFirstName.Text)
            Assert.Equal("Δημοτικό Αγίου Δομετίου", g.txtSchoolOfOrigin.Text)
            Assert.Equal(RegistrationHost.SchoolYear(), g.txtSchoolYear.Text)
            g.Close()
            g.Dispose()

            ' Confirms the delete prompt.
            TestHost.Answers.Enqueue(DialogResult.Yes)
            f.mnuSettings_Delete_NotRegistered.PerformClick()
            Application.DoEvents()
            Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Students WHERE AM=0").Rows(0)(0))
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η διαγραφή ολοκληρώθηκε."))
            f.Close()
            f.Dispose()
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>Settings > Load data > Other school: a workbook of two sheets, the second the longer, has the pupils of both added.</summary>
    <Fact>
    Public Sub LoadData_OtherSchool_AddsThePupilsOfEverySheet()
        RegistrationHost.Seed()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "OtherSchool-8209.xlsx")
        WriteSheet(file, {"Μητρώο", "Επώνυμο", "Όνομα"}, {"", "Σάββα", "Λουκάς"})
        Using wb As New XLWorkbook(file)
            ' CopyTo copies Sheet1, including its pupil row. Overwriting B2 and adding row 3
            ' leaves Sheet2 with Ζαχαρίου Λουκάς and Ευθυμίου Ηρώ, one row longer than Sheet1.
            Dim ws = wb.Worksheet("Sheet1").CopyTo("Sheet2")
            ws.Cell(2, 2).SetValue("Ζαχαρίου")
            ws.Cell(3, 2).SetValue("Ευθυμίου")
            ws.Cell(3, 3).SetValue("Ηρώ")
            wb.Save()
        End Using
        Try
            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            TestHost.Answers.Enqueue(DialogResult.OK)
            TestHost.Answers.Enqueue(DialogResult.Yes)
            TestHost.Answers.Enqueue(DialogResult.Yes)
            TestHost.Answers.Enqueue(DialogResult.OK)
            RegistrationHost.FileDialogPick(file)
            f.mnuSettings_LoadData_OtherSchool.PerformClick()
            Application.DoEvents()
            ' The exact list of three relies on the Yes answers replacing earlier AM 0 pupils; any
            ' left by other tests would otherwise appear in it.
            Dim names = TestHost.Sql("SELECT LastName FROM tblRegistration_Students WHERE AM=0 ORDER BY LastName").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)))
            Assert.Equal({"Ευθυμίου", "Ζαχαρίου", "Σάββα"}, names)
            f.Close()
            f.Dispose()
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class
