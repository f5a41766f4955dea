' Exercises frmYlh against the test database. Each test first empties the maths teacher's
' TaughtMaterial rows and inserts its own, refreshes the program's in-memory copy, and then opens
' the form. The first test checks that the listed rows follow the date pickers, that the Excel
' export contains the filtered row, and that the print runs. The second test checks that a longer
' list prints on two pages each time it is printed from the preview.
Imports System.IO.Compression
Imports System.Windows.Forms
Imports Xunit

''' <summary>frmYlh: the taught material (ύλη) of the teacher's class between two dates, exported to Excel and printed.</summary>
Public Class DeclareTestYlhTests

    <Fact>
    Public Sub TaughtMaterial_IsShownBetweenTheDates_ExportedAndPrinted()
        DeclareTestFixture.Seed()
        ' Dates come from the server's clock. The assertions expect the form's opening range to
        ' include the lessons 20 and 6 days back and to exclude the one 2 days ahead.
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        ' Only the teacher's own rows are removed, so the grid lists exactly the three lessons
        ' inserted below.
        TestHost.Sql("DELETE FROM TaughtMaterial WHERE Teacher=@p0", DeclareTestFixture.Maths)
        For Each m In {New With {.D = today.AddDays(-20), .P = 2, .C = "Εξισώσεις πρώτου βαθμού"},
                       New With {.D = today.AddDays(-6), .P = 5, .C = "Ανισώσεις πρώτου βαθμού"},
                       New With {.D = today.AddDays(2), .P = 2, .C = "Συστήματα εξισώσεων"}}
            TestHost.Sql("INSERT INTO TaughtMaterial (Dte, Period, Content, Teacher, TmSynd, Subject) VALUES (@p0, @p1, @p2, @p3, @p4, N'Μαθηματικά')", m.D, m.P, m.C, DeclareTestFixture.Maths, DeclareTestFixture.ClassName)
        Next
        ' The rows were written with plain SQL, so the program's in-memory table is copied again
        ' before the form opens.
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTaughtMaterial_()

        Dim f As New Global.Melvirel.frmYlh
        f.Show()
        Pump()
        Assert.Equal(DeclareTestFixture.ClassName, f.dgvTmhmaSyndidaskalia.Rows(0).Cells("Τμήμα/Συνδιδασκαλία").Value)
        ' This is a function rather than a value, so each call re-reads the grid after the filter
        ' changes.
        Dim content = Function() f.dgvYlh.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Ύλη").Value)).ToArray()
        ' The newest lesson comes first: the one 6 days back is listed before the one 20 days
        ' back.
        Assert.Equal({"Ανισώσεις πρώτου βαθμού", "Εξισώσεις πρώτου βαθμού"}, content())
        ' The day column holds the weekday name in the current culture's "dddd" form.
        Assert.Equal(today.AddDays(-6).ToString("dddd"), f.dgvYlh.Rows(0).Cells("Μέρα").Value)
        ' With the start 10 days back, the lesson 20 days back drops out and only the one 6 days
        ' back remains.
        f.dtpFrom.Value = today.AddDays(-10)
        Pump()
        Assert.Equal({"Ανισώσεις πρώτου βαθμού"}, content())

        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "Office")
        ' One second of slack lets a workbook whose write time is rounded down still count as new.
        Dim since = DateTime.Now.AddSeconds(-1)
        f.cmdExport2Excel.PerformClick()
        Pump()
        ' The newest workbook written since the click is taken, so workbooks left by earlier runs
        ' in the same folder are ignored.
        Dim book = IO.Directory.GetFiles(folder, "*.xlsx").Where(Function(p) IO.File.GetLastWriteTime(p) >= since).OrderByDescending(Function(p) IO.File.GetLastWriteTime(p)).FirstOrDefault()
        Assert.NotNull(book)
        Using z = ZipFile.OpenRead(book)
            ' An .xlsx file is a zip archive. The text of every part under xl/ is joined, so the
            ' string is found whether it sits in the shared strings or in a sheet.
            Dim text = String.Join("", z.Entries.Where(Function(e) e.FullName.StartsWith("xl/")).Select(Function(e) New IO.StreamReader(e.Open()).ReadToEnd()))
            Assert.Contains("Ανισώσεις πρώτου βαθμού", text)
        End Using

        ' FormDriver.Printed runs the print button's click, using the text "Σχολείο", and must
        ' return a result.
        Assert.NotNull(FormDriver.Printed(Sub() f.cmdPrint.PerformClick(), "Σχολείο"))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' 45 lessons print on two pages. With the print dialog cancelled the preview opens, and each
    ''' print from it gives both pages again.
    ''' </summary>
    <Fact>
    Public Sub TaughtMaterial_PrintedFromThePreview_HasEveryPage()
        DeclareTestFixture.Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        TestHost.Sql("DELETE FROM TaughtMaterial WHERE Teacher=@p0", DeclareTestFixture.Maths)
        ' 45 lessons, one per day going back from yesterday, all in period 2.
        For i = 1 To 45
            TestHost.Sql("INSERT INTO TaughtMaterial (Dte, Period, Content, Teacher, TmSynd, Subject) VALUES (@p0, 2, @p1, @p2, @p3, N'Μαθηματικά')", today.AddDays(-i), "Ενότητα " & i, DeclareTestFixture.Maths, DeclareTestFixture.ClassName)
        Next
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTaughtMaterial_()
        Dim f As New Global.Melvirel.frmYlh
        f.Show()
        Pump()
        ' All 45 lessons fall inside the form's opening range.
        Assert.Equal(45, f.dgvYlh.Rows.Count)
        Dim pages As New List(Of Integer)
        ' Each element is one rendering from the preview, and its length is that rendering's page
        ' count.
        pages.AddRange(Absences.PreviewRenderedTwice(Sub() f.cmdPrint.PerformClick()).Select(Function(r) r.Length))
        ' The form is closed before the assertion, so a failed page count still leaves no window
        ' open.
        f.Close()
        f.Dispose()
        Assert.Equal({2, 2}, pages.ToArray())
    End Sub
End Class
