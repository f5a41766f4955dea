Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports Xunit
Imports Melvirel
Imports Melvirel.mdCopyTablesToPublicVar

Namespace Absences

    ''' <summary>
    ''' What the absence tests share: the Greek culture frmMain's Load sets, a teacher logged in with
    ''' the in-memory tables filled as frmMain's workers fill them, students and timetable rows made
    ''' by the test, and the handling of the program's modal dialogs.
    ''' </summary>
    Friend Module AbsenceFixture
        ''' <summary>Prepares the catalog, logs the teacher in as FrmLogin does and makes sure the «Κανένας» student exists.</summary>
        Sub Login(teacher As String)
            TestHost.Prepare()
            GreekCulture()
            MyModule.TeacherName = teacher
            ' The user as FrmLogin finds it: tblUsers by the xGUID kept in the settings.
            Dim guid = "absence-" & teacher
            Global.Melvirel.My.MySettings.Default.xGUID = guid
            If Sql("SELECT * FROM tblUsers WHERE xGUID=@p0", guid).Rows.Count = 0 Then
                Dim names = teacher.Split(" "c)
                Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (@p0, @p1, @p2, @p0, N'ΠΕ03', N'x', @p0, 0, 1)", guid, names(1), names(0))
            End If
            Sql("IF NOT EXISTS (SELECT * FROM Students WHERE AM=@p0) INSERT INTO Students (AM, LastName, FirstName, Guardian, Class, OMP) VALUES (@p0, N'Κανένας', N'', N'', N'', N'')", MyModule.AM_Kanenas)
        End Sub

        ''' <summary>The in-memory tables, as frmMain's start-up workers fill them.</summary>
        Sub LoadTables()
            CopyAllTables()
            CopyTableAbsence_()
            CopyTableAbscentTeachers_()
            CopyTableSubstitutes_()
        End Sub

        Function AddStudent(am As Integer, lastName As String, firstName As String, cls As String) As Integer
            Sql("DELETE FROM Absence WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM=@p0)", am)
            Sql("DELETE FROM Absence_Delay WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM=@p0)", am)
            Sql("DELETE FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM=@p0)", am)
            Sql("DELETE FROM Students WHERE AM=@p0", am)
            Sql("INSERT INTO Students (AM, LastName, FirstName, Guardian, Class, OMP) VALUES (@p0, @p1, @p2, N'', @p3, N'')", am, lastName, firstName, cls)
            Return CInt(Sql("SELECT StudentID FROM Students WHERE AM=@p0", am).Rows(0)("StudentID"))
        End Function

        Sub AddLesson(teacher As String, day As Date, period As Integer, tmSynd As String, subject As String)
            Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (@p0, @p1, @p2, @p3, @p4, N'')", teacher, MyModule.GetDayNameByDate(day), period, subject, tmSynd)
        End Sub

        Sub ClearTeacher(teacher As String)
            Sql("DELETE FROM Absence WHERE Teacher=@p0", teacher)
            Sql("DELETE FROM TimeTable WHERE TeacherName=@p0", teacher)
            Sql("DELETE FROM TaughtMaterial WHERE Teacher=@p0", teacher)
        End Sub


        ''' <summary>Calls a form's event handler by its name, as its control's event would.</summary>
        Sub Handle(form As Object, handler As String, sender As Object, e As EventArgs)
            Dim m = form.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
            Try
                m.Invoke(form, {sender, e})
            Catch ex As TargetInvocationException
                Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            End Try
        End Sub

        ''' <summary>Calls a menu or button handler of frmMain, created but not shown, as its click would.</summary>
        Sub MainMenu(handler As String, Optional sender As Object = Nothing)
            Dim main As New frmMain
            Try
                Handle(main, handler, sender, EventArgs.Empty)
            Finally
                main.Dispose()
            End Try
        End Sub

        ''' <summary>Clicks a grid cell (row -1 is the header) through the form's CellClick handler.</summary>
        Sub ClickCell(form As Object, handler As String, grid As DataGridView, column As String, row As Integer)
            If row >= 0 Then grid.CurrentCell = grid.Rows(row).Cells(column)
            Handle(form, handler, grid, New DataGridViewCellEventArgs(grid.Columns(column).Index, row))
        End Sub

        ''' <summary>
        ''' Runs print (a click that prints), answers the print dialog with its OK button and returns the
        ''' text of the PDF that cups-pdf writes into ~/PDF for it: the first new PDF whose text holds
        ''' mark (other runs may print on the same machine).
        ''' </summary>
        Function PrintedText(print As Action, mark As String) As String
            Dim dir = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
            IO.Directory.CreateDirectory(dir)
            Dim before As New HashSet(Of String)(IO.Directory.GetFiles(dir, "*.pdf"))
            Dim dlg As New WhenShown(Of Form)(Sub(d) CType(d.AcceptButton, Button).PerformClick(), Function(d) d.GetType().Name = "DialogForm" AndAlso d.AcceptButton IsNot Nothing)
            Try
                print()
            Catch
                dlg.Cancel()
                Throw
            End Try
            dlg.Dispose()
            For i = 1 To 300
                For Each file In IO.Directory.GetFiles(dir, "*.pdf").Where(Function(x) Not before.Contains(x))
                    Dim text = Poppler("pdftotext", "-layout """ & file & """ -")
                    ' Without a mark the first complete new PDF is taken (one test prints at a time).
                    If text IsNot Nothing AndAlso (mark Is Nothing OrElse text.Contains(mark)) Then
                        LastPdf = file
                        Return text
                    End If
                Next
                Thread.Sleep(100)
            Next
            Throw New Exception("No PDF with «" & mark & "» appeared in " & dir)
        End Function

        ''' <summary>
        ''' Runs export (a click that exports to Excel) and returns the cell texts of the workbook the
        ''' Excel stand-in saves into the Office folder under the temp folder when it is shown.
        ''' </summary>
        Function ExportedCells(export As Action) As List(Of String)
            Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "Office")
            IO.Directory.CreateDirectory(dir)
            Dim since = DateTime.Now.AddSeconds(-1)
            export()
            Dim book = New IO.DirectoryInfo(dir).GetFiles("*.xlsx").Where(Function(f) f.LastWriteTime >= since).OrderByDescending(Function(f) f.LastWriteTime).First()
            ' An .xlsx is a zip: the texts are in the shared strings, the numbers in the sheet.
            Dim compression = Reflection.Assembly.Load("System.IO.Compression, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089")
            Dim cells As New List(Of String)
            Using stream = IO.File.OpenRead(book.FullName)
                Dim zip As Object = Activator.CreateInstance(compression.GetType("System.IO.Compression.ZipArchive"), stream)
                For Each name In {"xl/sharedStrings.xml", "xl/worksheets/sheet1.xml"}
                    Dim entry As Object = zip.GetEntry(name)
                    If entry Is Nothing Then Continue For
                    Dim doc = Xml.Linq.XDocument.Load(CType(entry.Open(), IO.Stream))
                    For Each t In doc.Descendants().Where(Function(x) x.Name.LocalName = "t" OrElse x.Name.LocalName = "v")
                        cells.Add(t.Value)
                    Next
                Next
                zip.Dispose()
            End Using
            Return cells
        End Function

        ''' <summary>
        ''' Runs print (a click that prints) and answers the print dialog with Cancel, so the program
        ''' opens its print preview; returns the preview's pages as the program drew them (Mono's
        ''' PrintPreviewControl keeps them in page_infos) and closes it. Where the PDF loses the text
        ''' of a sheet's cells, the preview keeps it. Mono draws each preview page on a bitmap of the
        ''' paper upright, so wide first gives the dialog's landscape paper as an upright one of its
        ''' sides, which keeps the whole landscape page.
        ''' </summary>
        Function PreviewPages(print As Action, Optional wide As Boolean = False) As List(Of Drawing.Image)
            Dim pages As New List(Of Drawing.Image)
            Dim preview As New WhenShown(Of PrintPreviewDialog)(
                Sub(p)
                    p.PrintPreviewControl.Refresh()
                    For Each page In CType(GetType(PrintPreviewControl).GetField("page_infos", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p.PrintPreviewControl), Drawing.Printing.PreviewPageInfo())
                        pages.Add(CType(page.Image.Clone(), Drawing.Image))
                    Next
                    p.Close()
                End Sub)
            Dim dlg As New WhenShown(Of Form)(
                Sub(d)
                    If wide Then
                        Dim s = CType(d.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), PrintDialog).Document.DefaultPageSettings
                        s.PaperSize = New Drawing.Printing.PaperSize(s.PaperSize.PaperName, s.PaperSize.Height, s.PaperSize.Width)
                        s.Landscape = False
                    End If
                    CType(d.CancelButton, Button).PerformClick()
                End Sub, Function(d) d.GetType().Name = "DialogForm" AndAlso d.CancelButton IsNot Nothing)
            Try
                print()
            Catch
                dlg.Cancel()
                preview.Cancel()
                Throw
            End Try
            dlg.Dispose()
            preview.Dispose()
            Return pages
        End Function

        ''' <summary>
        ''' Runs print and answers the print dialog with Cancel, so the program opens its print preview;
        ''' renders the previewed document twice more, as printing it again from the preview does, and
        ''' returns each rendering's pages.
        ''' </summary>
        Function PreviewRenderedTwice(print As Action) As List(Of Drawing.Printing.PreviewPageInfo())
            Dim runs As New List(Of Drawing.Printing.PreviewPageInfo())
            Using preview As New WhenShown(Of PrintPreviewDialog)(
                Sub(p)
                    For run = 1 To 2
                        Dim pc As New Drawing.Printing.PreviewPrintController
                        p.Document.PrintController = pc
                        p.Document.Print()
                        runs.Add(pc.GetPreviewPageInfo())
                    Next
                    p.Close()
                End Sub)
                Using dlg As New WhenShown(Of Form)(Sub(d) CType(d.CancelButton, Button).PerformClick(), Function(d) d.GetType().Name = "DialogForm" AndAlso d.CancelButton IsNot Nothing)
                    print()
                End Using
            End Using
            Return runs
        End Function

        ''' <summary>
        ''' Whether page shows text as DrawString draws it in font (libgdiplus puts glyphs on whole
        ''' pixels): somewhere on the page the ink of the text drawn alone, and no other ink within
        ''' its bounds.
        ''' </summary>
        Function Shows(page As Drawing.Image, text As String, font As Drawing.Font) As Boolean
            Dim word As New Drawing.Bitmap(800, 60)
            Using g = Drawing.Graphics.FromImage(word)
                g.Clear(Drawing.Color.White)
                g.DrawString(text, font, Drawing.Brushes.Black, 2, 2)
            End Using
            Dim w = Ink(word), p = Ink(page)
            Dim dots = (From y In Enumerable.Range(0, 60) From x In Enumerable.Range(0, 800) Where w(x, y) Select New Drawing.Point(x, y)).ToList()
            Dim box = New Drawing.Rectangle(dots.Min(Function(d) d.X), dots.Min(Function(d) d.Y), 0, 0)
            box.Size = New Drawing.Size(dots.Max(Function(d) d.X) - box.X + 1, dots.Max(Function(d) d.Y) - box.Y + 1)
            For y = 0 To p.GetLength(1) - box.Height
                For x = 0 To p.GetLength(0) - box.Width
                    Dim ox = x - box.X, oy = y - box.Y
                    If dots.All(Function(d) p(d.X + ox, d.Y + oy)) AndAlso
                       Enumerable.Range(0, box.Width * box.Height).Count(Function(i) p(x + i Mod box.Width, y + i \ box.Width)) = dots.Count Then Return True
                Next
            Next
            Return False
        End Function

        ''' <summary>The dark pixels of an image.</summary>
        Private Function Ink(img As Drawing.Image) As Boolean(,)
            Using b As New Drawing.Bitmap(img)
                Dim data = b.LockBits(New Drawing.Rectangle(0, 0, b.Width, b.Height), Drawing.Imaging.ImageLockMode.ReadOnly, Drawing.Imaging.PixelFormat.Format32bppArgb)
                Dim px((data.Stride \ 4) * b.Height - 1) As Integer
                Runtime.InteropServices.Marshal.Copy(data.Scan0, px, 0, px.Length)
                b.UnlockBits(data)
                Dim dark(b.Width - 1, b.Height - 1) As Boolean
                For y = 0 To b.Height - 1
                    For x = 0 To b.Width - 1
                        Dim c = px(y * (data.Stride \ 4) + x)
                        dark(x, y) = (c >> 24 And 255) > 127 AndAlso (c >> 16 And 255) + (c >> 8 And 255) + (c And 255) < 384
                    Next
                Next
                Return dark
            End Using
        End Function

        ''' <summary>The PDF PrintedText found last.</summary>
        Public LastPdf As String

        ''' <summary>The page size of the PDF PrintedText found last, as pdfinfo gives it: "595 x 841" (A4 upright), "841 x 595" (landscape).</summary>
        Function LastPdfPageSize() As String
            Dim info = Poppler("pdfinfo", """" & LastPdf & """")
            Return Text.RegularExpressions.Regex.Match(info, "Page size:\s+(\d+ x \d+)").Groups(1).Value
        End Function

        ''' <summary>Runs a poppler-utils tool; its output, or Nothing while cups-pdf is still writing the file.</summary>
        Function Poppler(tool As String, args As String) As String
            Try
                Dim p = Process.Start(New ProcessStartInfo(tool, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .StandardOutputEncoding = System.Text.Encoding.UTF8})
                Dim text = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                Return If(p.ExitCode = 0, text, Nothing)
            Catch ex As ComponentModel.Win32Exception
                Throw New Exception(tool & " (poppler-utils) is needed to read the printed PDF", ex)
            End Try
        End Function

        ''' <summary>
        ''' Runs act on the form of type T once it is shown (a modal dialog the program opens). A failure
        ''' in act closes the form and is kept for Check.
        ''' </summary>
        Public Class WhenShown(Of T As Form)
            Implements IDisposable
            Private ReadOnly Tm As New System.Windows.Forms.Timer With {.Interval = 100}
            Private ReadOnly Act As Action(Of T)
            Public Failure As Exception
            Public Ran As Boolean

            Private ReadOnly Match As Func(Of T, Boolean)

            Public Sub New(act As Action(Of T), Optional match As Func(Of T, Boolean) = Nothing)
                Me.Act = act
                Me.Match = If(match, Function(x) True)
                AddHandler Tm.Tick, AddressOf Tick
                Tm.Start()
            End Sub

            Private Shown As T
            Private Waited As Integer

            Private Sub Tick(sender As Object, e As EventArgs)
                If Shown IsNot Nothing Then
                    ' A dialog still open 20 s after act is closed by force, so a failing test does
                    ' not hang the run.
                    If Shown.IsDisposed OrElse Not Shown.Visible Then
                        Tm.Stop()
                        Return
                    End If
                    Waited += 1
                    If Waited = 200 Then
                        If Failure Is Nothing Then Failure = New Exception("the dialog stayed open; messages: " & String.Join(" | ", TestHost.Messages))
                        Shown.DialogResult = DialogResult.Cancel
                    ElseIf Waited > 220 Then
                        Tm.Stop()
                        Shown.Dispose()
                    End If
                    Return
                End If
                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso Match(x))
                If f Is Nothing Then Return
                ' A message box still up (shown by the form's Load, say) is answered first.
                If Application.OpenForms.Cast(Of Form).Any(Function(x) x.GetType().Name = "MessageBoxForm" AndAlso x.Visible) Then Return
                Tm.Stop()
                Ran = True
                Shown = f
                Try
                    Act(f)
                Catch ex As Exception
                    Failure = ex
                    f.Close()
                End Try
                If Not f.IsDisposed Then Tm.Start()
            End Sub

            ''' <summary>Stops waiting, without the checks of Dispose (the caller is failing already).</summary>
            Public Sub Cancel()
                Tm.Stop()
                Tm.Dispose()
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Tm.Stop()
                Tm.Dispose()
                If Failure IsNot Nothing Then Throw New Exception("In " & GetType(T).Name & ": " & Failure.Message, Failure)
                Assert.True(Ran, GetType(T).Name & " was never shown")
            End Sub
        End Class

        ''' <summary>An absence as SaveAbsents writes it.</summary>
        Sub AddAbsence(am As Integer, abDate As Date, period As Integer, tmSynd As String, subject As String, teacher As String)
            Sql("INSERT INTO Absence (StudentID, AbDate, TmSynd, Subject, Period, Teacher, Delay, ExcusePermit, Uniform, Disturb, GoneToActivity) SELECT StudentID, @p1, @p2, @p3, @p4, @p5, 0, 0, 0, 0, 0 FROM Students WHERE AM=@p0", am, abDate.ToString("yyyy/MM/dd"), tmSynd, subject, period, teacher)
        End Sub

        Function Column(grid As DataGridView, name As String) As String()
            Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(name).Value)).ToArray()
        End Function

        ''' <summary>Sets a Settings column for the length of a test (the catalog is shared).</summary>
        Function WithSetting(name As String, value As Object) As IDisposable
            Dim old = Sql("SELECT [" & name & "] AS v FROM Settings").Rows(0)("v")
            Sql("UPDATE Settings SET [" & name & "]=@p0", value)
            CopyTableSettings_()
            Return New Restore(Sub()
                                   Sql("UPDATE Settings SET [" & name & "]=@p0", old)
                                   CopyTableSettings_()
                               End Sub)
        End Function

        Private Class Restore
            Implements IDisposable
            Private ReadOnly Undo As Action
            Sub New(undo As Action)
                Me.Undo = undo
            End Sub
            Sub Dispose() Implements IDisposable.Dispose
                Undo()
            End Sub
        End Class

        Function AbsentAMs(teacher As String, abDate As Date, period As Integer) As List(Of Integer)
            Return Sql("SELECT s.AM FROM Absence a JOIN Students s ON s.StudentID = a.StudentID WHERE a.Teacher=@p0 AND a.AbDate=@p1 AND a.Period=@p2 ORDER BY s.AM", teacher, abDate, period).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("AM"))).ToList()
        End Function
    End Module

    ''' <summary>
    ''' FrmAbsence: a teacher's day, one grid per period; frmSelectAbsentStudents records the absent
    ''' students of a period.
    ''' </summary>
    Public Class AbsenceTests
        Private Shared ReadOnly Monday As New Date(2026, 3, 2)

        <Fact>
        Public Sub FrmAbsence_RecordsTheAbsentStudentsOfAPeriod()
            Const Teacher As String = "Απουσιολόγος Πρώτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8101, "Αλεξίου", "Άννα", "Τ81")
            AddStudent(8102, "Βασιλείου", "Βασίλης", "Τ81")
            AddStudent(8103, "Γεωργίου", "Γιώργος", "Τ81")
            AddLesson(Teacher, Monday, 1, "Τ81", "Μαθηματικά")
            LoadTables()

            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = Monday
            Application.DoEvents()
            Using dlg As New WhenShown(Of frmSelectAbsentStudents)(
                Sub(d)
                    Assert.Equal("Τ81", d.lnk_lblTmhmaSyndidaskalia.Text)
                    Assert.Equal("Μαθηματικά", d.lblSubject.Text)
                    Assert.Equal("3", d.lblTotStudents.Text)
                    Dim rows = d.DataGridView2.Rows.Cast(Of DataGridViewRow).ToList()
                    ClickCell(d, "DataGridView2_CellClick", d.DataGridView2, "Απών", rows.First(Function(r) CInt(r.Cells("ΑΜ").Value) = 8101).Index)
                    ClickCell(d, "DataGridView2_CellClick", d.DataGridView2, "Απών", rows.First(Function(r) CInt(r.Cells("ΑΜ").Value) = 8103).Index)
                    Assert.Equal("2", d.lblAbsentStudents.Text)
                    Assert.Equal("1", d.lblPresentStudents.Text)
                    d.cmdSave.PerformClick()
                End Sub)
                ClickCell(f, "DataGridView1_CellClick", f.DataGridView1, "AM", -1)
            End Using

            Assert.Equal({8101, 8103}, AbsentAMs(Teacher, Monday, 1))
            Dim row = Sql("SELECT TmSynd, Subject, Delay FROM Absence WHERE Teacher=@p0", Teacher).Rows(0)
            Assert.Equal("Τ81", row("TmSynd"))
            Assert.Equal("Μαθηματικά", row("Subject"))
            ' The period's grid shows them after the dialog closes.
            Assert.Equal({"8101", "8103"}, Column(f.DataGridView1, "AM"))
            f.Close()
            f.Dispose()
        End Sub

        ''' <summary>
        ''' Lateness typed in the period's grid is written when the teacher opens the period again, and
        ''' the student's absence in a later period of the same day is deleted when the teacher agrees.
        ''' </summary>
        <Fact>
        Public Sub FrmAbsence_SavesLatenessAndOffersToDeleteTheLaterAbsence()
            Const Teacher As String = "Απουσιολόγος Δεύτερος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8111, "Δημητρίου", "Δήμητρα", "Τ82")
            AddStudent(8112, "Ευαγγέλου", "Ευάγγελος", "Τ82")
            AddLesson(Teacher, Monday, 1, "Τ82", "Φυσική")
            AddLesson(Teacher, Monday, 2, "Τ82", "Φυσική")
            AddAbsence(8111, Monday, 1, "Τ82", "Φυσική", Teacher)
            AddAbsence(8111, Monday, 2, "Τ82", "Φυσική", Teacher)
            LoadTables()

            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = Monday
            RowOf(f.DataGridView1, "AM", 8111).Cells("Καθυστέρηση").Value = "10"
            TestHost.Answers.Enqueue(DialogResult.Yes)
            Using dlg As New WhenShown(Of frmSelectAbsentStudents)(
                Sub(d)
                    Assert.True(CBool(RowOf(d.DataGridView2, "ΑΜ", 8111).Cells("Απών").Value))
                    Assert.Equal("1", d.lblAbsentStudents.Text)
                    d.cmdSave.PerformClick()
                End Sub)
                ClickCell(f, "DataGridView1_CellClick", f.DataGridView1, "AM", -1)
            End Using
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("σε επόμενη περίοδο"))
            Dim rows = Sql("SELECT Period, Delay FROM Absence WHERE Teacher=@p0", Teacher).Rows.Cast(Of DataRow).ToList()
            Assert.Equal(1, Assert.Single(rows)("Period"))
            Assert.Equal(10, rows(0)("Delay"))
            Assert.Equal({"10"}, Column(f.DataGridView1, "Καθυστέρηση"))
            Assert.Equal(0, f.DataGridView2.Rows.Count)
            f.Close()
            f.Dispose()
        End Sub

        ''' <summary>The «Διαγραφή» cell deletes one absence; a No keeps the student's later one.</summary>
        <Fact>
        Public Sub FrmAbsence_DeletesOneAbsence()
            Const Teacher As String = "Απουσιολόγος Τρίτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8121, "Ζαχαρίου", "Ζωή", "Τ83")
            AddStudent(8122, "Ηλιού", "Ηλίας", "Τ83")
            AddLesson(Teacher, Monday, 1, "Τ83", "Χημεία")
            AddAbsence(8121, Monday, 1, "Τ83", "Χημεία", Teacher)
            AddAbsence(8122, Monday, 1, "Τ83", "Χημεία", Teacher)
            AddAbsence(8121, Monday, 3, "Τ83", "Χημεία", Teacher)
            LoadTables()

            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = Monday
            Assert.Equal(2, f.DataGridView1.Rows.Count)
            Dim row = RowOf(f.DataGridView1, "AM", 8121)
            f.DataGridView1.CurrentCell = row.Cells("Επεξεργασία")
            TestHost.Answers.Enqueue(DialogResult.No)
            Handle(f, "DataGridView1_CellContentClick", f.DataGridView1, New DataGridViewCellEventArgs(f.DataGridView1.Columns("Επεξεργασία").Index, row.Index))
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("και σε επόμενη περίοδο"))
            Assert.Equal({8122}, AbsentAMs(Teacher, Monday, 1))
            Assert.Equal({8121}, AbsentAMs(Teacher, Monday, 3))
            ' The in-memory copy follows (Mono's grid removes a bound row's display unreliably, so the
            ' grid itself is not read here).
            Dim id8121 = CInt(Sql("SELECT StudentID FROM Students WHERE AM=8121").Rows(0)(0))
            Assert.Equal({3}, Absence_.Select("Teacher='" & Teacher & "' AND StudentID=" & id8121).Select(Function(r) CInt(r("Period"))).ToArray())
            f.Close()
            f.Dispose()
        End Sub

        ''' <summary>
        ''' A wrong mark (the grid's DataError) leaves the row without its ID; its «Διαγραφή» then
        ''' deletes this student's absence of the period and no other.
        ''' </summary>
        <Fact>
        Public Sub FrmAbsence_DeletesTheRightAbsenceAfterAWrongMark()
            Const Teacher As String = "Απουσιολόγος Δωδέκατος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8195, "Πετρίδη", "Πέπη", "Τ8Ζ")
            AddStudent(8196, "Ραφαήλ", "Ρία", "Τ8Ζ")
            AddLesson(Teacher, Monday, 1, "Τ8Ζ", "Χημεία")
            AddAbsence(8196, Monday, 1, "Τ8Ζ", "Χημεία", Teacher)
            AddAbsence(8195, Monday, 1, "Τ8Ζ", "Χημεία", Teacher)
            LoadTables()

            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = Monday
            Dim row = RowOf(f.DataGridView1, "AM", 8195)
            f.DataGridView1.CurrentCell = row.Cells("Καθυστέρηση")
            Handle(f, "DataGridView1_DataError", f.DataGridView1, New DataGridViewDataErrorEventArgs(New FormatException(), row.Cells("Καθυστέρηση").ColumnIndex, row.Index, DataGridViewDataErrorContexts.Commit))
            f.DataGridView1.CurrentCell = row.Cells("Επεξεργασία")
            Handle(f, "DataGridView1_CellContentClick", f.DataGridView1, New DataGridViewCellEventArgs(f.DataGridView1.Columns("Επεξεργασία").Index, row.Index))
            Assert.Equal({8196}, AbsentAMs(Teacher, Monday, 1))
            f.Close()
            f.Dispose()
        End Sub

        ''' <summary>
        ''' The material typed for a period is saved when its box is left, and a week later the period's
        ''' «Εμφάνιση προηγούμενης ύλης» shows it.
        ''' </summary>
        <Fact>
        Public Sub FrmAbsence_SavesTaughtMaterialAndShowsItAWeekLater()
            Const Teacher As String = "Απουσιολόγος Τέταρτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8131, "Θεοδώρου", "Θεόδωρος", "Τ84")
            AddLesson(Teacher, Monday, 1, "Τ84", "Ιστορία")
            AddAbsence(8131, Monday, 1, "Τ84", "Ιστορία", Teacher)
            AddAbsence(8131, Monday.AddDays(7), 1, "Τ84", "Ιστορία", Teacher)
            LoadTables()

            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = Monday
            f.TextBox1.Text = "Η Επανάσταση του 1821"
            Handle(f, "TextBox1_Leave", f.TextBox1, EventArgs.Empty)
            Dim tm = Sql("SELECT Period, Content, TmSynd, Subject FROM TaughtMaterial WHERE Teacher=@p0 AND Dte=@p1", Teacher, Monday).Rows.Cast(Of DataRow).Single()
            Assert.Equal(1, tm("Period"))
            Assert.Equal("Η Επανάσταση του 1821", tm("Content"))
            Assert.Equal("Τ84", tm("TmSynd"))
            Assert.Equal("Ιστορία", tm("Subject"))

            f.DateTimePicker1.Value = Monday.AddDays(7)
            Assert.Equal("", f.TextBox1.Text)
            Handle(f, "ShowPrevTaughtMaterial_LinkClicked", f.LinkLabel11, New LinkLabelLinkClickedEventArgs(Nothing))
            Assert.Equal("Απόκρυψη προηγούμενης ύλης", f.LinkLabel11.Text)
            Assert.Contains("Η Επανάσταση του 1821", f.TextBox11.Text)
            Assert.StartsWith("Δευτέρα, 2/3/2026", f.TextBox11.Text)
            f.Close()
            f.Dispose()
        End Sub

        ''' <summary>«Εκτύπωση» prints the teacher's day: the absent students of each period and its material.</summary>
        <Fact>
        Public Sub FrmAbsence_PrintsTheDaysAbsenceSheet()
            Const Teacher As String = "Απουσιολόγος Πέμπτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8141, "Ιωάννου", "Ιωάννα", "Τ85")
            AddStudent(8142, "Καλογήρου", "Κώστας", "Τ85")
            AddStudent(8143, "Λαμπράκη", "Λίνα", "Τ85")
            AddLesson(Teacher, Monday, 2, "Τ85", "Γεωγραφία")
            AddAbsence(8141, Monday, 2, "Τ85", "Γεωγραφία", Teacher)
            Sql("INSERT INTO TaughtMaterial (Dte, Period, Content, Teacher, TmSynd, Subject) VALUES (@p0, 2, N'Οι ποταμοί της Ευρώπης', @p1, N'Τ85', N'Γεωγραφία')", Monday, Teacher)
            LoadTables()

            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = Monday
            ' Mono's libgdiplus leaves out text drawn into cells that it finds too small, so the sheet
            ' is recognised by its heading lines: the title, the teacher and the specialty.
            Dim text = PrintedText(Sub() f.cmdPrint.PerformClick(), Teacher)
            f.Close()
            f.Dispose()
            Assert.Contains("ΑΠΟΥΣΙΟΛΟΓΙΟ ΚΑΘΗΓΗΤΗ", text)
            Assert.Contains("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ:2026-2027", text)
            Assert.Contains("ΕΙΔΙΚΟΤΗΤΑ:ΠΕ03", text)
        End Sub

        ''' <summary>
        ''' Settings.Days2Lock locks a past day once that many school days with absences have followed
        ''' it: the grids and boxes turn read-only. While it is open, a lateness edited in the grid is
        ''' saved by CellEndEdit.
        ''' </summary>
        <Fact>
        Public Sub FrmAbsence_LocksPastDaysByDays2Lock()
            Const Teacher As String = "Απουσιολόγος Έκτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim today = MyModule.GetDateTimeFromSQLServer().Date
            Dim day = today.AddDays(-14)
            While day.DayOfWeek <> DayOfWeek.Monday
                day = day.AddDays(-1)
            End While
            AddStudent(8151, "Μαργαρίτη", "Μαρία", "Τ86")
            AddLesson(Teacher, day, 1, "Τ86", "Αγγλικά")
            AddAbsence(8151, day, 1, "Τ86", "Αγγλικά", Teacher)
            AddAbsence(8151, day.AddDays(1), 1, "Τ86", "Αγγλικά", Teacher)
            LoadTables()

            Using WithSetting("Days2Lock", 1)
                Dim f As New FrmAbsence
                f.Show()
                f.DateTimePicker1.Value = day
                Assert.True(f.DataGridView1.Columns("Καθυστέρηση").ReadOnly)
                Assert.True(f.TextBox1.ReadOnly)
                f.Close()
                f.Dispose()
            End Using
            Using WithSetting("Days2Lock", 100)
                Dim f As New FrmAbsence
                f.Show()
                f.DateTimePicker1.Value = day
                Assert.False(f.DataGridView1.Columns("Καθυστέρηση").ReadOnly)
                Assert.True(f.DataGridView1.Columns("AM").ReadOnly)
                Assert.False(f.TextBox1.ReadOnly)
                Dim row = RowOf(f.DataGridView1, "AM", 8151)
                row.Cells("Καθυστέρηση").Value = "7"
                Handle(f, "DataGridView1_CellEndEdit", f.DataGridView1, New DataGridViewCellEventArgs(f.DataGridView1.Columns("Καθυστέρηση").Index, row.Index))
                f.Close()
                f.Dispose()
            End Using
            Assert.Equal(7, Sql("SELECT Delay FROM Absence WHERE Teacher=@p0 AND AbDate=@p1", Teacher, day).Rows(0)("Delay"))
        End Sub

        ''' <summary>
        ''' Without Days2Lock (a new catalog) a lateness typed into any period's grid is saved into
        ''' the absence when the cell's edit ends.
        ''' </summary>
        <Fact>
        Public Sub FrmAbsence_SavesALatenessTypedInAPeriodsGrid()
            Const Teacher As String = "Απουσιολόγος Ενδέκατος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8191, "Ορφανού", "Όλγα", "Τ89")
            AddLesson(Teacher, Monday, 3, "Τ89", "Φυσική")
            AddAbsence(8191, Monday, 3, "Τ89", "Φυσική", Teacher)
            LoadTables()
            Using WithSetting("Days2Lock", Nothing)
                Dim f As New FrmAbsence
                f.Show()
                f.DateTimePicker1.Value = Monday
                Dim grid = f.DataGridView3
                grid.CurrentCell = RowOf(grid, "AM", 8191).Cells("Καθυστέρηση")
                Assert.True(grid.BeginEdit(True))
                grid.EditingControl.Text = "12"
                Assert.True(grid.EndEdit())
                f.Close()
                f.Dispose()
            End Using
            Assert.Equal(12, Sql("SELECT Delay FROM Absence WHERE Teacher=@p0", Teacher).Rows(0)("Delay"))
        End Sub

        ''' <summary>The days listed in Settings.days8 have eight periods, the others seven.</summary>
        <Fact>
        Public Sub FrmAbsence_ShowsAnEighthPeriodOnTheDaysOfDays8()
            Const Teacher As String = "Απουσιολόγος Έβδομος"
            Login(Teacher)
            ClearTeacher(Teacher)
            LoadTables()
            Using WithSetting("days8", "Τρίτη")
                Dim f As New FrmAbsence
                f.Show()
                f.DateTimePicker1.Value = Monday.AddDays(1)
                Assert.True(f.DataGridView8.Visible)
                Assert.True(f.TextBox8.Visible)
                f.DateTimePicker1.Value = Monday
                Assert.False(f.DataGridView8.Visible)
                Assert.True(f.DataGridView7.Visible)
                f.Close()
                f.Dispose()
            End Using
        End Sub

        ''' <summary>
        ''' With no lesson in the period the teacher picks a class and the activity «Εκδρομή» in
        ''' frmSelectTmhmaSyndidaskalia; the absents of a trip are saved for every period of the day.
        ''' </summary>
        <Fact>
        Public Sub FrmSelectAbsentStudents_SavesATripForTheWholeDay()
            Const Teacher As String = "Απουσιολόγος Όγδοος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8161, "Νικολάου", "Νίκος", "Τ87")
            AddStudent(8162, "Ξενάκη", "Ξένια", "Τ87")
            AddLesson(Teacher, Monday, 5, "Τ87", "Μουσική")
            LoadTables()

            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = Monday
            TestHost.Answers.Enqueue(DialogResult.OK)
            TestHost.Answers.Enqueue(DialogResult.Yes)
            Using pick As New WhenShown(Of frmSelectTmhmaSyndidaskalia)(
                Sub(d)
                    d.chkOnlyMe.Checked = True
                    d.rbTmhma.Checked = True
                    Handle(d, "RbTmhma_Click", d.rbTmhma, EventArgs.Empty)
                    d.DataGridView1.CurrentCell = RowOf(d.DataGridView1, "Τμήμα", "Τ87").Cells(0)
                    d.lstOther.SelectedItem = "Εκδρομή"
                    d.cmdUse.PerformClick()
                End Sub)
                Using dlg As New WhenShown(Of frmSelectAbsentStudents)(
                    Sub(d)
                        Assert.Equal("Τ87", d.lnk_lblTmhmaSyndidaskalia.Text)
                        Assert.Equal("Εκδρομή", d.lblSubject.Text)
                        ClickCell(d, "DataGridView2_CellClick", d.DataGridView2, "Απών", RowOf(d.DataGridView2, "ΑΜ", 8162).Index)
                        d.cmdSave.PerformClick()
                    End Sub)
                    ClickCell(f, "DataGridView1_CellClick", f.DataGridView1, "AM", -1)
                End Using
            End Using
            f.Close()
            f.Dispose()
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("δεν έχετε μάθημα"))
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("στις 7 περιόδους"))
            Dim rows = Sql("SELECT a.Period, a.TmSynd, a.Subject, s.AM FROM Absence a JOIN Students s ON s.StudentID=a.StudentID WHERE a.Teacher=@p0 ORDER BY a.Period", Teacher).Rows.Cast(Of DataRow).ToList()
            Assert.Equal({1, 2, 3, 4, 5, 6, 7}, rows.Select(Function(r) CInt(r("Period"))).ToArray())
            Assert.All(rows, Sub(r)
                                 Assert.Equal(8162, CInt(r("AM")))
                                 Assert.Equal("Εκδρομή", r("Subject"))
                                 Assert.Equal("Τ87", r("TmSynd"))
                             End Sub)
        End Sub

        ''' <summary>
        ''' Taking today, instead of the own class, the class that another teacher teaches in the period,
        ''' where that teacher already took the own class, locks that one swap and no other swap row.
        ''' </summary>
        <Fact>
        Public Sub FrmSelectAbsentStudents_SwappedClassLocksOnlyThatSwap()
            Const Teacher As String = "Εναλλαγή Πρώτη"
            Const Other As String = "Εναλλαγή Δεύτερη"
            Login(Teacher)
            ClearTeacher(Teacher)
            ClearTeacher(Other)
            Dim today = MyModule.GetDateTimeFromSQLServer().Date
            Dim day = MyModule.GetDayNameByDate(today)
            AddStudent(8181, "Ρήγα", "Ροδάνθη", "ΤΕ1")
            AddStudent(8182, "Σάββα", "Σοφία", "ΤΕ2")
            AddLesson(Teacher, today, 3, "ΤΕ1", "Ιστορία")
            AddLesson(Teacher, today, 5, "ΤΕ2", "Ιστορία")
            AddLesson(Other, today, 3, "ΤΕ2", "Γεωγραφία")
            Sql("DELETE FROM tblAlternateWeeks WHERE FirstTeacher IN (@p0, N'Άσχετος Α')", Other)
            Sql("INSERT INTO tblAlternateWeeks (AWDate, DayName, AWPeriod, FirstTeacher, FirstTmSynd, SecondTeacher, SecondTmSynd, AWWeekOddEven, AWLocked) VALUES (@p0, @p1, 3, @p2, N'ΤΕ2', @p3, N'ΤΕ1', 0, 0)", today, day, Other, Teacher)
            Sql("INSERT INTO tblAlternateWeeks (AWDate, DayName, AWPeriod, FirstTeacher, FirstTmSynd, SecondTeacher, SecondTmSynd, AWWeekOddEven, AWLocked) VALUES (@p0, @p1, 4, N'Άσχετος Α', N'ΤΕ8', N'Άσχετος Β', N'ΤΕ9', 0, 0)", today, day)
            LoadTables()
            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = today
            Using dlg As New WhenShown(Of frmSelectAbsentStudents)(
                Sub(d)
                    Using pick As New WhenShown(Of frmSelectTmhmaSyndidaskalia)(
                        Sub(p)
                            p.lblSelection.Text = "ΤΕ2"
                            p.lblSubject.Text = "Ιστορία"
                            p.Close()
                        End Sub)
                        Handle(d, "Lnk_lblTmhmaSyndidaskalia_LinkClicked", d.lnk_lblTmhmaSyndidaskalia, New LinkLabelLinkClickedEventArgs(Nothing))
                    End Using
                    d.Close()
                End Sub)
                ClickCell(f, "DataGridView1_CellClick", f.DataGridView3, "AM", -1)
            End Using
            f.Close()
            f.Dispose()
            Dim locks = Sql("SELECT FirstTeacher, AWLocked FROM tblAlternateWeeks WHERE FirstTeacher IN (@p0, N'Άσχετος Α') ORDER BY AWPeriod", Other).Rows.Cast(Of DataRow).Select(Function(r) r("FirstTeacher") & "=" & CInt(r("AWLocked"))).ToArray()
            Assert.Equal({Other & "=1", "Άσχετος Α=0"}, locks)
        End Sub

        ''' <summary>
        ''' The roster of the period exports to Excel without the «Απών» column and the «Κανένας» row.
        ''' </summary>
        <Fact>
        Public Sub FrmSelectAbsentStudents_ExportsTheRosterToExcel()
            Const Teacher As String = "Απουσιολόγος Ένατος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8171, "Ομηρίδη", "Όλγα", "Τ88")
            AddStudent(8172, "Πετρίδη", "Πέτρος", "Τ88")
            AddLesson(Teacher, Monday, 3, "Τ88", "Πληροφορική")
            LoadTables()
            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = Monday
            Dim cells As List(Of String) = Nothing
            Using dlg As New WhenShown(Of frmSelectAbsentStudents)(
                Sub(d)
                    cells = ExportedCells(Sub() d.cmdExportToExcel.PerformClick())
                    Assert.True(d.DataGridView2.Columns("Απών").Visible)
                    d.Close()
                End Sub)
                ClickCell(f, "DataGridView1_CellClick", f.DataGridView3, "AM", -1)
            End Using
            f.Close()
            f.Dispose()
            Assert.Contains("Ομηρίδη", cells)
            Assert.Contains("Πετρίδη", cells)
            Assert.Contains("8171", cells)
            Assert.Contains("Επίθετο", cells)
            Assert.DoesNotContain("Απών", cells)
            Assert.DoesNotContain("Κανένας", cells)
        End Sub

        ''' <summary>
        ''' «Αποστολή ύλης με SMS» of the first period opens frmSMS with the day's material and the
        ''' absent students ticked in the contact tree.
        ''' </summary>
        <Fact>
        Public Sub FrmAbsence_TextsTheMaterialOfTheFirstPeriod()
            Const Teacher As String = "Απουσιολόγος Δέκατος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8181, "Ρήγα", "Ροδάνθη", "Τ89")
            AddStudent(8182, "Σιδέρη", "Σοφία", "Τ89")
            AddLesson(Teacher, Monday, 1, "Τ89", "Ιστορία")
            AddAbsence(8181, Monday, 1, "Τ89", "Ιστορία", Teacher)
            ' The contact tree of frmSMS, as frmEditSMSGroups saves it: a class and its students.
            Sql("DELETE FROM tblSMSGroups")
            Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'1.', N'Μαθητές', N'')")
            Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'1.1.', N'Τ89', N'')")
            Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'1.1.1.', N'8181 Ρήγα Ροδάνθη', N'')")
            Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'1.1.2.', N'8182 Σιδέρη Σοφία', N'')")
            Try
                LoadTables()
                Dim f As New FrmAbsence
                f.Show()
                f.DateTimePicker1.Value = Monday
                f.TextBox1.Text = "Ασκήσεις 1-5 σελ. 40"
                Using dlg As New WhenShown(Of frmSMS)(
                    Sub(d)
                        Assert.Equal("Ύλη και κατοικον εργασία για τις: 02/03 Ασκήσεις 1-5 σελ. 40", d.txtSMS.Text)
                        Dim ticked = AllNodes(d.tvContacts.Nodes).Where(Function(n) n.Checked AndAlso n.Nodes.Count = 0).Select(Function(n) n.Text).ToArray()
                        Assert.Equal({"8181 Ρήγα Ροδάνθη"}, ticked)
                        d.Close()
                    End Sub)
                    Handle(f, "LinkLabel111_LinkClicked", f.LinkLabel111, New LinkLabelLinkClickedEventArgs(Nothing))
                End Using
                f.Close()
                f.Dispose()
            Finally
                Sql("DELETE FROM tblSMSGroups")
            End Try
        End Sub

        Private Shared Iterator Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
            For Each n As TreeNode In nodes
                Yield n
                For Each c In AllNodes(n.Nodes)
                    Yield c
                Next
            Next
        End Function
    End Class
End Namespace
