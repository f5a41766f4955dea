' Imports student data from Excel workbooks into the registration tables, in up to two passes
' chosen by the caller. The own-school pass matches each sheet row to a student by its
' registration number (the Μητρώο column). It inserts placeholder rows for students not yet
' stored, then writes each non-empty sheet value that differs from the stored one, first for
' student details and then for that school year's registration. The other-school pass reads every
' sheet and adds each row as a new student whose AM is 0. Both passes end all running Excel
' processes and turn NULL mobile numbers into empty strings.
Imports Melvirel.MyModule
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the own-school import when IncludeMySchool is True, then the other-school import when
    ''' IncludeOtherSchool is True; one call can run both, each with its own file dialog and
    ''' prompts. Answering No to a branch's first confirmation, or a workbook without a Sheet1, ends
    ''' the whole method, so the second branch does not run either. Cancelling a file dialog only
    ''' skips that one branch. Every exit shown here puts back the default cursor and hides
    ''' ProgressBar2.
    ''' </summary>
    Public Sub LoadExistingData(ByVal IncludeMySchool As Boolean, ByVal IncludeOtherSchool As Boolean)
        Me.Cursor = Cursors.WaitCursor
        Dim AffectedRows As Integer = -1
        Dim ErrorMessage As String = ""
        ' The backup call runs before any table is read or changed. The values it may leave in
        ' AffectedRows and ErrorMessage are not checked again later in this method.
        MyModule.BackUpDatabaseOnLocalServer(AffectedRows, ErrorMessage)
        Dim Strsql As String
        Dim dt As DataTable
        ProgressBar2.Visible = True
        Strsql = "SELECT * FROM tblUsers WHERE xGUID='" & My.Settings.xGUID & "';"
        dt = MyModule.RunSqlAccessR(Strsql, -10, 0)
        ' Checked once, before either branch, because both branches open workbooks and end by
        ' killing every process named excel. The user either lets the method kill the running
        ' instances now (OK) or cancels the whole import (Cancel).
        If Process.GetProcessesByName("excel").GetLength(0) > 0 Then
            If MsgBox("Η εφαρμογή Excel είναι ανοικτή. Παρακαλώ κλείστε την εφαρμογή και δοκιμάστε ξανά." & vbNewLine &
                       "Αν δεν βλέπετε την εφαρμογή Excel να τρέχει μπορεί να τρέχει στο παρασκήνιο. Βεβαιωθείτε ότι δεν το χρειάζεστε και πατήστε στο ΟΚ για να κλείσει αυτόματα.",
                       MsgBoxStyle.OkCancel, "Κλείστε την εφαρμογή Excel") = MsgBoxResult.Ok Then
                ' Any exception from Kill, for example a process that has already exited, is
                ' swallowed, and the import continues.
                Try
                    Dim myProcesses() As Process = Process.GetProcessesByName("excel")
                    For Each myProcess As Process In myProcesses

                        myProcess.Kill()
                    Next
                Catch ex As Exception

                End Try
            Else
                ' Cancel leaves before any file is chosen, so nothing is imported by either
                ' branch.
                Me.Cursor = Cursors.Default
                ProgressBar2.Visible = False
                Exit Sub
            End If
        End If
        ' The own-school branch announces itself, then asks for the workbook. FileName stays
        ' Nothing when the dialog is cancelled, which skips the rest of this branch without
        ' another message.
        If IncludeMySchool = True Then
            MsgBox("Ετοιμάζεστε να φορτώσετε δεδομένα που αφορούν το ΔΙΚΟ ΣΑΣ ΣΧΟΛΕΙΟ.", MsgBoxStyle.OkOnly, "MySchool")
            Dim fd As OpenFileDialog = New OpenFileDialog()
            fd.Title = "Επιλέξτε το αρχείο με τα στοιχεία των μαθητών του δικού σας σχολείου (MySchool.xlsx)."
            Dim FileName As String = Nothing
            Dim SFile As String = Nothing
            fd.Filter = "xlsx Files|*.xlsx"
            If fd.ShowDialog() = DialogResult.OK Then
                FileName = fd.FileName
                SFile = fd.SafeFileName
            End If
            If IsNothing(FileName) = False Then
                ' Confirmation before any student data is overwritten. No ends the method here, so
                ' an other-school import requested in the same call is also abandoned.
                If MsgBox("Θα τροποποιηθούν οι πληροφορίες που έχετε αποθηκευμένες για τα προσωπικά στοιχεία των μαθητών. Σίγουρα θέλετε να συνεχίσετε;", vbYesNo + vbInformation, "ΠΡΟΣΟΧΗ") = vbNo Then
                    MsgBox("Η Ανάγνωση Δεδομένων ακυρώθηκε.", vbOKOnly, "Ακύρωση")
                    ProgressBar2.Visible = False
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                ' Excel is started through COM interop only to confirm that the workbook has a
                ' sheet named Sheet1. The rows themselves are read later through
                ' MySqlModule.RunSqlExcel. This Excel instance stays open until the Kill loop at
                ' the end of the branch.
                Dim exApp As New Microsoft.Office.Interop.Excel.Application
                Dim exWbk As Workbook
                Dim exWsht As Worksheet = Nothing
                exWbk = exApp.Workbooks.Open(FileName)
                For x = 1 To exWbk.Sheets.Count
                    If exWbk.Sheets(x).Name = "Sheet1" Then
                        exWsht = exWbk.Sheets(x)
                    End If
                Next
                ' Without a Sheet1 the method stops with a critical message and changes nothing in
                ' the database.
                If IsNothing(exWsht) Then
                    MsgBox("Δεν βρέθηκε το φύλλο ""Sheet1"" στο αρχείο " & SFile & ". Η εφαρμογή θα τερματιστεί.", vbCritical + vbOKOnly, "Κρίσιμο σφάλμα")
                    ProgressBar2.Visible = False
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If

                Strsql = "SELECT * FROM [Sheet1$]"
                ' The whole of Sheet1 becomes dt, with one DataColumn per sheet header. An empty
                ' sheet skips both import passes, but the Kill loop and the NULL-mobile cleanup
                ' still run.
                dt = MySqlModule.RunSqlExcel(Strsql, FileName)
                If dt.Rows.Count > 0 Then
                    ' Maximum is Count - 1 because the loop below sets Value to the zero-based
                    ' index i. With 250 rows, Value runs from 0 to 249.
                    ProgressBar2.Maximum = dt.Rows.Count - 1
                    ' AllAM collects the escaped registration number of every row that has one.
                    ' Later it builds the NOT IN list for the optional deletions.
                    Dim AllAM() As String = Nothing
                    Strsql = "SELECT * FROM tblRegistration_Students"
                    ' c is an in-memory snapshot of the students table. Existing students are
                    ' looked up in it, and it is reloaded after each insert so the new row can be
                    ' found.
                    Dim c As DataTable = MyModule.RunSqlAccessR(Strsql, -10, 0)
                    ' Today's date as text (e.g. 2024/09/01). It fills date columns in the
                    ' placeholder rows until the sheet supplies real values.
                    Dim TheStrDate As String = (MyModule.GetDateTimeFromSQLServer()).ToString("yyyy/MM/dd")
                    ' Maps the sheet's Greek column headers to student table columns. Sheet
                    ' columns missing from this map are ignored. Mapped columns the table does not
                    ' have are skipped by the Contains check below. The Μητρώο value is both the
                    ' matching key (AM) and, through this map, the value written to
                    ' RegistrationNumber.
                    Dim ColNamesFormatDic As New Dictionary(Of String, String) From
                        {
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
                        {"Σχολείο Εγγραφής", "OriginatingSchool"},
                        {"Τηλέφωνο Επικοινωνίας", "DefaultTel"}
                                }

                    For i = 0 To dt.Rows.Count - 1
                        ProgressBar2.Value = i
                        ' Rows with an empty registration number are skipped entirely. They are
                        ' neither imported nor added to AllAM.
                        If IsDBNull(dt.Rows.Item(i).Item("Μητρώο")) = False Then
                            ' Single quotes are doubled so the number can sit inside both the SQL
                            ' literals and the DataTable.Select filters, which both use '' as an
                            ' escaped quote. For example O'1 becomes O''1.
                            Dim AM As String = Replace(CStr(dt.Rows.Item(i).Item("Μητρώο")), "'", "''")
                            If IsNothing(AllAM) Then
                                ' Grows the array by one slot per row. ReDim Preserve
                                ' AllAM(AllAM.Length) raises the upper bound to the old length, so
                                ' three stored numbers (indices 0 to 2) become a four-slot array
                                ' whose last slot, index 3, takes the new AM.
                                ReDim AllAM(0)
                            Else
                                ReDim Preserve AllAM(AllAM.Length)
                            End If
                            AllAM(AllAM.Length - 1) = AM
                            ' An empty result means the student is new and needs a placeholder row
                            ' before any field can be updated.
                            Dim row() As DataRow = c.Select("AM = '" & AM & "'")
                            If row.Length = 0 Then
                                ' Inserts a skeleton student row. AM is set, the text columns are
                                ' empty strings, DateOfBirth is today's date, Refugee is 'False',
                                ' and fixed flag and number defaults fill the rest. The update
                                ' loop below then fills in the real values from the sheet, so this
                                ' column list and the VALUES list must stay the same length and in
                                ' the same order.
                                Strsql = "INSERT INTO tblRegistration_Students (" &
                                                "AM," &
                                                "ID," &
                                                "Sex," &
                                                "LastName," &
                                                "FirstName," &
                                                "FatherName," &
                                                "MotherName," &
                                                "BirthPlace," &
                                                "DateOfBirth," &
                                                "Citizenship," &
                                                "ReligiousStatus," &
                                                "Refugee," &
                                                "RefFrom," &
                                                "RefID," &
                                                "StMobNo," &
                                                "stEmail," &
                                                "Nationality," &
                                                "OMP," &
                                                "HomeAddress," &
                                                "PostalCode," &
                                                "TownVillage," &
                                                "HomeLandLine," &
                                                "F_Profession," &
                                                "F_Education," &
                                                "F_Origin," &
                                                "F_Origin_Town," &
                                                "F_WorkAddress," &
                                                "F_WorkPhone," &
                                                "F_Email," &
                                                "F_MobPhone," &
                                                "M_Profession," &
                                                "M_Education," &
                                                "M_Origin," &
                                                "m_Origin_Town," &
                                                "M_WorkAddress," &
                                                "M_WorkPhone," &
                                                "M_Email," &
                                                "M_MobPhone," &
                                                "NoOfChildren," &
                                                "NoOfMarriedChildren," &
                                                "DefaultTel," &
                                                "StudentWorks," &
                                                "StudentWorkInfo," &
                                                "PrivateLessons," &
                                                "HasHisOwnRoom," &
                                                "Exclude," &
                                                "FatherLastName," &
                                                "MotherLastName," &
                                                "Passport," &
                                                "GuardianName," &
                                                "GuardianLastName," &
                                                "LargeFamily," &
                                                "OriginatingSchool " &
                                                ",ArrivalYear," &
                                                "StayPermitNumber," &
                                                "LastNameRoman," &
                                                "FirstNameRoman," &
                                                "FatherCommunicationLanguage," &
                                                "MotherCommunicationLanguage," &
                                                "FatherRefugee," &
                                                "MotherRefugee," &
                                                "FatherHomeAddress," &
                                                "FatherTownVillage," &
                                                "FatherPostalCode," &
                                                "FatherHomePhone," &
                                                "MotherHomeAddress," &
                                                "MotherTownVillage," &
                                                "MotherPostalCode," &
                                                "MotherHomePhone," &
                                                "FatherLivingStatus," &
                                                "MotherLivingStatus," &
                                                "GuardianProperty," &
                                                "GuardianPhoneNumber" &
                                                ")  VALUES ('" & AM & "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                TheStrDate & "','" &
                                                "','" &
                                                "','False','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" & 1 & "','" & 0 & "','" & 2 & "','False','" &
                                                "','False','True','False','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','" &
                                                "','False', '" &
                                                "' , " & 0 & ", '" &
                                                "', '" &
                                                "', '" &
                                                "', '" &
                                                "', '" &
                                                "', 'False', 'False', '" &
                                                "', '" &
                                                "', '" &
                                                "', '" &
                                                "', '" &
                                                "', '" &
                                                "', '" &
                                                "', '" &
                                                "', " & 1 & ", " & 1 & ", '" & "', '" &
                                                "')"
                                ' After the insert, the whole table is read again and the row
                                ' selected once more. The update loop needs row(0) to compare
                                ' against, and the snapshot taken before the insert does not
                                ' contain the new student.
                                RunSqlAccessR(Strsql, -10, 0)
                                Strsql = "SELECT * FROM tblRegistration_Students"
                                c = MyModule.RunSqlAccessR(Strsql, -10, 0)
                                row = c.Select("AM = '" & AM & "'")
                            End If
                            If row.Length > 0 Then
                                ' Walks the sheet's columns in their sheet order and updates one
                                ' mapped column per UPDATE statement, keyed by AM.
                                For k = 0 To dt.Columns.Count - 1
                                    Dim ColName As String = dt.Columns(k).ColumnName
                                    If ColNamesFormatDic.ContainsKey(ColName) Then
                                        Dim ColNameDB As String = ColNamesFormatDic(ColName)
                                        If Not row(0).Table.Columns.Contains(ColNameDB) Then Continue For
                                        Dim ValueExists As Boolean = False
                                        ' A value counts only when it is neither DBNull nor an
                                        ' empty string. An empty sheet cell therefore never blanks
                                        ' out a stored value.
                                        ValueExists = If(IsDBNull(dt.Rows.Item(i).Item(ColName)) = False AndAlso dt.Rows.Item(i).Item(ColName).ToString() <> "", True, False)
                                        If ValueExists = True Then
                                            ' The update is issued when the stored value is NULL
                                            ' or its text differs from the sheet's. For example, a
                                            ' sheet FirstName of Maria against a stored empty
                                            ' string gives one UPDATE, while a matching value
                                            ' gives none.
                                            If IsDBNull(row(0).Item(ColNameDB)) = True OrElse dt.Rows.Item(i).Item(ColName).ToString <> row(0).Item(ColNameDB) Then
                                                If ColNameDB = "DateOfBirth" Then
                                                    ' Birth dates go through CDate and are written as
                                                    ' yyyy/MM/dd, the same format as TheStrDate, rather
                                                    ' than in the sheet's own format.
                                                    Strsql = "UPDATE tblRegistration_Students SET " & ColNameDB & "='" & CDate(dt.Rows.Item(i).Item(ColName)).ToString("yyyy/MM/dd") & "' WHERE AM = '" & AM & "'"

                                                ElseIf ColNameDB = "RefFrom" Then
                                                    ' A RefFrom value also sets the Refugee flag.
                                                    ' Because ValueExists already requires non-empty
                                                    ' text, the If here yields 'True', and the place
                                                    ' itself is then written by the statement that
                                                    ' follows.
                                                    Strsql = "UPDATE tblRegistration_Students SET Refugee ='" & If(dt.Rows.Item(i).Item(ColName).ToString() = "", "False", "True") & "' WHERE AM = '" & AM & "'"
                                                    RunSqlAccessR(Strsql, -10, 0)
                                                    Strsql = "UPDATE tblRegistration_Students SET " & ColNameDB & "='" & Replace(CStr(dt.Rows.Item(i).Item(ColName)), "'", "''") & "' WHERE AM = '" & AM & "'"

                                                Else
                                                    Strsql = "UPDATE tblRegistration_Students SET " & ColNameDB & "='" & Replace(CStr(dt.Rows.Item(i).Item(ColName)), "'", "''") & "' WHERE AM = '" & AM & "'"
                                                End If
                                                RunSqlAccessR(Strsql, -10, 0)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                    ' Turns the collected numbers into an SQL list. For example, {"101", "102"}
                    ' becomes ('101', '102').
                    Dim inString As String = Join(AllAM, "', '")
                    inString = "('" & inString & "')"
                    Dim IsDeleted As Boolean = False
                    ' The default button is No. Yes removes, from the students, other-info and
                    ' registration tables, every AM that is not in the sheet. IsDeleted remembers
                    ' the choice so the registration cleanup can be repeated after the second
                    ' pass.
                    If MessageBox.Show("Θέλετε να διαγραφούν από το αρχείο εγγραφών οι μαθητές που δεν υπάρχουν στο αρχείο της γραμματείας;" & vbNewLine &
                            "Αν επιλέξετε ΝΑΙ, θα διαγραφούν (για σκοπούς Εγγραφών και SMS) οι μαθητές των οποίων ο ΑΜ δεν υπάρχει στο αρχείο Excel." &
                            " Αν επιλέξετε ΟΧΙ θα ενημερωθούν/προστεθούν (για σκοπούς Εγγραφών και SMS) μόνο οι μαθητές των οποίων ο ΑΜ υπάρχει στο αρχείο Excel.",
                                "Διαγραφή Μαθητών", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        IsDeleted = True
                        Strsql = "DELETE FROM tblRegistration_Students WHERE AM NOT IN " & inString
                        MyModule.RunSqlAccessR(Strsql, -10, 0)
                        Strsql = "DELETE FROM tblRegistration_OtherInfo WHERE AM NOT IN " & inString
                        MyModule.RunSqlAccessR(Strsql, -10, 0)
                        Strsql = "DELETE FROM tblRegistration_Registration WHERE AM NOT IN " & inString
                        MyModule.RunSqlAccessR(Strsql, -10, 0)
                    End If

                    ' Second pass: registration records, one per AM and school year, taken from
                    ' the same sheet rows. r is the snapshot of tblRegistration_Registration used
                    ' for lookups.
                    Strsql = "SELECT * FROM tblRegistration_Registration"
                    Dim r As DataTable = MyModule.RunSqlAccessR(Strsql, -10, 0)
                    ' Maps sheet headers to registration columns. All three receipt headers map to
                    ' ReceiptNo, and the receipt branch below decides which of them wins.
                    Dim ColNameFormatDic2 As New Dictionary(Of String, String) From
                        {
                        {"Τμήμα", "Segment"},
                        {"Τάξη", "Class"},
                        {"Απ# εκδρομών 1", "ReceiptNo"},
                        {"Απ# εκδρομών 2", "ReceiptNo"},
                        {"Απ# εκδρομών 3", "ReceiptNo"},
                        {"Άλλη Απόδειξη", "ExcursionReceiptNo"},
                        {"Ημ/νία Εγγραφής", "RegDate"},
                        {"Σχ. Έτος Εγγραφής", "SchoolYear"},
                        {"Σχολείο Εγγραφής", "SchoolOfOrigin"}
                        }
                    ' AllAM is cleared and refilled in this pass under the same non-empty Μητρώο
                    ' rule, so it ends with the same numbers as before.
                    AllAM = Nothing
                    Dim CurrentSchoolYear As String = Nothing
                    For i = 0 To dt.Rows.Count - 1
                        If IsDBNull(dt.Rows.Item(i).Item("Μητρώο")) = False Then
                            Dim AM As String = Replace(CStr(dt.Rows.Item(i).Item("Μητρώο")), "'", "''")
                            Dim sch As String = ""
                            ' When the school-year column is absent or empty for a row, the
                            ' current school year is used.
                            If dt.Columns.Contains("Σχ# Έτος Εγγραφής") = False OrElse IsDBNull(dt.Rows.Item(i).Item("Σχ# Έτος Εγγραφής")) Then
                                If IsNothing(CurrentSchoolYear) Then
                                    ' Computed once per import from the date that
                                    ' GetDateTimeFromSQLServer returns. A year of 2024 gives
                                    ' rYear1 = 2025 and CurrentSchoolYear = 2024-2025.
                                    Dim rYear As String = MyModule.GetDateTimeFromSQLServer() _
                                        .ToString("yyyy")
                                    Dim rYear1 As String = rYear + 1
                                    CurrentSchoolYear = rYear & "-" & rYear1
                                End If
                                sch = CurrentSchoolYear
                            Else
                                ' The sheet's year text loses its spaces and has its quotes
                                ' doubled. For example, 2023 - 2024 becomes 2023-2024, the same
                                ' shape as the computed default.
                                sch = Replace(Replace(dt.Rows.Item(i).Item("Σχ# Έτος Εγγραφής"), " ", ""), "'", "''")
                            End If
                            If IsNothing(AllAM) Then
                                ReDim AllAM(0)
                            Else
                                ReDim Preserve AllAM(AllAM.Length)
                            End If
                            AllAM(AllAM.Length - 1) = AM
                            ' A registration row is identified by the pair AM and SchoolYear, so a
                            ' student can have one row for each year.
                            Dim row() As DataRow = r.Select("AM = '" & AM & "' AND SchoolYear='" & sch & "'")
                            If row.Length = 0 Then
                                ' Inserts a skeleton registration row. AM fills both AM and
                                ' RegistrationNumber, the chosen year fills SchoolYear, Promoted
                                ' is 'True', Katetaxthi is 'False', today's date fills RegDate and
                                ' reRegDate, and FinalGrade is 0. As with the student insert, the
                                ' column and value lists must stay aligned.
                                Strsql = "INSERT INTO tblRegistration_Registration " &
                                "(AM, Class, Segment, SchoolYear, RegistrationNumber, " &
                                "SchoolOfOrigin, Promoted, Katetaxthi, TransferSubjects," &
                                " Comments, ReceiptNo, RegDate, Registrant, reSchoolYear, " &
                                "reSegment, reRegDate, reRegistrant, reReceiptNo, " &
                                "ExcursionReceiptNo, ExcursionreReceiptNo, OMP,FinalGrade,Stasimos) " &
                                " VALUES ('" & AM & "','" &
                                        "','" &
                                        "','" & sch & "','" & AM & "','" &
                                        "','True','False','" &
                                        "','" &
                                        "','" &
                                        "','" & TheStrDate & "','" &
                                        "','" &
                                        "','" &
                                        "','" & TheStrDate & "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "', '" &
                                        "', " & 0 & ", 'False')"
                                ' The registration table is read again so the newly inserted row
                                ' can be selected for the field updates below.
                                RunSqlAccessR(Strsql, -10, 0)
                                Strsql = "SELECT * FROM tblRegistration_Registration"
                                r = MyModule.RunSqlAccessR(Strsql, -10, 0)
                                row = r.Select("AM = '" & AM & "' AND SchoolYear='" & sch & "'")
                            End If
                            If row.Length > 0 Then
                                ' Reset for each student. It holds the highest receipt column
                                ' number accepted so far for this row.
                                Dim LastExcNoInDB As Integer = 0
                                For k = 0 To dt.Columns.Count - 1
                                    Dim ColName As String = dt.Columns(k).ColumnName
                                    If ColNameFormatDic2.ContainsKey(ColName) Then
                                        Dim ColNameDB As String = ColNameFormatDic2(ColName)
                                        If Not row(0).Table.Columns.Contains(ColNameDB) Then Continue For
                                        Dim ValueExists As Boolean = False
                                        ValueExists = (If(IsDBNull(dt.Rows.Item(i).Item(ColName)) = False AndAlso dt.Rows.Item(i).Item(ColName).ToString() <> "", True, False))

                                        If ValueExists = True Then
                                            ' ReceiptNo enters this block even when the value
                                            ' equals the stored one, so the receipt choice below
                                            ' is made for every non-empty receipt column.
                                            If (IsDBNull(row(0).Item(ColNameDB)) = True OrElse dt.Rows.Item(i).Item(ColName).ToString <> row(0).Item(ColNameDB)) OrElse ColNameDB = "ReceiptNo" Then
                                                If ColNameDB = "RegDate" Then
                                                    Strsql = "UPDATE tblRegistration_Registration SET " & ColNameDB & "='" & CDate(dt.Rows.Item(i).Item(ColName)).ToString("yyyy/MM/dd") & "' WHERE AM = '" & AM & "' AND SchoolYear = '" & sch & "'"
                                                ElseIf ColNameDB = "ReceiptNo" Then
                                                    ' Receipts of 0 are ignored. For the others, the
                                                    ' last character of the header gives the column
                                                    ' number; for example, Απ# εκδρομών 3 gives 3. A
                                                    ' receipt is written only when its number is above
                                                    ' any already accepted. If columns 1, 2 and 3 all
                                                    ' hold receipts, the stored ReceiptNo ends as column
                                                    ' 3's value.
                                                    If dt.Rows.Item(i).Item(ColName) <> "0" Then
                                                        Dim SecNumber As Integer = Strings.Right(ColName, 1)
                                                        If LastExcNoInDB < SecNumber Then
                                                            LastExcNoInDB = SecNumber
                                                            Strsql = "UPDATE tblRegistration_Registration SET " & ColNameDB & "='" & Replace(CStr(dt.Rows.Item(i).Item(ColName)), "'", "''") & "' WHERE AM = '" & AM & "' AND SchoolYear = '" & sch & "'"
                                                        End If
                                                    End If
                                                Else
                                                    Strsql = "UPDATE tblRegistration_Registration SET " & ColNameDB & "='" & Replace(CStr(dt.Rows.Item(i).Item(ColName)), "'", "''") & "' WHERE AM = '" & AM & "' AND SchoolYear = '" & sch & "'"
                                                End If
                                                RunSqlAccessR(Strsql, -10, 0)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                    ' Rebuilds the NOT IN list from the second pass. When the user chose deletion,
                    ' registration rows for numbers not in the sheet are removed again now that
                    ' the inserts are done.
                    inString = Join(AllAM, "', '")
                    inString = "('" & inString & "')"
                    If IsDeleted Then
                        Strsql = "DELETE FROM tblRegistration_Registration WHERE AM NOT IN " & inString
                        MyModule.RunSqlAccessR(Strsql, -10, 0)
                    End If

                    ' DefaultTel from the sheet holds a phone number. This loop replaces it with a
                    ' code: 2 when it equals the father's mobile, 3 for the mother's, 0 otherwise.
                    ' The LEN(DefaultTel)>1 filter leaves single-character codes alone and
                    ' excludes NULLs, so the direct String assignment below only ever receives
                    ' text.
                    Strsql = "SELECT * FROM tblRegistration_Students WHERE LEN(DefaultTel)>1"
                    dt = MyModule.RunSqlAccessR(Strsql, -10, 0)
                    For Each rw As DataRow In dt.Rows
                        Dim tblRegistration_StudentsID As String = rw.Item("tblRegistration_StudentsID")
                        Dim DefaultTel As String = rw.Item("DefaultTel")
                        Dim F_MobPhone As String = rw.Item("F_MobPhone").ToString()
                        Dim M_MobPhone As String = rw.Item("M_MobPhone").ToString()
                        ' Select Case tests F_MobPhone first, so when both parents share the
                        ' number the code becomes 2. The mobiles are read through ToString, so a
                        ' NULL mobile compares as an empty string and never matches the longer
                        ' DefaultTel.
                        Select Case DefaultTel
                            Case F_MobPhone
                                Strsql = "UPDATE tblRegistration_Students SET DefaultTel=2 WHERE tblRegistration_StudentsID=" & tblRegistration_StudentsID
                                dt = MyModule.RunSqlAccessR(Strsql, -10, 0)
                            Case M_MobPhone
                                Strsql = "UPDATE tblRegistration_Students SET DefaultTel=3 WHERE tblRegistration_StudentsID=" & tblRegistration_StudentsID
                                dt = MyModule.RunSqlAccessR(Strsql, -10, 0)
                            Case Else
                                Strsql = "UPDATE tblRegistration_Students SET DefaultTel=0 WHERE tblRegistration_StudentsID=" & tblRegistration_StudentsID
                                dt = MyModule.RunSqlAccessR(Strsql, -10, 0)
                        End Select

                    Next
                End If


                ' Ends every process named excel: the one started for the Sheet1 check and any
                ' other open instance. Failures are ignored as in the first check.
                Try
                    Dim myProcesses() As Process = Process.GetProcessesByName("excel")
                    For Each myProcess As Process In myProcesses

                        myProcess.Kill()
                    Next
                Catch ex As Exception

                End Try


                ' The success message appears before the three NULL-mobile updates that follow, so
                ' those updates run after the user dismisses it.
                MessageBox.Show("Η Ανάγνωση Δεδομένων ολοκληρώθηκε με επιτυχία.", "Ανάγνωση Δεδομένων", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                ' After these updates no student has NULL in StMobNo, F_MobPhone or M_MobPhone.
                ' Stored empty strings then stand for a missing number.
                Strsql = "UPDATE tblRegistration_Students SET StMobNo = '' WHERE StMobNo IS NULL;"
                MyModule.RunSqlAccessR(Strsql, -10, 0)
                Strsql = "UPDATE tblRegistration_Students SET F_MobPhone = '' WHERE F_MobPhone IS NULL;"
                MyModule.RunSqlAccessR(Strsql, -10, 0)
                Strsql = "UPDATE tblRegistration_Students SET M_MobPhone = '' WHERE M_MobPhone IS NULL;"
                MyModule.RunSqlAccessR(Strsql, -10, 0)
            End If
        End If
        ' The other-school branch follows the same dialog and confirmation pattern as the
        ' own-school branch. Answering No here ends the method after any own-school work is
        ' already saved.
        If IncludeOtherSchool = True Then
            ProgressBar2.Visible = True
            MsgBox("Ετοιμάζεστε να φορτώσετε δεδομένα που αφορούν τα σχολεία από τα οποία σας στέλνουν μαθητές για εγγραφή.", MsgBoxStyle.OkOnly, "OtherSchool")
            Dim fd As OpenFileDialog = New OpenFileDialog()
            fd.Title = "Επιλέξτε το αρχείο με τα στοιχεία των μαθητών των άλλων σχολείων (OtherSchool.xlsx)."
            Dim FileName As String = Nothing
            Dim SFile As String = Nothing
            fd.Filter = "xlsx Files|*.xlsx"
            If fd.ShowDialog() = DialogResult.OK Then
                FileName = fd.FileName
                SFile = fd.SafeFileName
            End If
            If IsNothing(FileName) = False Then
                If MsgBox("Θα τροποποιηθούν οι πληροφορίες που έχετε αποθηκευμένες για τις εγγραφές " &
                                 "της τρέχουσας σχολικής χρονιάς. Σίγουρα θέλετε να συνεχίσετε;",
                                 vbYesNo + vbInformation, "ΠΡΟΣΟΧΗ") = vbNo Then
                    MsgBox("Η Ανάγνωση Δεδομένων ακυρώθηκε.", vbOKOnly, "Ακύρωση")
                    ProgressBar2.Visible = False
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                ' As above, interop is used only to require a sheet named Sheet1. Unlike the
                ' own-school branch, every sheet in the workbook is imported below.
                Dim exApp As New Microsoft.Office.Interop.Excel.Application
                Dim exWbk As Workbook
                Dim exWsht As Worksheet = Nothing
                exWbk = exApp.Workbooks.Open(FileName)
                For x = 1 To exWbk.Sheets.Count
                    If exWbk.Sheets(x).Name = "Sheet1" Then
                        exWsht = exWbk.Sheets(x)
                    End If
                Next
                If IsNothing(exWsht) Then
                    MsgBox("Δεν βρέθηκε το φύλλο ""Sheet1"" στο αρχείο " & SFile & ". Η εφαρμογή θα τερματιστεί.", vbCritical + vbOKOnly, "Κρίσιμο σφάλμα")
                    ProgressBar2.Visible = False
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                ' Every student added by this branch gets AM 0. Answering Yes first deletes all AM
                ' 0 rows from the three tables, so the new file's students replace those from an
                ' earlier other-school import instead of being added to them.
                Dim DeleteAllStudentsThatDontRegister As Boolean = False
                If MsgBox("Θέλετε να διαγραφούν από τη βάση δεδομένων οι μαθητές που " &
                                             "δεν έχουν ακόμα πραγματοποιήσει εγγραφή και να αντικατασταθούν με αυτούς που βρίσκονται στο αρχείο που φορτώνετε;",
                                              vbYesNo + vbInformation, "ΠΡΟΣΟΧΗ") = vbYes Then
                    DeleteAllStudentsThatDontRegister = True
                End If

                If DeleteAllStudentsThatDontRegister = True Then
                    Strsql = "DELETE FROM tblRegistration_Students WHERE AM =0"
                    MyModule.RunSqlAccessR(Strsql, -10, 0)
                    Strsql = "DELETE FROM tblRegistration_OtherInfo WHERE AM =0"
                    MyModule.RunSqlAccessR(Strsql, -10, 0)
                    Strsql = "DELETE FROM tblRegistration_Registration WHERE AM =0"
                    MyModule.RunSqlAccessR(Strsql, -10, 0)
                End If
                ' The progress maximum is the sum of UsedRange row counts over all sheets, which
                ' counts each sheet's header row as well. Value is then raised by one for each
                ' data row.
                Dim SheetRange As Range
                ProgressBar2.Maximum = 0
                For x = 1 To exWbk.Sheets.Count
                    exWsht = exWbk.Sheets(x)
                    SheetRange = exWsht.UsedRange
                    ProgressBar2.Maximum += SheetRange.Rows.Count
                Next

                Dim ID As Integer
                ' Each sheet is read on its own. For a file C:\a.xlsx with a sheet A, the query is
                ' SELECT * FROM `C:\a.xlsx`.`A$` `A$`. A sheet with no data rows is skipped.
                For x = 1 To exWbk.Sheets.Count
                    Dim SheetName As String = exWbk.Sheets(x).Name
                    Strsql = "SELECT * FROM `" & FileName & "`.`" & SheetName & "$` `" & SheetName & "$`"
                    dt = MySqlModule.RunSqlExcel(Strsql, FileName)

                    If dt.Rows.Count > 0 Then
                        Strsql = "SELECT * FROM tblRegistration_Students"
                        Dim c As DataTable = MyModule.RunSqlAccessR(Strsql, -10, 0)

                        Dim TheStrDate As String = (MyModule.GetDateTimeFromSQLServer()).ToString("yyyy/MM/dd")
                        ' The same header map as the own-school branch except for the
                        ' contact-phone column. DefaultTel therefore keeps its inserted default
                        ' here and is not converted to a code.
                        Dim ColNamesFormatDic As New Dictionary(Of String, String) From
                        {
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

                        ' Sheet rows are not matched against existing students. Each one produces
                        ' a new student row with AM 0, filled with the same placeholders as the
                        ' own-school insert.
                        For i = 0 To dt.Rows.Count - 1
                            ProgressBar2.Value += 1

                            Strsql = "INSERT INTO tblRegistration_Students (" &
                                        "AM," &
                                        "ID," &
                                        "Sex," &
                                        "LastName," &
                                        "FirstName," &
                                        "FatherName," &
                                        "MotherName," &
                                        "BirthPlace," &
                                        "DateOfBirth," &
                                        "Citizenship," &
                                        "ReligiousStatus," &
                                        "Refugee," &
                                        "RefFrom," &
                                        "RefID," &
                                        "StMobNo," &
                                        "stEmail," &
                                        "Nationality," &
                                        "OMP," &
                                        "HomeAddress," &
                                        "PostalCode," &
                                        "TownVillage," &
                                        "HomeLandLine," &
                                        "F_Profession," &
                                        "F_Education," &
                                        "F_Origin, " &
                                        "F_Origin_Town," &
                                        "F_WorkAddress," &
                                        "F_WorkPhone," &
                                        "F_Email," &
                                        "F_MobPhone," &
                                        "M_Profession," &
                                        "M_Education," &
                                        "M_Origin," &
                                        "M_Origin_Town," &
                                        "M_WorkAddress," &
                                        "M_WorkPhone," &
                                        "M_Email," &
                                        "M_MobPhone," &
                                        "NoOfChildren," &
                                        "NoOfMarriedChildren," &
                                        "DefaultTel," &
                                        "StudentWorks," &
                                        "StudentWorkInfo," &
                                        "PrivateLessons," &
                                        "HasHisOwnRoom," &
                                        "Exclude," &
                                        "FatherLastName," &
                                        "MotherLastName," &
                                        "Passport," &
                                        "GuardianName," &
                                        "GuardianLastName," &
                                        "LargeFamily," &
                                        "OriginatingSchool " &
                                        ",ArrivalYear," &
                                        "StayPermitNumber," &
                                        "LastNameRoman," &
                                        "FirstNameRoman," &
                                        "FatherCommunicationLanguage," &
                                        "MotherCommunicationLanguage," &
                                        "FatherRefugee," &
                                        "MotherRefugee," &
                                        "FatherHomeAddress," &
                                        "FatherTownVillage," &
                                        "FatherPostalCode," &
                                        "FatherHomePhone," &
                                        "MotherHomeAddress," &
                                        "MotherTownVillage," &
                                        "MotherPostalCode," &
                                        "MotherHomePhone," &
                                        "FatherLivingStatus," &
                                        "MotherLivingStatus," &
                                        "GuardianProperty," &
                                        "GuardianPhoneNumber" &
                                        ")  VALUES ('" & 0 & "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        TheStrDate & "','" &
                                        "','" &
                                        "','False','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" & 1 & "','" & 0 & "','" & 2 & "','False','" &
                                        "','False','True','False','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','" &
                                        "','False', '" &
                                        "' , " & 0 & ", '" &
                                        "', '" &
                                        "', '" &
                                        "', '" &
                                        "', '" &
                                        "', 'False', 'False', '" &
                                        "', '" &
                                        "', '" &
                                        "', '" &
                                        "', '" &
                                        "', '" &
                                        "', '" &
                                        "', '" &
                                        "', " & 1 & ", " & 1 & ", '" & "', '" &
                                        "')"
                            ' ID is passed where other calls pass -10, and is then used as the new
                            ' row's tblRegistration_StudentsID. The lookup below finds the
                            ' inserted row only if RunSqlAccessR leaves that key in ID.
                            RunSqlAccessR(Strsql, ID, 0)
                            Strsql = "SELECT * FROM tblRegistration_Students"
                            c = MyModule.RunSqlAccessR(Strsql, -10, 0)
                            ' The updates below target the row by tblRegistration_StudentsID
                            ' rather than AM, because every row from this branch shares AM 0.
                            Dim row() As DataRow = c.Select("tblRegistration_StudentsID = '" & ID & "'")

                            If row.Length > 0 Then
                                For k = 0 To dt.Columns.Count - 1
                                    Dim ColName As String = dt.Columns(k).ColumnName
                                    If ColNamesFormatDic.ContainsKey(ColName) Then
                                        Dim ColNameDB As String = ColNamesFormatDic(ColName)
                                        If Not row(0).Table.Columns.Contains(ColNameDB) Then Continue For
                                        Dim ValueExists As Boolean = False
                                        ValueExists = If(IsDBNull(dt.Rows.Item(i).Item(ColName)) = False AndAlso dt.Rows.Item(i).Item(ColName).ToString() <> "", True, False)
                                        If ValueExists = True Then
                                            ' Same rule as the own-school pass: only non-empty
                                            ' sheet values that differ from the placeholder are
                                            ' written, with birth dates reformatted and RefFrom
                                            ' also setting Refugee.
                                            If IsDBNull(row(0).Item(ColNameDB)) = True OrElse dt.Rows.Item(i).Item(ColName).ToString <> row(0).Item(ColNameDB) Then
                                                If ColNameDB = "DateOfBirth" Then
                                                    Strsql = "UPDATE tblRegistration_Students SET " & ColNameDB & "='" & CDate(dt.Rows.Item(i).Item(ColName)).ToString("yyyy/MM/dd") & "' WHERE tblRegistration_StudentsID = '" & ID & "'"

                                                ElseIf ColNameDB = "RefFrom" Then
                                                    Strsql = "UPDATE tblRegistration_Students SET Refugee ='" & If(dt.Rows.Item(i).Item(ColName).ToString() = "", "False", "True") & "' WHERE tblRegistration_StudentsID = '" & ID & "'"
                                                    RunSqlAccessR(Strsql, -10, 0)
                                                    Strsql = "UPDATE tblRegistration_Students SET " & ColNameDB & "='" & Replace(CStr(dt.Rows.Item(i).Item(ColName)), "'", "''") & "' WHERE tblRegistration_StudentsID = '" & ID & "'"
                                                Else
                                                    Strsql = "UPDATE tblRegistration_Students SET " & ColNameDB & "='" & Replace(CStr(dt.Rows.Item(i).Item(ColName)), "'", "''") & "' WHERE tblRegistration_StudentsID = '" & ID & "'"
                                                End If
                                                RunSqlAccessR(Strsql, -10, 0)
                                            End If
                                        End If
                                    End If
                                Next
                            End If

                        Next
                    End If
                Next


                ' Closes the interop Excel instance together with any other Excel process,
                ' ignoring failures.
                Try
                    Dim myProcesses() As Process = Process.GetProcessesByName("excel")
                    For Each myProcess As Process In myProcesses

                        myProcess.Kill()
                    Next
                Catch ex As Exception

                End Try


                ' Shown before the NULL-mobile cleanup that follows, just as in the own-school
                ' branch.
                MessageBox.Show("Η Ανάγνωση Δεδομένων ολοκληρώθηκε με επιτυχία.", "Ανάγνωση Δεδομένων", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                ' Repeats the NULL-to-empty cleanup of mobile numbers, which also covers the
                ' students this branch added.
                Strsql = "UPDATE tblRegistration_Students SET StMobNo = '' WHERE StMobNo IS NULL;"
                MyModule.RunSqlAccessR(Strsql, -10, 0)
                Strsql = "UPDATE tblRegistration_Students SET F_MobPhone = '' WHERE F_MobPhone IS NULL;"
                MyModule.RunSqlAccessR(Strsql, -10, 0)
                Strsql = "UPDATE tblRegistration_Students SET M_MobPhone = '' WHERE M_MobPhone IS NULL;"
                MyModule.RunSqlAccessR(Strsql, -10, 0)


            End If

        End If
        ' Reached after either or both branches finish, and also when neither flag is set. It
        ' resets the progress bar value, hides the bar and restores the cursor.
        ProgressBar2.Value = 0
        ProgressBar2.Visible = False
        Me.Cursor = Cursors.Default
    End Sub

End Class
