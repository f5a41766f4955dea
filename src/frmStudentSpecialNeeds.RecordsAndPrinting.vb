' Lists students with special educational needs, opens them for adding, editing and deletion, and
' exports or prints catalogues of them. A record screen is refreshed by LoadCurrentScreen, which
' picks a loader from whichever grid is visible, and every add, edit and delete dialog ends by
' calling it again. Exports go to Word files through
' fillWordDocument_KatalogosMathitonEidikisAgogis, after a save dialog decides the folder or path.
' Printing shares page counters (CurrRecord, LastRec, CurrRecord_Teacher, LastRec_Teacher,
' CurrPage, NextPage) between the print-page handlers, so these must be zeroed before each
' rendering.
Imports System.IO
Imports System.Drawing.Printing
Imports Word = Microsoft.Office.Interop.Word
Imports System.Runtime.InteropServices


Partial Public Class frmStudentSpecialNeeds
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the current teacher has an approved extra-duty row whose type is 17, or
    ''' when UserPrivilages() returns 0, so either condition alone is enough to grant access.
    ''' </summary>
    Private Function isBDSpecialNeeds() As Boolean

        Dim result As Boolean = False

        ' Single quotes in the teacher name are doubled so the name stays a valid SQL string
        ' literal, e.g. O'Neil becomes O''Neil.
        Dim stSQL = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';"
        Dim dt As DataTable = RunSqlAccessR(stSQL, -10, 0)


        If dt.Rows.Count > 0 Then
            ' Only the distinct type values are checked, and each is converted to Integer by the
            ' For Each; the loop keeps going after a match, but result can only go from False to
            ' True.
            Dim distinctTypes = (From dr As DataRow In dt.AsEnumerable Select dr("dtType")).Distinct()
            For Each dtType As Integer In distinctTypes
                If dtType = 17 Then
                    result = True
                End If
            Next

        End If

        If UserPrivilages() = 0 Then
            result = True
        End If

        Return result

    End Function


    ''' <summary>
    ''' Asks the user to retype their password and compares it with the stored one, returning True
    ''' on a match; on cancel or a mismatch it closes this form and returns False.
    ''' </summary>
    Private Function IsPasswordVerified()
        Dim result As Boolean = False
        Dim enteredPassword = ShowMyDialog("Για λόγους προστασίας των δεδομένων παρακαλώ πληκτρολογήστε ξανά τον κωδικό πρόσβασης σας.", "Εισαγωγή κωδικού")
        ' ShowMyDialog returns Nothing when the dialog is cancelled or closed, which is treated as
        ' a refusal.
        If IsNothing(enteredPassword) Then
            Me.Close()
            Return result
        End If
        ' The typed text is passed to Encrypt as both arguments, and only that result is compared
        ' with the stored userPassword value.
        enteredPassword = Encrypt(enteredPassword, enteredPassword)
        Dim stSql = "SELECT PMP FROM Teachers WHERE FullName='" & Replace(TeacherName, "'", "''") & "'"
        Dim dt As DataTable = RunSqlAccessR(stSql, -10, 0)
        ' The teacher's PMP from the Teachers table links the teacher to the tblUsers row, and
        ' only approved users (userApproved = 1) are matched.
        stSql = "SELECT userPassword FROM tblUsers WHERE userPMP = '" & Replace(CStr(dt.Rows(0)("PMP")), "'", "''") & "' AND userApproved =" & 1
        dt = RunSqlAccessR(stSql, -10, 0)
        If dt.Rows.Count = 0 OrElse dt.Rows(0)("userPassword") <> enteredPassword Then
            MsgBox("Δεν έχετε πληκρολογήσει σωστά τον κωδικό." & vbNewLine & "Παρακαλώ δοκιμάστε ξανά.", vbOKOnly, "Λάθος Κωδικός")
            Me.Close()
            Return result
        End If
        result = True
        Return result
    End Function
    ''' <summary>
    ''' Builds a modal password prompt in code and returns the typed text on OK, or Nothing on
    ''' Cancel, Esc or closing the window.
    ''' </summary>
    Public Shared Function ShowMyDialog(prompt As String, title As String) As String
        Dim form As Form = New Form()
        Dim label As Label = New Label()
        Dim textBox As TextBox = New TextBox()
        Dim okButton As Button = New Button()
        Dim cancelButton As Button = New Button()

        form.Font = New Font("Segoe UI", 12)
        form.Text = title
        label.Text = prompt
        ' The masking character hides the password while it is typed.
        textBox.PasswordChar = "*"
        okButton.Text = "OK"
        cancelButton.Text = "Cancel"

        okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel

        label.SetBounds(10, 10, 480, 60)
        textBox.SetBounds(10, 80, 480, 40)
        okButton.SetBounds(320, 130, 80, 30)
        cancelButton.SetBounds(410, 130, 80, 30)

        form.ClientSize = New Size(500, 180)
        form.Controls.AddRange(New Control() {label, textBox, okButton, cancelButton})
        ' AcceptButton and CancelButton let Enter act as OK and Esc act as Cancel, both through
        ' the DialogResult set on the buttons.
        form.AcceptButton = okButton
        form.CancelButton = cancelButton

        form.FormBorderStyle = FormBorderStyle.FixedDialog
        form.StartPosition = FormStartPosition.CenterScreen
        form.MinimizeBox = False
        form.MaximizeBox = False

        Dim dialogResult As DialogResult = form.ShowDialog()

        If dialogResult = DialogResult.OK Then
            Return textBox.Text
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Reloads the full special-needs list, joined to Students by AM and sorted by class, surname
    ''' and first name, into dgvSpecialNeedsStudents.
    ''' </summary>
    Private Sub LoadSpecialNeedsStudents()

        Me.Cursor = Cursors.WaitCursor

        'Reset the grid before reloading
        dgvSpecialNeedsStudents.DataSource = Nothing

        dgvSpecialNeedsSyudents_DataSource = New DataTable

        Dim stSQL As String
        ' The Greek column aliases become the grid headers, and btnDelete_Click reads the Επώνυμο
        ' and Όνομα cells by these exact names, so renaming an alias breaks the delete prompt.
        stSQL = "SELECT tblSpecialNeedsStudents.tblSpecialNeedsStudentsID, tblSpecialNeedsStudents.AM AS ΑΜ, LastName AS Επώνυμο, FirstName AS Όνομα, Class AS Τμήμα, problems AS Προβλήματα, diefkolynseis AS Διευκολύνσεις,apallages AS Απαλλαγές,magnify AS Μεγένθυνση FROM tblSpecialNeedsStudents JOIN Students ON tblSpecialNeedsStudents.AM=Students.AM ORDER BY Class, LastName, FirstName"

        dgvSpecialNeedsSyudents_DataSource = RunSqlAccessR(stSQL, -10, 0)

        dgvSpecialNeedsStudents.DataSource = dgvSpecialNeedsSyudents_DataSource

        'If records are found then change the column headers accordingly
        If dgvSpecialNeedsStudents.ColumnCount > 0 Then
            ' The ID column is hidden but stays in the grid, because btnEdit_Click and
            ' btnDelete_Click read it from the current row.
            dgvSpecialNeedsStudents.Columns("tblSpecialNeedsStudentsID").Visible = False
            dgvSpecialNeedsStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        End If

        If dgvSpecialNeedsSyudents_DataSource.Rows.Count() = 0 Then
            'If no rec are found then clean the Table to avoid gaps
            'this does not affect the Students table of course
            stSQL = "DELETE FROM tblSpecialNeedsStudents"
            RunSqlAccessR(stSQL, -10, 0)

            'Reset the identity of the Table
            stSQL = "DBCC CHECKIDENT(tblSpecialNeedsStudents, RESEED, 0);"
            RunSqlAccessR(stSQL, -10, 0)
        End If

        'Show number of records found
        lblTotal.Text = dgvSpecialNeedsStudents.RowCount

        Me.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Makes all editing controls visible again, then reloads only the grid VisibleDgv returns;
    ''' with no visible grid it stops after the visibility reset.
    ''' </summary>
    Private Sub LoadCurrentScreen()

        btnDelete.Visible = True
        btnEdit.Visible = True
        cmdAdd.Visible = True
        Label1.Visible = True
        lblTotal.Visible = True

        mnuSettings.Visible = True
        mnuAdd.Visible = True
        mnuPrint_AxiologisiMathiti_Mh_Exetazomena.Visible = True


        Dim currentDgV As DataGridView = VisibleDgv()

        If IsNothing(currentDgV) Then
            Exit Sub
        End If

        Select Case currentDgV.Name

            Case dgvSpecialNeedsStudents.Name
                LoadSpecialNeedsStudents()

            Case dgvSpecialNeedsStudents_perTeacher.Name
                LoadSpecialNeedsStudents_perTeacher()

            ' All category grids share one loader, LoadOtherData.
            Case dgvAkohs.Name, dgvAtomiki.Name, dgvKatoikon.Name,
                dgvMetagrafeis.Name, dgvMonoApallagesDiefkolinseis.Name, dgvOmadiki.Name,
                dgvOrasis.Name, dgvOtherCategory.Name
                LoadOtherData()

            ' The teacher's own list is read-only here, so add, edit, delete, the counter and the
            ' related menus are hidden before loading it.
            Case dgvMyStudents.Name
                btnDelete.Visible = False
                btnEdit.Visible = False
                cmdAdd.Visible = False
                Label1.Visible = False
                lblTotal.Visible = False

                mnuSettings.Visible = False
                mnuAdd.Visible = False
                mnuPrint_AxiologisiMathiti_Mh_Exetazomena.Visible = False
                loadMyStudents()
        End Select

    End Sub

    ''' <summary>
    ''' Opens the add/edit form without setting a record ID, then refreshes whichever grid is
    ''' showing once the modal form closes.
    ''' </summary>
    Private Sub cmdAddEdit_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click

        Dim frmSSNAddEdit As New frmStudentSpecialNeedsAddEdit
        frmSSNAddEdit.ShowDialog()
        frmSSNAddEdit = Nothing
        LoadCurrentScreen()

    End Sub


    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click

        ' -1 is the ID passed on when no row is selected.
        Dim tblSpecialNeedsStudentsID As Integer = -1
        If Not IsNothing(VisibleDgv.CurrentRow) Then
            tblSpecialNeedsStudentsID = VisibleDgv.CurrentRow.Cells("tblSpecialNeedsStudentsID").Value
        End If

        EditRecord(tblSpecialNeedsStudentsID)

    End Sub

    ''' <summary>
    ''' Opens the add/edit form for the given record ID, optionally prefilling the student's AM, and
    ''' reloads the visible grid after the modal form closes.
    ''' </summary>
    Public Sub EditRecord(tblSpecialNeedsStudentsID As Integer, Optional stAM As String = "")

        Me.Cursor = Cursors.WaitCursor

        Dim frmSpecialNeedsAddEdit As New frmStudentSpecialNeedsAddEdit
        If stAM <> "" Then
            frmSpecialNeedsAddEdit.txtAM.Text = stAM
        End If
        frmSpecialNeedsAddEdit._tblSpecialNeedsStudentsID = tblSpecialNeedsStudentsID
        frmSpecialNeedsAddEdit.ShowDialog()
        frmSpecialNeedsAddEdit = Nothing
        LoadCurrentScreen()

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        Me.Cursor = Cursors.WaitCursor

        Dim tblSpecialNeedsStudentsID As Integer = -1
        If Not IsNothing(VisibleDgv.CurrentRow) Then
            tblSpecialNeedsStudentsID = VisibleDgv.CurrentRow.Cells("tblSpecialNeedsStudentsID").Value
        End If

        If Not IsNothing(VisibleDgv.CurrentRow) Then
            tblSpecialNeedsStudentsID = VisibleDgv.CurrentRow.Cells("tblSpecialNeedsStudentsID").Value

            ' These cells come from the Greek aliases in the loading queries, and the name is only
            ' used in the confirmation text.
            Dim Surname As String = VisibleDgv.CurrentRow.Cells("Επώνυμο").Value
            Dim FirstName As String = VisibleDgv.CurrentRow.Cells("Όνομα").Value

            'Display confirmation message
            Dim ans As MsgBoxResult = MessageBox.Show("Σίγουρα θέλετε να διαγράψετε την εγγραφή: " & Surname & " " & FirstName & ";", "Διαγραφή", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
            ' Button2 is the default, so pressing Enter on the prompt cancels the deletion.
            If ans = vbNo Then
                MessageBox.Show("Η διαγραφή ακυρώθηκε.", "Ακύρωση διαγραφής", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End If

        DeleteRecord(tblSpecialNeedsStudentsID)
        Me.Cursor = Cursors.Default
        MessageBox.Show("Η διαγραφή ολοκληρώθηκε με επιτυχία.", "Διαγραφή", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

    End Sub

    ''' <summary>
    ''' Deletes one row by its numeric ID, then refreshes the visible grid through
    ''' LoadCurrentScreen.
    ''' </summary>
    Private Sub DeleteRecord(tblSpecialNeedsStudentsID As Integer)

        Dim stSQL As String

        stSQL = "DELETE FROM tblSpecialNeedsStudents WHERE tblSpecialNeedsStudentsID=" & tblSpecialNeedsStudentsID
        RunSqlAccessR(stSQL, -10, 0)

        LoadCurrentScreen()

    End Sub

    Private Sub mnuPrint_All_Click(sender As Object, e As EventArgs) Handles mnuPrint_All.Click

        ' Page counters are reset before any export, so a later print does not continue from a
        ' previous one.
        NextPage = False
        CurrRecord = 0
        CurrRecord_Teacher = 0
        LastRec = 0
        LastRec_Teacher = 0
        CurrPage = 1

        Dim currentDgV As DataGridView = VisibleDgv()

        ' The title is chosen from the visible grid and is also used as the default file name in
        ' the save dialogs.
        Dim wSchoolName As String = "Μαθητές Ειδικής Αγωγής"

        Select Case currentDgV.Name

            Case dgvSpecialNeedsStudents.Name
                wSchoolName = "Συγκεντρωτικός κατάλογος μαθητών Ειδικής Αγωγής"

            Case dgvSpecialNeedsStudents_perTeacher.Name
                wSchoolName = "Μαθητές Ειδικής Αγωγής"

            Case dgvAkohs.Name
                wSchoolName = "Μαθητές Ειδικής Αγωγής (Ακοής)"

            Case dgvAtomiki.Name
                wSchoolName = "Μαθητές Ειδικής Αγωγής (Ατομική Στήριξη)"

            Case dgvKatoikon.Name
                wSchoolName = "Μαθητές Ειδικής Αγωγής (Κατ Οίκον)"

            Case dgvMetagrafeis.Name
                wSchoolName = "Μαθητές Ειδικής Αγωγής (Μεταγραφέας)"

            Case dgvMonoApallagesDiefkolinseis.Name
                wSchoolName = "Μαθητές Ειδικής Αγωγής (Μόνο Απαλλαγές/Διευκολύνσεις)"

            Case dgvOmadiki.Name
                wSchoolName = "Μαθητές Ειδικής Αγωγής (Ομαδική)"

            Case dgvOrasis.Name
                wSchoolName = "Μαθητές Ειδικής Αγωγής (Όρασης)"

            Case dgvMyStudents.Name
                wSchoolName = "Μαθητές Ειδικής Αγωγής"

            Case dgvOtherCategory.Name
                wSchoolName = "Μαθητές ΕΚΤΟΣ Ειδικής Αγωγής με Διευκολύνσεις"

        End Select

        ' For the teacher's own list the save dialog only picks the folder; the file itself is
        ' named after the teacher, e.g. folder C:\Out and teacher Α/Β give C:\Out\Α_Β.docx.
        If currentDgV.Name = dgvMyStudents.Name Then
            Dim breaknow = False
            Dim clickedSaveAsm = ""
            Dim alreadyGotTeacherName As Boolean = True
            Dim clickedOK As Boolean = False
            Dim filePath = ""
            Dim fileName = ""

            TeacherName_ForPrinting = TeacherName
            wSchoolName = wSchoolName & " (" & TeacherName_ForPrinting & ")"
            If breaknow = False Then
                breaknow = True
                Using saveFileDialog1 As New SaveFileDialog()
                    saveFileDialog1.Title = "Επιλέξτε το φάκελο για αποθήκευση"
                    saveFileDialog1.Filter = "DOCX Files (*.docx)|*.docx"
                    saveFileDialog1.FileName = String.Format("{0}.docx", wSchoolName)
                    If saveFileDialog1.ShowDialog() = DialogResult.OK Then
                        clickedSaveAsm = saveFileDialog1.FileName
                        clickedSaveAsm = System.IO.Path.GetDirectoryName(clickedSaveAsm)
                    Else
                        alreadyGotTeacherName = False
                        clickedOK = True
                    End If
                End Using
            End If

            fileName = CleanFileName(TeacherName_ForPrinting)
            filePath = clickedSaveAsm & "\" & fileName & ".docx"
            ' The Word file is written only when the dialog was confirmed, which is when
            ' alreadyGotTeacherName stays True.
            If breaknow = True And alreadyGotTeacherName = True Then
                clickedOK = True
                fillWordDocument_KatalogosMathitonEidikisAgogis(filePath)
            End If
            MsgBox("Η δημιουργία του αρχείου ολοκληρώθηκε με επιτυχία.", vbInformation, "Επιτυχία")
        ElseIf currentDgV.Name = dgvSpecialNeedsStudents_perTeacher.Name Then
            ' CurrentRow being Nothing means no teacher is selected in dgvTeachers.
            If IsNothing(dgvTeachers.CurrentRow) Then
                MessageBox.Show("Δεν έχετε επιλέξει καθηγητή.", "Ακύρωση εκτύπωσης", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                Dim breaknow = False
                Dim clickedSaveAsm = ""
                Dim alreadyGotTeacherName As Boolean = True
                Dim clickedOK As Boolean = False
                Dim filePath = ""
                Dim fileName = ""

                ' The progress bar counts selected teachers, so with 4 selected it goes 0, 1, 2,
                ' 3, 4 as each file is written.
                pbSelectedTeachersToPrint.Maximum = dgvTeachers.SelectedRows.Count
                pbSelectedTeachersToPrint.Value = 0
                pbSelectedTeachersToPrint.Visible = True
                pbSelectedStudentsToPrint.Visible = False

                For Each selectedTeacher As DataGridViewRow In dgvTeachers.SelectedRows

                    TeacherName_ForPrinting = selectedTeacher.Cells("Καθηγητής").Value
                    wSchoolName = wSchoolName & " (" & TeacherName_ForPrinting & ")"
                    ' breaknow makes the save dialog appear only for the first selected teacher;
                    ' its folder is reused for every later teacher.
                    If breaknow = False Then
                        breaknow = True
                        Using saveFileDialog1 As New SaveFileDialog()
                            saveFileDialog1.Title = "Επιλέξτε το φάκελο για αποθήκευση"
                            saveFileDialog1.Filter = "DOCX Files (*.docx)|*.docx"
                            saveFileDialog1.FileName = String.Format("{0}.docx", wSchoolName)
                            If saveFileDialog1.ShowDialog() = DialogResult.OK Then
                                clickedSaveAsm = saveFileDialog1.FileName
                                clickedSaveAsm = System.IO.Path.GetDirectoryName(clickedSaveAsm)
                            Else
                                alreadyGotTeacherName = False
                                clickedOK = True
                            End If
                        End Using
                    End If

                    ' Each teacher gets a separate file in the chosen folder, named after the
                    ' cleaned teacher name.
                    fileName = CleanFileName(TeacherName_ForPrinting)
                    filePath = clickedSaveAsm & "\" & fileName & ".docx"
                    If breaknow = True And alreadyGotTeacherName = True Then
                        clickedOK = True
                        pbSelectedTeachersToPrint.Value += 1
                        lblTeacherName.Text = TeacherName_ForPrinting
                        ' TeacherName_ForPrinting is set before this call because it is shared
                        ' state that tells the export which teacher to write.
                        fillWordDocument_KatalogosMathitonEidikisAgogis(filePath)
                        pbSelectedStudentsToPrint.Visible = False
                    Else
                        pbSelectedTeachersToPrint.Visible = False
                    End If
                Next

                pbSelectedTeachersToPrint.Visible = False
                MsgBox("Η δημιουργία του αρχείου ολοκληρώθηκε με επιτυχία.", vbInformation, "Επιτυχία")
            End If
        Else
            ' Category grids write a single file at the exact path chosen in the save dialog.
            Dim filePath = ""
            ' Show SaveFileDialog to get the file path from the user
            Using saveFileDialog1 As New SaveFileDialog()
                saveFileDialog1.Title = "Επιλέξτε το φάκελο για αποθήκευση"
                saveFileDialog1.Filter = "DOCX Files (*.docx)|*.docx"
                saveFileDialog1.FileName = String.Format("{0}.docx", wSchoolName)
                If saveFileDialog1.ShowDialog() = DialogResult.OK Then
                    filePath = saveFileDialog1.FileName
                    fillWordDocument_KatalogosMathitonEidikisAgogis(filePath)
                    MessageBox.Show(String.Format("Το αρχείο δημιουργήθηκε με επιτυχία: {0}", filePath), "Επιτυχία", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Η διαδικασία δημιουργίας αρχείου ακυρώθηκε.", "Ακύρωση", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Replaces every character the file system rejects in a file name with an underscore, e.g.
    ''' "Α/Β" becomes "Α_Β"; other characters are kept.
    ''' </summary>
    Public Function CleanFileName(ByVal fileName As String) As String
        For Each ch As Char In Path.GetInvalidFileNameChars()
            fileName = fileName.Replace(ch, "_")
        Next
        Return fileName
    End Function


    ''' <summary>
    ''' Prints the full catalogue on A4 landscape through PrintDocument2_PrintPage.
    ''' </summary>
    Public Sub PrintStudentCatalogue()

        Dim pd = New PrintDocument()
        AddHandler pd.PrintPage, AddressOf PrintDocument2_PrintPage
        ' Each rendering, the preview's or a print from it, starts again at the first page.
        AddHandler pd.BeginPrint, AddressOf ResetCatalogueCounters

        'FORMAT THE PAGE LAYOUT
        Dim prndlg = New PrintDialog

        pd.DefaultPageSettings.Landscape = True
        ' Takes the first A4 size the printer reports; if none is found, the printer's default
        ' paper size is kept.
        For i = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pd.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind() = PaperKind.A4 Then
                pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        ' PrintDocument margins are in hundredths of an inch, so 54 is about 0.54 inch at the
        ' sides and 50 is 0.5 inch at the top and bottom.
        pd.DefaultPageSettings.Margins.Left = 54
        pd.DefaultPageSettings.Margins.Right = 54
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 50

        prndlg.Document = pd
        Dim result As DialogResult = prndlg.ShowDialog()


        ' Cancelling the print dialog does not abandon the job; it shows a preview of the same
        ' document instead.
        If (result = System.Windows.Forms.DialogResult.OK) Then
            pd.Print()
        Else
            Dim PrintPrev = New PrintPreviewDialog
            PrintPrev.Document = pd
            PrintPrev.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Same layout and dialog flow as PrintStudentCatalogue, but pages come from the per-teacher
    ''' handler, which walks the teachers selected in dgvTeachers.
    ''' </summary>
    Public Sub PrintStudentCatalogue_perTeacher()

        Dim pd = New PrintDocument()
        AddHandler pd.PrintPage, AddressOf PrintDocument2_PrintPage_perTeacher
        AddHandler pd.BeginPrint, AddressOf ResetCatalogueCounters

        'FORMAT THE PAGE LAYOUT
        Dim prndlg = New PrintDialog

        pd.DefaultPageSettings.Landscape = True
        For i = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pd.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind() = PaperKind.A4 Then
                pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        pd.DefaultPageSettings.Margins.Left = 54
        pd.DefaultPageSettings.Margins.Right = 54
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 50

        prndlg.Document = pd
        Dim result As DialogResult = prndlg.ShowDialog()


        If (result = System.Windows.Forms.DialogResult.OK) Then
            pd.Print()
        Else
            Dim PrintPrev = New PrintPreviewDialog
            PrintPrev.Document = pd
            PrintPrev.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' BeginPrint handler of both catalogues: zeroes the page counters the page handlers keep
    ''' between calls, so a print from the preview starts at the first teacher and record.
    ''' </summary>
    Private Sub ResetCatalogueCounters(sender As Object, e As PrintEventArgs)
        NextPage = False : CurrRecord = 0 : CurrRecord_Teacher = 0 : LastRec = 0 : LastRec_Teacher = 0 : CurrPage = 1
    End Sub

    ''' <summary>
    ''' Renders one page for the selected teachers, using LastRec_Teacher as the index of the
    ''' teacher to resume from across page calls.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage_perTeacher(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        ' Each page call starts the walk over the selected rows again from the first row, and rows
        ' before LastRec_Teacher are only counted, not printed.
        StaySameTeacher = False
        CurrRecord_Teacher = 0
        For Each selectedTeacher As DataGridViewRow In dgvTeachers.SelectedRows
            If CurrRecord_Teacher >= LastRec_Teacher Then
                TeacherName_ForPrinting = selectedTeacher.Cells("Καθηγητής").Value
                ' The page is drawn by the full-catalogue handler for the teacher named in
                ' TeacherName_ForPrinting; when StaySameTeacher comes back True, that teacher
                ' still has records, so another page is requested without moving on.
                PrintDocument2_PrintPage(Nothing, e)
                If StaySameTeacher Then
                    e.HasMorePages = True
                    Exit Sub
                End If
                CurrRecord_Teacher += 1
                ' Example with 3 selected teachers, each fitting on one page: call 1 prints
                ' teacher 0 and sets LastRec_Teacher to 1, call 2 skips row 0 and prints teacher
                ' 1, and call 3 prints teacher 2, after which the index reaches 3 and HasMorePages
                ' stays False.
                If CurrRecord_Teacher < dgvTeachers.SelectedRows.Count Then
                    e.HasMorePages = True
                    ' The per-record counters are zeroed so the next teacher's list starts at its
                    ' first record on page 1.
                    NextPage = False
                    CurrRecord = 0
                    LastRec = 0
                    CurrPage = 1
                    LastRec_Teacher = CurrRecord_Teacher
                    Exit For
                End If
            Else
                CurrRecord_Teacher += 1
            End If
        Next


    End Sub

End Class
