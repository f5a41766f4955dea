' Two jobs live here: a menu command compares the school's registration spreadsheet with the
' students table and exports a report, and the print commands produce student cards and absence
' sheets. The report path runs from the menu click through GetChanges, which fills two working
' tables, joins them into two display tables with Greek headers, and hands both to
' ExportDTstoExcel. Each print path first settles any unsaved edits, then builds an A4
' PrintDocument whose page handler draws the pages. Those page handlers share the form fields
' PageNo, LastRec, prevID and _StudentID with the code here, so these fields are set before
' printing and reset when each rendering begins.
Imports System.Drawing.Printing

Partial Public Class frmRegistration_RegisterStudent
    Inherits Form

    ''' <summary>
    ''' Builds the change report: each spreadsheet row with a registration number is looked up by AM
    ''' in the students table, then either listed as new or compared field by field, and the results
    ''' are exported as two sheets.
    ''' </summary>
    Private Sub GetChanges()
        ' One row per spreadsheet student; Added is True when no database row has that AM and
        ' False when one does.
        Dim dtChangesAdd As New DataTable
        dtChangesAdd.Columns.Add("AM", Type.GetType("System.String"))
        dtChangesAdd.Columns.Add("LastName", Type.GetType("System.String"))
        dtChangesAdd.Columns.Add("FirstName", Type.GetType("System.String"))
        dtChangesAdd.Columns.Add("Added", Type.GetType("System.Boolean"))

        ' One row per field whose spreadsheet text differs from the database text for an existing
        ' student.
        Dim dtChangesMrg As New DataTable
        dtChangesMrg.Columns.Add("AM", Type.GetType("System.String"))
        dtChangesMrg.Columns.Add("ColumnName", Type.GetType("System.String"))
        dtChangesMrg.Columns.Add("OldValue", Type.GetType("System.String"))
        dtChangesMrg.Columns.Add("NewValue", Type.GetType("System.String"))

        ' Reads the whole first sheet; the headers Μητρώο, Επώνυμο and Όνομα are read by name
        ' below, so a sheet without them makes the row lookups throw.
        Dim strSql = "SELECT * FROM `MySchool.xlsx`.`Sheet1$` `Sheet1$`"
        Dim dtExcl As DataTable = RunSqlExcel(strSql, "MySchool.xlsx")

        ' With an empty sheet no comparison is done, and the export still runs with two empty
        ' tables.
        If dtExcl.Rows.Count > 0 Then
            Dim strAMs() As String = Nothing
            Dim CurrentAM As String
            strSql = "SELECT * FROM tblRegistration_Students"
            Dim dtCurrStudent As DataTable = RunSqlAccessR(strSql, -10, 0)
            Dim strToday = GetDateTimeFromSQLServer().ToString("yyyy/MM/dd")
            ' Maps spreadsheet headers to database field names. Only headers listed here are
            ' compared, and a mapped field the students table lacks is skipped by the Contains
            ' check further down.
            Dim TableCols As New Dictionary(Of String, String) From {
                {"Μητρώο", "RegistrationNumber"},
                {"Αρ# Ταυτότητας", "ID"},
                {"Φύλο", "Sex"},
                {"Επώνυμο", "LastName"},
                {"Όνομα", "FirstName"},
                {"Όνομα Πατέρα", "FatherName"},
                {"Όνομα Μητέρας", "MotherName"},
                {"Τόπος Γέννησης", "BirthPlace"},
                {"Ημ/νία Γέννησης", "DateOfBirth"},
                {"Υπηκοότητα", "Citizenship"},
                {"Θρήσκευμα", "ReligiousStatus"},
                {"Εκτοπισμένος από", "RefFrom"},
                {"Κινητό (1) - Μαθητή", "StMobNo"},
                {"e-Mail (1) - Μαθητή", "stEmail"},
                {"Εθνικότητα", "Nationality"},
                {"Προσ/λισμός-Κατ/νση", "OMP"},
                {"Διεύθυνση (1)", "HomeAddress"},
                {"Τ#Κ# (1)", "PostalCode"},
                {"Πόλη (1)", "TownVillage"},
                {"Τηλέφωνο (1)", "HomeLandLine"},
                {"Επάγγελμα Πατέρα", "F_Profession"},
                {"Τόπος Κατ# Πατέρα", "F_Origin_Town"},
                {"e-Mail (2) - Πατέρα", "F_Email"},
                {"Κινητό (2) - Πατέρα", "F_MobPhone"},
                {"Επάγγελμα Μητέρας", "M_Profession"},
                {"Τόπος Κατ# Μητέρας", "M_Origin_Town"},
                {"e-Mail (3) - Μητέρας", "M_Email"},
                {"Κινητό (3) - Μητέρας", "M_MobPhone"},
                {"Επώνυμο Πατέρα", "FatherLastName"},
                {"Επώνυμο Μητέρας", "MotherLastName"},
                {"Αρ# Διαβατηρίου", "Passport"},
                {"Όνομα Κηδεμόνα", "GuardianName"},
                {"Επώνυμο Κηδεμόνα", "GuardianLastName"},
                {"Πολύτεκνη Οικ#", "LargeFamily"},
                {"Σχολείο Εγγραφής", "OriginatingSchool"}
            }
            For i As Integer = 0 To dtExcl.Rows.Count - 1
                ' Rows with no registration number are ignored completely, neither listed as new
                ' nor compared.
                If IsDBNull(dtExcl.Rows(i)("Μητρώο")) Then Continue For
                CurrentAM = dtExcl.Rows(i)("Μητρώο")
                ' The array grows by one slot per kept row: with two numbers already stored, ReDim
                ' Preserve makes the length 3 and the new number goes to index 2.
                If IsNothing(strAMs) Then
                    ReDim strAMs(0)
                Else
                    ReDim Preserve strAMs(strAMs.Length)
                End If
                strAMs(strAMs.Length - 1) = CurrentAM

                ' Quotes are doubled for the DataTable filter syntax, so O'Neil becomes 'O''Neil'.
                ' When several database rows share an AM, only the first is compared.
                Dim dAm() As DataRow = dtCurrStudent.Select("AM = '" & Replace(CurrentAM, "'", "''") & "'")
                If dAm.Length = 0 Then
                    Dim row As DataRow = dtChangesAdd.NewRow()
                    row("AM") = CurrentAM
                    row("LastName") = dtExcl.Rows(i)("Επώνυμο")
                    row("FirstName") = dtExcl.Rows(i)("Όνομα")
                    row("Added") = True
                    dtChangesAdd.Rows.Add(row)
                End If

                ' Existing students are recorded too, with Added False, so that the join further
                ' down can attach a name to each difference.
                If dAm.Length > 0 Then
                    Dim row1 As DataRow = dtChangesAdd.NewRow()
                    row1("AM") = CurrentAM
                    row1("LastName") = dtExcl.Rows(i)("Επώνυμο")
                    row1("FirstName") = dtExcl.Rows(i)("Όνομα")
                    row1("Added") = False
                    dtChangesAdd.Rows.Add(row1)

                    For j As Integer = 0 To dtExcl.Columns.Count - 1
                        Dim excelColName = dtExcl.Columns(j).ColumnName
                        If TableCols.ContainsKey(excelColName) Then
                            Dim FieldName = TableCols(excelColName)
                            If dAm(0).Table.Columns.Contains(FieldName) Then
                                ' An empty cell becomes an empty string, and a null database value
                                ' also gives an empty string through ToString, so a blank on both
                                ' sides counts as equal.
                                Dim excelValue As String = If(IsDBNull(dtExcl.Rows(i)(excelColName)), "", dtExcl.Rows(i)(excelColName))
                                Dim DBvalue = dAm(0)(FieldName).ToString

                                Select Case FieldName
                                    ' Both sides are reformatted to yyyy/MM/dd only when the
                                    ' spreadsheet cell is filled (an empty database value stays
                                    ' empty), so differences in time part or
                                    ' display format are not reported. An empty cell is compared
                                    ' with the raw database text.
                                    Case "DateOfBirth"
                                        If excelValue <> "" Then
                                            ' CDate throws on text it cannot read as a date, and
                                            ' that ends the whole report.
                                            excelValue = CDate(excelValue).ToString("yyyy/MM/dd")
                                            If DBvalue <> "" Then
                                                DBvalue = CDate(DBvalue).ToString("yyyy/MM/dd")
                                            End If
                                        End If
                                    ' Any non-empty cell counts as set: "Ναι" becomes "True" and a
                                    ' blank becomes "False". The result is compared as text with
                                    ' the database value's ToString.
                                    Case "LargeFamily"
                                        excelValue = If(excelValue = "", "False", "True")
                                    ' Copying the database value over the spreadsheet value makes
                                    ' both sides equal, so these four fields are never reported.
                                    Case "M_Email", "F_Email", "stEmail", "OMP"
                                        excelValue = DBvalue
                                End Select

                                ' ColumnName keeps the Greek spreadsheet header rather than the
                                ' field name. The spreadsheet text is stored as OldValue and the
                                ' database text as NewValue.
                                If excelValue <> DBvalue Then
                                    Dim row2 As DataRow = dtChangesMrg.NewRow()
                                    row2("AM") = CurrentAM
                                    row2("ColumnName") = excelColName
                                    row2("OldValue") = excelValue
                                    row2("NewValue") = DBvalue
                                    dtChangesMrg.Rows.Add(row2)
                                End If
                            End If
                        End If
                    Next

                End If

            Next

            Dim strAMsPar = Join(strAMs, "', '")
            strAMsPar = "('" & strAMsPar & "')"


        End If

        '**************************************ADDS********Results for student table
        Dim dtNewStudentShow As New DataTable
        dtNewStudentShow.Columns.Add("AM", Type.GetType("System.String"))
        dtNewStudentShow.Columns.Add("Επώνυμο", Type.GetType("System.String"))
        dtNewStudentShow.Columns.Add("Όνομα", Type.GetType("System.String"))

        '**************************************UPDATES ********Results for student table
        Dim dtChangesMrgShow As New DataTable
        dtChangesMrgShow.Columns.Add("AM", Type.GetType("System.String"))
        dtChangesMrgShow.Columns.Add("Επώνυμο", Type.GetType("System.String"))
        dtChangesMrgShow.Columns.Add("Όνομα", Type.GetType("System.String"))
        dtChangesMrgShow.Columns.Add("Πεδίο", Type.GetType("System.String"))
        dtChangesMrgShow.Columns.Add("Παλιά Τιμή", Type.GetType("System.String"))
        dtChangesMrgShow.Columns.Add("Νέα Τιμή", Type.GetType("System.String"))

        ' Students missing from the database go to the first display table.
        Dim students = From stp In dtChangesAdd
                       Where stp("Added") = True
                       Select AM = stp("AM"), LastName = stp("LastName"), FirstName = stp("FirstName"), Added = stp("Added")

        For Each st In students
            Dim row As DataRow = dtNewStudentShow.NewRow()
            row("AM") = st.AM
            row("Επώνυμο") = st.LastName
            row("Όνομα") = st.FirstName
            dtNewStudentShow.Rows.Add(row)
        Next

        ' An inner join, so existing students with no differing field drop out, and a student with
        ' three differences gives three rows. If an AM appears twice in the sheet, each copy adds
        ' its own Added False row and its own differences, so the joined rows multiply, two by two
        ' giving four.
        Dim res = From stp In dtChangesAdd
                  Join sc In dtChangesMrg
                  On stp.Item("AM") Equals sc.Item("AM")
                  Where Not stp("Added")
                  Select AM = stp("AM"), LastName = stp("LastName"), FirstName = stp("FirstName"), Added = stp("Added"), ColumnName = sc("ColumnName"), OldValue = sc("OldValue"),
                  NewValue = sc("NewValue")

        For Each row In res
            Dim NewRow = dtChangesMrgShow.NewRow()
            NewRow("AM") = row.AM
            NewRow("Επώνυμο") = row.LastName
            NewRow("Όνομα") = row.FirstName
            NewRow("Πεδίο") = row.ColumnName
            NewRow("Παλιά Τιμή") = row.OldValue
            NewRow("Νέα Τιμή") = row.NewValue
            dtChangesMrgShow.Rows.Add(NewRow)

        Next
        ' The order sets what is exported: new students first, then field changes.
        Dim dts() As DataTable =
                {dtNewStudentShow, dtChangesMrgShow}

        ExportDTstoExcel(dts, False)

    End Sub

    ''' <summary>
    ''' Runs the whole compare-and-export in one call, with no arguments from the menu.
    ''' </summary>
    Private Sub MnuSettings_PrintChanges_Click(sender As Object, e As EventArgs) Handles mnuSettings_PrintChanges.Click
        GetChanges()
    End Sub


    ''' <summary>
    ''' These three wrappers pass the starting page straight on to the routines that settle unsaved
    ''' changes before printing.
    ''' </summary>
    Private Sub FilePrint2018(PageToPrint As Integer)
        PrintStudentCard2018(PageToPrint)
    End Sub

    Private Sub FilePrint2018_lim(PageToPrint As Integer)
        PrintStudentCard2018_lim(PageToPrint)
    End Sub

    Private Sub FilePrintAbsenceCustom(PageToPrint As Integer)
        PrintAbsenceCustom(PageToPrint)
    End Sub

    ''' <summary>
    ''' Makes sure the card is printed from saved data. An unsaved edit, or a record with _StudentID
    ''' -1, asks whether to save first.
    ''' </summary>
    Private Sub PrintStudentCard2018(PageToPrint As Integer)
        If is_Dirty Or _StudentID = -1 Then
            Dim result As DialogResult =
                    MessageBox.Show("Υπάρχουν αλλαγές που δεν έχουν αποθηκευτεί." & vbCrLf & "Θέλετε να αποθηκεύσετε τις αλλαγές;", "Αποθήκευση αλλαγών",
                                    MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            If result = DialogResult.Yes Then
                ' If validation fails, nothing is saved or printed, and control falls through to
                ' the cursor reset at the end.
                If ValidateDataBeforeSaving() Then
                    SaveChanges()
                    PrintCard2018(PageToPrint)
                    Exit Sub
                End If
            ElseIf result = DialogResult.Cancel Then
                MessageBox.Show("Η αποθήκευση ακυρώθηκε.Η εκτύπωση δεν μπορεί να προχωρήσει", "Ακύρωση Αποθήκευσης", MessageBoxButtons.OK,
                                MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Me.Cursor = Cursors.Default
                Exit Sub
            ElseIf result = DialogResult.No Then
                ' Discards the edits: the dirty flag is cleared and LoadStudent runs first with -1
                ' and then with the original id, so the form is refilled from the stored record
                ' before printing.
                ClearSetIsDirty()
                Dim OldStudent = _StudentID
                _StudentID = -1
                LoadStudent()
                _StudentID = OldStudent
                LoadStudent()
                PrintCard2018(PageToPrint)
                Exit Sub
            End If
        Else
            Me.Cursor = Cursors.WaitCursor
            PrintCard2018(PageToPrint)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The same save-or-discard flow as PrintStudentCard2018, but it prints through
    ''' PrintCard2018_lim.
    ''' </summary>
    Private Sub PrintStudentCard2018_lim(PageToPrint As Integer)
        If is_Dirty Or _StudentID = -1 Then
            Dim result As DialogResult =
                    MessageBox.Show("Υπάρχουν αλλαγές που δεν έχουν αποθηκευτεί." & vbCrLf & "Θέλετε να αποθηκεύσετε τις αλλαγές;", "Αποθήκευση αλλαγών",
                                    MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            If result = DialogResult.Yes Then
                If ValidateDataBeforeSaving() Then
                    SaveChanges()
                    PrintCard2018_lim(PageToPrint)
                    Exit Sub
                End If
            ElseIf result = DialogResult.Cancel Then
                MessageBox.Show("Η αποθήκευση ακυρώθηκε.Η εκτύπωση δεν μπορεί να προχωρήσει", "Ακύρωση Αποθήκευσης", MessageBoxButtons.OK,
                                MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Me.Cursor = Cursors.Default
                Exit Sub
            ElseIf result = DialogResult.No Then
                ClearSetIsDirty()
                Dim OldStudent = _StudentID
                _StudentID = -1
                LoadStudent()
                _StudentID = OldStudent
                LoadStudent()
                PrintCard2018_lim(PageToPrint)
                Exit Sub
            End If
        Else
            Me.Cursor = Cursors.WaitCursor
            PrintCard2018_lim(PageToPrint)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The same save-or-discard flow again, ending in PrintCustom.
    ''' </summary>
    Private Sub PrintAbsenceCustom(PageToPrint As Integer)
        If is_Dirty Or _StudentID = -1 Then
            Dim result As DialogResult =
                    MessageBox.Show("Υπάρχουν αλλαγές που δεν έχουν αποθηκευτεί." & vbCrLf & "Θέλετε να αποθηκεύσετε τις αλλαγές;", "Αποθήκευση αλλαγών",
                                    MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            If result = DialogResult.Yes Then
                If ValidateDataBeforeSaving() Then
                    SaveChanges()
                    PrintCustom(PageToPrint)
                    Exit Sub
                End If
            ElseIf result = DialogResult.Cancel Then
                MessageBox.Show("Η αποθήκευση ακυρώθηκε.Η εκτύπωση δεν μπορεί να προχωρήσει", "Ακύρωση Αποθήκευσης", MessageBoxButtons.OK,
                                MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Me.Cursor = Cursors.Default
                Exit Sub
            ElseIf result = DialogResult.No Then
                ClearSetIsDirty()
                Dim OldStudent = _StudentID
                _StudentID = -1
                LoadStudent()
                _StudentID = OldStudent
                LoadStudent()
                PrintCustom(PageToPrint)
                Exit Sub
            End If
        Else
            Me.Cursor = Cursors.WaitCursor
            PrintCustom(PageToPrint)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets up and runs the card print job; the pages are drawn by PrintCard2018_PrintPage, which
    ''' reads the form fields set here.
    ''' </summary>
    Public Sub PrintCard2018(PageToPrint As Integer)
        ' PageNo and LastRec are shared with the page handler and must be set before the dialog,
        ' because the preview renders at once.
        PageNo = PageToPrint
        LastRec = 0
        ' A print of several cards moves _StudentID through them, so the form's own record, the
        ' one a save before the print gave, is put back afterwards.
        Dim CurStudentID As Integer = _StudentID

        Dim docToPrint As New Printing.PrintDocument
        AddHandler docToPrint.PrintPage, AddressOf PrintCard2018_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again at
        ' the requested page of the first student.
        AddHandler docToPrint.BeginPrint, Sub(s, ev)
                                              PageNo = PageToPrint
                                              prevID = -1
                                          End Sub
        Dim printDialog1 As New PrintDialog
        docToPrint.DefaultPageSettings.Landscape = False

        ' Picks the first A4 size the printer reports and turns on duplex where the printer
        ' supports it; when no A4 size is listed, the driver default paper stays.
        For i As Integer = 0 To docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                docToPrint.DefaultPageSettings.PaperSize = docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                If docToPrint.DefaultPageSettings.PrinterSettings.CanDuplex Then
                    docToPrint.DefaultPageSettings.PrinterSettings.Duplex = Duplex.Vertical
                End If
                Exit For
            End If
        Next
        ' Margins are in hundredths of an inch, so 50 gives half an inch on each side.
        docToPrint.DefaultPageSettings.Margins.Left = 50
        docToPrint.DefaultPageSettings.Margins.Right = 50
        docToPrint.DefaultPageSettings.Margins.Top = 50
        docToPrint.DefaultPageSettings.Margins.Bottom = 50

        printDialog1.Document = docToPrint
        Dim res = printDialog1.ShowDialog()
        If res = Windows.Forms.DialogResult.OK Then
            ' Repeated because the print dialog can switch to another printer with its own list of
            ' paper sizes and duplex support.
            For i As Integer = 0 To docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                    docToPrint.DefaultPageSettings.PaperSize = docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                    If docToPrint.DefaultPageSettings.PrinterSettings.CanDuplex Then
                        docToPrint.DefaultPageSettings.PrinterSettings.Duplex = Duplex.Vertical
                    End If
                    Exit For
                End If
            Next
            docToPrint.Print()
        Else
            ' Any result other than OK, Cancel included, opens the preview instead of ending
            ' quietly.
            Dim preview As New PrintPreviewDialog
            preview.Document = docToPrint
            preview.ShowDialog()
        End If
        ' Runs after printing or preview has finished, since both calls block until done.
        _StudentID = CurStudentID
    End Sub

    ''' <summary>
    ''' Same page setup as PrintCard2018, drawn by PrintCustom_PrintPage. It does not save or
    ''' restore _StudentID, and it resets LastRec instead of prevID when rendering starts.
    ''' </summary>
    Private Sub PrintCustom(PageToPrint As Integer)
        PageNo = PageToPrint
        LastRec = 0

        Dim docToPrint As New Printing.PrintDocument
        AddHandler docToPrint.PrintPage, AddressOf PrintCustom_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again at
        ' the first student.
        AddHandler docToPrint.BeginPrint, Sub(s, ev)
                                              PageNo = PageToPrint
                                              LastRec = 0
                                          End Sub

        Dim printDialog1 As New PrintDialog
        docToPrint.DefaultPageSettings.Landscape = False
        For i As Integer = 0 To docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                docToPrint.DefaultPageSettings.PaperSize = docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                If docToPrint.DefaultPageSettings.PrinterSettings.CanDuplex Then
                    docToPrint.DefaultPageSettings.PrinterSettings.Duplex = Duplex.Vertical
                End If
                Exit For
            End If
        Next
        docToPrint.DefaultPageSettings.Margins.Left = 50
        docToPrint.DefaultPageSettings.Margins.Right = 50
        docToPrint.DefaultPageSettings.Margins.Top = 50
        docToPrint.DefaultPageSettings.Margins.Bottom = 50

        printDialog1.Document = docToPrint
        Dim res = printDialog1.ShowDialog()
        ' As in PrintCard2018, OK prints with the A4 search repeated for the chosen printer, and
        ' any other result shows the preview.
        If res = Windows.Forms.DialogResult.OK Then
            For i As Integer = 0 To docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                    docToPrint.DefaultPageSettings.PaperSize = docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                    If docToPrint.DefaultPageSettings.PrinterSettings.CanDuplex Then
                        docToPrint.DefaultPageSettings.PrinterSettings.Duplex = Duplex.Vertical
                    End If
                    Exit For
                End If
            Next
            docToPrint.Print()
        Else
            Dim preview As New PrintPreviewDialog
            preview.Document = docToPrint
            preview.ShowDialog()
        End If
    End Sub

End Class
