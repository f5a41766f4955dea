Imports System.Reflection
Imports Xunit
Imports Melvirel

''' <summary>
''' Helpers for the registration and student-administration tests: an administrator logged in on
''' this PC as FrmLogin leaves it, modal dialogs (the program's own forms, Mono's print and file
''' dialogs) answered while they are open, and the printed PDFs and exported workbooks found.
''' </summary>
Public Class RegistrationHost
    Public Const AdminGuid As String = "registration-test-admin"
    Public Const TeacherPMP As String = "REG8001"
    Public Const TeacherFullName As String = "Ιωάννου Μαρία"

    Private Shared WithEvents DialogWatcher As Timer
    Private Shared ReadOnly Pending As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))

    ''' <summary>The catalog, an administrator (privilege 0) with this PC's GUID and the in-memory tables.</summary>
    Public Shared Sub Seed()
        TestHost.Prepare()
        If DialogWatcher Is Nothing Then
            DialogWatcher = New Timer With {.Interval = 20}
            DialogWatcher.Start()
        End If
        GreekCulture()
        Global.Melvirel.My.MySettings.Default.xGUID = AdminGuid
        If TestHost.Sql("SELECT COUNT(*) AS n FROM tblUsers WHERE userPMP=@p0", TeacherPMP).Rows(0)("n") = 0 Then
            TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (N'regadmin', N'Μαρία', N'Ιωάννου', @p0, N'ΦΙΛ', N'x', @p1, 0, 1)", TeacherPMP, AdminGuid)
        End If
        If TestHost.Sql("SELECT COUNT(*) AS n FROM Teachers WHERE PMP=@p0", TeacherPMP).Rows(0)("n") = 0 Then
            TestHost.Sql("DELETE FROM Teachers WHERE FullName=@p0", TeacherFullName)
            TestHost.Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p0, @p1)", TeacherPMP, TeacherFullName)
        End If
        TestHost.Sql("UPDATE tblUsers SET xGUID=@p1, userPrivilages=0, userApproved=1 WHERE userPMP=@p0", TeacherPMP, AdminGuid)
        MyModule.TeacherName = TeacherFullName
        Reload()
    End Sub

    ''' <summary>
    ''' Sets the card settings a print test rests on (the school name marks its PDF) and returns
    ''' what puts the earlier values back.
    ''' </summary>
    Public Shared Function PrintSettings(school As String, Optional card As Integer = 3, Optional newCard As Boolean = False) As Action
        Dim saved = TestHost.Sql("SELECT SchoolName, CardToPrint, PrintNewCard, PrintRegSep FROM Settings").Rows(0)
        TestHost.Sql("UPDATE Settings SET SchoolName=@p0, CardToPrint=@p1, PrintNewCard=@p2, PrintRegSep=0", school, card, newCard)
        Reload()
        Return Sub()
                   TestHost.Sql("UPDATE Settings SET SchoolName=@p0, CardToPrint=@p1, PrintNewCard=@p2, PrintRegSep=@p3", saved("SchoolName"), saved("CardToPrint"), saved("PrintNewCard"), saved("PrintRegSep"))
                   Reload()
               End Sub
    End Function

    ''' <summary>Fills the in-memory tables again, as frmMain's workers do.</summary>
    Public Shared Sub Reload()
        mdCopyTablesToPublicVar.CopytblUsersTable_()
        mdCopyTablesToPublicVar.CopyTableTeachers_()
        mdCopyTablesToPublicVar.CopyTableStudents_()
        mdCopyTablesToPublicVar.CopyTableStudentChoices_()
        mdCopyTablesToPublicVar.CopyTableSettings_()
        mdCopyTablesToPublicVar.CopyTableTimeTable_()
    End Sub

    ''' <summary>Fills the form as a registrar does for a new pupil of class A.</summary>
    Public Shared Sub FillNewStudent(f As frmRegistration_RegisterStudent, am As String, lastName As String)
        f.mnuFileNew.PerformClick()
        f.txtStudentAM.Text = am
        f.cmbSex.Text = "Α"
        f.txtLastName.Text = lastName
        f.txtFirstName.Text = "Νικόλαος"
        f.txtFatherName.Text = "Γεώργιος"
        f.txtMotherName.Text = "Ελένη"
        f.txtHomeAddress.Text = "Λεωφόρος Μακαρίου 12"
        f.txtPostCode.Text = "1065"
        f.txtTownVillage.Text = "Λευκωσία"
        f.txtF_MobPhone.Text = "99" & am & "01"
        f.txtM_MobPhone.Text = "99" & am & "02"
        f.cbFather.Checked = True
        f.cbMother.Checked = True
        f.txtOMP.Text = "Θετική"
        f.cmbNoOfChildren.SelectedItem = "3"
        f.dgvChildDetails.Rows(0).Cells(0).Value = "Μαρία " & lastName
        f.dgvChildDetails.Rows(0).Cells(1).Value = "2008"
        f.dgvChildDetails.Rows(0).Cells(2).Value = "Φοιτήτρια"
        f.dgvChildDetails.Rows(1).Cells(0).Value = "Πέτρος " & lastName
        f.dgvChildDetails.Rows(1).Cells(1).Value = "2015"
        f.dgvChildDetails.Rows(1).Cells(2).Value = "Μαθητής"
        f.dgvEmergencyContact.Rows.Add("Άννα Κυριάκου", "99" & am & "09", "Θεία")
        If f.TabControl1.TabPages.ContainsKey("TabPage10") Then f.chkCustomField1_Yes.Checked = True
        f.cmbClass.Text = "Α1"
        f.txtReceiptNo.Text = "Α-" & am
    End Sub

    ''' <summary>The school year the program derives from the server's date (calendar year N gives "N-(N+1)").</summary>
    Public Shared Function SchoolYear(Optional offset As Integer = 0) As String
        Dim y = MyModule.GetDateTimeFromSQLServer().Year + offset
        Return y & "-" & (y + 1)
    End Function

    ''' <summary>Runs action on the first visible form that matches, once, while a modal loop is running.</summary>
    Public Shared Sub WhenShown(match As Func(Of Form, Boolean), action As Action(Of Form))
        If DialogWatcher Is Nothing Then
            DialogWatcher = New Timer With {.Interval = 100}
            DialogWatcher.Start()
        End If
        Pending.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(match, action))
    End Sub

    Public Shared Sub WhenShown(Of T As Form)(action As Action(Of T))
        WhenShown(Function(f) TypeOf f Is T, Sub(f) action(CType(f, T)))
    End Sub

    ''' <summary>Presses OK on Mono's print dialog the next time one opens (the default printer, cups-pdf).</summary>
    Public Shared Sub PrintDialogOK()
        WhenShown(Function(f) f.GetType().FullName = "System.Windows.Forms.CommonDialog+DialogForm" AndAlso f.Text = "Print",
                  Sub(f) CType(f.AcceptButton, Button).PerformClick())
    End Sub

    ''' <summary>Picks the file in Mono's open/save dialog the next time one opens.</summary>
    Public Shared Sub FileDialogPick(path As String)
        WhenShown(Function(f) f.GetType().FullName = "System.Windows.Forms.CommonDialog+DialogForm" AndAlso f.Text <> "Print",
                  Sub(f) TypeFileName(Field(f, "owner"), path))
    End Sub

    Public Shared Sub ClearDialogs()
        Pending.Clear()
    End Sub

    Private Shared ReadOnly Traced As New HashSet(Of Form)

    Private Shared Sub DialogWatcher_Tick(sender As Object, e As EventArgs) Handles DialogWatcher.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible Then Continue For
            ' Message boxes go to the test log as they open (an SQL error is followed by End).
            If f.GetType().Name = "MessageBoxForm" AndAlso Traced.Add(f) Then
                Console.WriteLine("[message] " & f.Text & ": " & CStr(Field(f, "msgbox_text")))
            End If
            Dim hit = Pending.FirstOrDefault(Function(p) p.Key(f))
            If hit.Key IsNot Nothing Then
                Pending.Remove(hit)
                Try
                    hit.Value.Invoke(f)
                Catch ex As Exception
                    ' A dialog the test cannot answer is cancelled, so the test goes on and fails.
                    TestHost.Messages.Add("Dialog not answered: " & ex.ToString())
                    f.DialogResult = DialogResult.Cancel
                End Try
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' The workbook the Excel stand-in saved after since with the text in one of its sheets. The
    ''' folder is shared with other runs on the machine, so a book being written is passed over.
    ''' </summary>
    Public Shared Function ShownWorkbook(since As DateTime, text As String) As ClosedXML.Excel.XLWorkbook
        For attempt = 1 To 20
            Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "Office")
            If IO.Directory.Exists(folder) Then
                For Each file In IO.Directory.GetFiles(folder, "*.xlsx").OrderByDescending(Function(x) IO.File.GetLastWriteTime(x))
                    If IO.File.GetLastWriteTime(file) < since.AddSeconds(-1) Then Continue For
                    Try
                        Dim wb As New ClosedXML.Excel.XLWorkbook(file)
                        If wb.Worksheets.Any(Function(ws) ws.CellsUsed().Any(Function(c) c.GetString() = text)) Then Return wb
                        wb.Dispose()
                    Catch ex As Exception
                    End Try
                Next
            End If
            Threading.Thread.Sleep(250)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The PDF that cups-pdf wrote after since and whose text has every one of the given strings
    ''' (other test runs may print at the same time), or Nothing after a minute.
    ''' </summary>
    Public Shared Function WaitForPdf(since As DateTime, ParamArray texts() As String) As String
        Return WaitForPdf(since, Function(file)
                                     Dim text = PdfText(file)
                                     Return texts.All(Function(t) text.Contains(t))
                                 End Function)
    End Function

    ''' <summary>The PDF that cups-pdf wrote after since and that matches, or Nothing after a minute.</summary>
    Public Shared Function WaitForPdf(since As DateTime, match As Func(Of String, Boolean)) As String
        Dim dir = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim watch = Stopwatch.StartNew()
        While watch.Elapsed.TotalSeconds < 60
            If IO.Directory.Exists(dir) Then
                For Each file In IO.Directory.GetFiles(dir, "*.pdf")
                    If IO.File.GetLastWriteTime(file) < since.AddSeconds(-1) Then Continue For
                    If match(file) Then Return file
                Next
            End If
            Application.DoEvents()
            Threading.Thread.Sleep(250)
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' Presses OK on the print dialog that click opens and returns the PDF written since, as
    ''' PrintedPage(since, …) finds it.
    ''' </summary>
    Public Shared Function PrintedPage(click As Action, size As String, boxes As Integer) As String
        Dim since = DateTime.Now
        PrintDialogOK()
        click()
        Return PrintedPage(since, size, boxes)
    End Function

    ''' <summary>
    ''' A printout whose text Mono's libgdiplus left out: the PDF cups-pdf wrote since, of one page
    ''' in size ("841 x 595" landscape A4) with no text and exactly boxes stroked rectangles
    ''' (TimeTableGridPrintTests.CellBoxes). Fails, naming the PDFs written meanwhile, when there is none.
    ''' </summary>
    Public Shared Function PrintedPage(since As DateTime, size As String, boxes As Integer) As String
        Dim pdf = WaitForPdf(since, Function(file) Text.RegularExpressions.Regex.Match(Tool("pdfinfo", """" & file & """"), "Page size:\s+(\d+ x \d+)").Groups(1).Value = size AndAlso
            PdfPages(file) = 1 AndAlso PdfText(file).Trim() = "" AndAlso TimeTableGridPrintTests.CellBoxes(file) = boxes)
        Assert.True(pdf IsNot Nothing, "no one-page " & size & " PDF with " & boxes & " boxes; new PDFs: " &
            String.Join(", ", IO.Directory.GetFiles(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF"), "*.pdf").
                Where(Function(f) IO.File.GetLastWriteTime(f) >= since.AddSeconds(-1)).Select(Function(f) IO.Path.GetFileName(f) & "=" & TimeTableGridPrintTests.CellBoxes(f))))
        Return pdf
    End Function

    ''' <summary>The text of a PDF, through poppler's pdftotext (installed with cups).</summary>
    Public Shared Function PdfText(file As String) As String
        Return Tool("pdftotext", """" & file & """ -")
    End Function

    ''' <summary>The number of pages of a PDF, through poppler's pdfinfo.</summary>
    Public Shared Function PdfPages(file As String) As Integer
        Dim m = Text.RegularExpressions.Regex.Match(Tool("pdfinfo", """" & file & """"), "Pages:\s+(\d+)")
        Return If(m.Success, CInt(m.Groups(1).Value), 0)
    End Function

    Private Shared Function Tool(name As String, args As String) As String
        Try
            Dim psi As New ProcessStartInfo(name, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .StandardOutputEncoding = Text.Encoding.UTF8}
            Using p = Process.Start(psi)
                Dim output = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                Return output
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
