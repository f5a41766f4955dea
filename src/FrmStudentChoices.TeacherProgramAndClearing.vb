' Loads class-responsible teachers and a weekly teacher timetable into the SQL database, and
' handles the buttons that wipe data. The timetable load reads the first worksheet of Program.xlsx
' in the startup folder and empties TimeTable. It then inserts rows through RunSqlStudentChoices
' in multi-row INSERT batches and records in Settings.days8 the weekdays that have an eighth
' period. Each clear button asks for confirmation, deletes rows and resets identity seeds with
' DBCC CHECKIDENT; clearing users or the whole database recreates an Admin user, starts the
' executable again and ends the process. The Load and radio-button handlers adjust a setting and
' checkbox captions.
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class FrmStudentChoices
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the type 2 rows of tblExtraDuties from dtClasses: each class row with a non-null,
    ''' non-empty teacherid yields one approved row (dtApproved = 1) holding the teacher's name and
    ''' the class name.
    ''' </summary>
    Private Sub LoadTeachersYpeythinousIntoDatabaseFromAsc()
        'αντιγράφει στη βάση δεδομένων 
        'τους καθηγητές που είναι υπεύθυνοι για κάποια σταυριζόμενη τάξη από text αρχείο
        'πίνακας tblExtraDuties, dtType = 2 (υπεύθυνοι τάξης)
        'αντιγράφονται από τον industernames
        Dim sSql As String

        ' Only type 2 rows are removed first, so running this again replaces rather than
        ' duplicates them and leaves other duty types untouched.
        sSql = "DELETE FROM tblExtraDuties WHERE dtType = 2;"
        RunSqlStudentChoices(sSql, 0, 0)

        Dim classRow As Object

        For Each classRow In dtClasses.Rows
            ' The DBNull check comes first so the string comparison on the next line is only made
            ' on a real value.
            If Not IsDBNull(classRow("teacherid")) Then
                If classRow("teacherid") <> "" Then
                    Dim sTeacherId As String = classRow("teacherid")
                    ' Takes the first dtTeachers row whose "teacher id" matches; indexing (0)
                    ' throws if none matches, and that stops the loop after earlier inserts have
                    ' already run.
                    Dim sTeacherName As String = (From Teacher In dtTeachers Where Teacher.Field(Of String)("teacher id") = sTeacherId).Select(Function(Teacher) Teacher("name"))(0)
                    Dim sClassId As String = classRow("class id")
                    ' The class name is looked up again in dtClasses by "class id"; with duplicate
                    ' ids the first matching row's name is used.
                    Dim sClass As String = (From Classes In dtClasses Where Classes.Field(Of String)("class id") = sClassId).Select(Function(Classes) Classes("name"))(0)
                    ' Single quotes are doubled so names containing an apostrophe stay inside the
                    ' SQL string literal.
                    sSql = "INSERT INTO tblExtraDuties ( dtTeacherName, dtType, dtClass, dtApproved) " &
                        "SELECT '" & Replace(sTeacherName, "'", "''") & "', " & 2 & ", '" & Replace(sClass, "'", "''") & "', " & 1 & ";"
                    RunSqlStudentChoices(sSql, 0, 0)
                End If
            End If
        Next



    End Sub


    ''' <summary>
    ''' Expected layout: row 2 from column 4 holds period headers whose first character is the
    ''' period digit. Each teacher row gives the name in column 1 and a value per period cell. The
    ''' row below gives "text / text" per period cell.
    ''' </summary>
    Private Sub CmdLoadTeacherProgramFromExcel()
        pbcmdLoadTeacherProgramFromExcel.Value = 0
        'φορτώνει το πρόγραμμα καθηγητών από το excel αρχειο
        Dim dtTeacherNames As DataTable

        ' Only spreadsheet teachers whose trimmed name equals a Teachers.FullName get lessons
        ' inserted; others are skipped silently.
        Dim sSql As String = "Select FullName From Teachers;"
        dtTeacherNames = RunSqlStudentChoices(sSql, 0, 0)

        Dim objExcelApp As Excel.Application = Nothing
        Dim f As Excel.Workbook = Nothing
        Dim sheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim r As Excel.Range
        Dim intRowsCount As Integer
        Dim iDemeraArimos As Integer = 0

        Try
            objExcelApp = New Excel.Application

            ' The workbook path is fixed to the folder the executable starts from.
            f = objExcelApp.Workbooks.Open(Application.StartupPath & "\Program.xlsx")
            sheet = f.ActiveSheet
            ' Reassigning to Sheets(1) makes the result independent of whichever sheet was active
            ' when the file was saved.
            sheet = f.Sheets(1)

            r = sheet.UsedRange

            intRowsCount = r.Rows.Count
            ' TimeTable is emptied before any row is read, so a failure later leaves it partly
            ' filled until the error path runs.
            sSql = "DELETE FROM TimeTable;"
            RunSqlStudentChoices(sSql, 0, 0)

            ' After the delete, reseeding to 0 makes the next inserted row get identity 1.
            sSql = "DBCC CHECKIDENT(TimeTable, RESEED, 0);"
            RunSqlStudentChoices(sSql, 0, 0)


            pbcmdLoadTeacherProgramFromExcel.Maximum = intRowsCount

            ' Rows are appended as "(...), " to this prefix; a batch is sent every 1000 rows, the
            ' SQL Server limit for one VALUES list.
            sSql = "INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES "

            Dim myCount As Integer = 0

            ' Both values span all teachers: the flag notes that any header was period 8, the
            ' string collects day names separated by ";".
            Dim bHaveEighthPeriod As Boolean = False
            Dim sTeacher8Period As String = ""

            ' Rows 1 and 2 are headers; each teacher row also reads its detail text from row rCnt
            ' + 1.
            For rCnt = 3 To intRowsCount
                pbcmdLoadTeacherProgramFromExcel.Value = rCnt
                Dim sTeacherName As String = Trim(sheet.Cells(rCnt, 1).value)
                ' Rows whose column 3 is empty produce no lessons.
                If Not IsNothing(sheet.Cells(rCnt, 3).value) AndAlso Not sheet.Cells(rCnt, 3).value.ToString = "" Then
                    'αν ο καθηγητής βρέθηκε στη βάση, προστίθεται το μάθημα
                    Dim sFilter As String = "FullName = '" & Replace(sTeacherName, "'", "''") & "'"
                    ' The same quote doubling is needed in a DataTable.Select filter expression.
                    Dim foundRows() As DataRow = dtTeacherNames.Select(sFilter)
                    Dim Found As Boolean = (foundRows.Length > 0)
                    ' Reset for every teacher row and raised to 43 below once a period 8 header is
                    ' met, so the extra columns are read.
                    Dim iLastPeriod As Integer = 38 'η 9η περίοδος της Παρασκευής
                    Dim iKyriakou As Integer = 7 'επτάρα

                    If Found Then
                        Dim sDayName As String = Nothing
                        iDemeraArimos = 0
                        Dim cCnt As Integer = 4
                        Dim iLastPeriodNo As Integer = 0, iDayNo As Integer = 0
                        ' Columns are read until the bound, an empty header, or a header that does
                        ' not begin with a digit.
                        While cCnt <= iLastPeriod And Not IsNothing(sheet.Cells(2, cCnt).value) And IsNumeric(Strings.Left(sheet.Cells(2, cCnt).value, 1))
                            'μαζεύει τα μαθήματα που έχει κάθε νέος καθηγητής
                            Dim iThisPeriodNo As Integer
                            ' The first character is converted implicitly, e.g. a header "3η"
                            ' gives 3.
                            iThisPeriodNo = Strings.Left(sheet.Cells(2, cCnt).value, 1)
                            'αναγνωριστικό ημέρας. Κάθε φορά που ο αυξάνει (π.χ. ..3-1-2-2-3..) η ημέρα 
                            'αλλάζει οι δύο πρώτες μπορεί να είναι οι μεγαλύτερες από τις επόμενες αν αλλάξει θέση
                            'π.χ 2-3-1-2-2-3 ίδια μέρα
                            If iLastPeriodNo > iThisPeriodNo Then iDayNo = iDayNo + 1
                            ' Example: headers 1,2,...,7,1,2 keep iDayNo at 0 up to the 7, then
                            ' the drop from 7 to 1 makes it 1. The first column never advances the
                            ' day because iLastPeriodNo starts at 0.
                            iLastPeriodNo = iThisPeriodNo
                            If iThisPeriodNo = 8 Then
                                'αυτή η εξαίρεση για την 8η περίοδο
                                iKyriakou = 8
                                iLastPeriod = 43
                                bHaveEighthPeriod = True
                            End If
                            'απαιτεί να υπάρχουν μόνο 5 ημέρες
                            Select Case iDayNo
                                ' An iDayNo above 4 matches no case, so sDayName keeps the
                                ' previous day's name.
                                Case 0
                                    sDayName = "Δευτέρα"
                                Case 1
                                    sDayName = "Τρίτη"
                                Case 2
                                    sDayName = "Τετάρτη"
                                Case 3
                                    sDayName = "Πέμπτη"
                                Case 4
                                    sDayName = "Παρασκευή"
                            End Select
                            ' Example "A1 / Math": InStr gives 3, so sSubject is "A1 " (trailing
                            ' space kept) and sTmSynd is Right(9 - 3 - 2 = 4) = "Math". Without "
                            ' /", sSubject is "" and sTmSynd drops the first two characters.
                            Dim sSubject As String = Strings.Left(sheet.Cells(rCnt + 1, cCnt).value, InStr(sheet.Cells(rCnt + 1, cCnt).value, " /"))
                            Dim sTmSynd As String = Strings.Right(sheet.Cells(rCnt + 1, cCnt).value, IIf(Len(sheet.Cells(rCnt + 1, cCnt).value) - InStr(sheet.Cells(rCnt + 1, cCnt).value, " /") - 2 > 0, Len(sheet.Cells(rCnt + 1, cCnt).value) - InStr(sheet.Cells(rCnt + 1, cCnt).value, " /") - 2, 0))


                            ' Column order: Subject receives sTmSynd, TmSynd receives the
                            ' teacher-row cell, Room receives sSubject.
                            sSql = sSql & "('" & Replace(sTeacherName, "'", "''") & "', '" & sDayName & "', " & iThisPeriodNo & ", '" & Replace(sTmSynd, "'", "''") & "', '" _
                        & Replace(If(sheet.Cells(rCnt, cCnt).value = "---", "---", sheet.Cells(rCnt, cCnt).value), "'", "''") & "', '" & Replace(sSubject, "'", "''") & "'), "
                            myCount = myCount + 1
                            ' At 1000 rows the trailing ", " is cut, the batch runs, and the
                            ' prefix and counter restart.
                            If myCount = 1000 Then
                                sSql = Strings.Left(sSql, sSql.Length - 2)
                                sSql = sSql & ";"
                                RunSqlStudentChoices(sSql, 0, 0)

                                sSql = "INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES "
                                myCount = 0
                            End If
                            iDemeraArimos = iDemeraArimos + 1
                            cCnt = cCnt + 1
                            ' A day is recorded only if a period 8 cell has text after " /";
                            ' Contains keeps each day name once.
                            If iThisPeriodNo = 8 And sTmSynd <> "" Then
                                If Not sTeacher8Period.Contains(sDayName) Then sTeacher8Period = sTeacher8Period & sDayName & ";"
                            End If
                        End While

                    End If
                End If
            Next

            ' When myCount is 0 the string is only the trimmed prefix, so the check below skips
            ' running it.
            sSql = Strings.Left(sSql, sSql.Length - 2)
            sSql = sSql & ";"

            If myCount > 0 Then RunSqlStudentChoices(sSql, 0, 0)

            ' The trailing ";" is dropped, e.g. "Δευτέρα;Τρίτη;" becomes "Δευτέρα;Τρίτη"; with no
            ' period 8 lessons days8 keeps its old value.
            If bHaveEighthPeriod And sTeacher8Period.Length > 0 Then
                sTeacher8Period = Strings.Left(sTeacher8Period, sTeacher8Period.Length - 1)
                sSql = "UPDATE Settings SET days8 = '" & sTeacher8Period & "';"
                RunSqlStudentChoices(sSql, 0, 0)
            End If

        Catch ex As Exception
            ' On any error the user is told, RestoreBak is called and End stops the application.
            MsgBox(Err.Description, vbCritical, "Error: " & Err.Number)
            MsgBox("Παρουσιάστηκε κρίσιμο σφάλμα και η εφαρμογή θα τερματιστεί." & Chr(13) & Chr(10) & "" &
                   "Ξεκινήστε ξανά την εφαρμογή. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με τον υπεύθυνο του προγράμματος." &
                   Chr(13) & Chr(10) &
                   "Δεν έχουν γίνει αλλαγές στα δεδομένα",
                   vbCritical, "Κρίσιμο Σφάλμα")
            RestoreBak()
            End
        Finally
            ' COM references are released child first (sheet, workbook, Workbooks, application)
            ' and Excel is quit, so the Excel process can exit; GC.Collect finalises leftover
            ' wrappers.
            NAR(sheet)
            f.Close(False)
            NAR(f)
            objExcelApp.Workbooks.Close()
            NAR(objExcelApp.Workbooks)
            objExcelApp.Quit()
            NAR(objExcelApp)
            GC.Collect()
        End Try

    End Sub

    ''' <summary>
    ''' After confirmation all declared tests are removed and numbering restarts at 1.
    ''' </summary>
    Private Sub CmdDeleteTests_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDeleteTests.Click
        If MsgBox("Θέλετε σίγουρα να διαγράψετε όλα τα δηλωμένα διαγωνίσματα;", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Διαγραφή Διαγωνισμάτων") = MsgBoxResult.Yes Then
            Cursor = Cursors.WaitCursor
            Dim sSql As String = "DELETE FROM tblDeclareTest"
            RunSqlStudentChoices(sSql, 0, 0)

            sSql = "DBCC CHECKIDENT(tblDeclareTest, RESEED, 0);"
            RunSqlStudentChoices(sSql, 0, 0)

            Cursor = Cursors.Default
            MsgBox("Τα διαγωνίσματα έχουν διαγραφεί με επιτυχία.", vbInformation + vbOKOnly, "Διαγραφή Διαγωνισμάτων")

        End If
    End Sub

    ''' <summary>
    ''' Removes every user, restarts identity numbering and inserts a single Admin row
    ''' (userPrivilages 0, userApproved 1, empty xGUID) with a password produced by Encrypt, then
    ''' restarts the application.
    ''' </summary>
    Private Sub CmdDeleteUsers_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDeleteUsers.Click
        If MsgBox("Θέλετε σίγουρα να διαγράψετε όλους τους χρήστες;", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Διαγραφή Χρηστών") = MsgBoxResult.Yes Then
            Cursor = Cursors.WaitCursor
            Dim sSql As String = "DELETE FROM tblUsers"
            RunSqlStudentChoices(sSql, 0, 0)

            sSql = "DBCC CHECKIDENT(tblUsers, RESEED, 0);"
            RunSqlStudentChoices(sSql, 0, 0)

            sSql = "INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, userPrivilages, userApproved, xGUID" _
                    & ") VALUES ('" & "Admin" & "', '" & "Διαχεριστής" & "', '" & "Συστήματος" & "', '" & "00000" & "', '" & "Διαχειριστής" & "', '" & Encrypt("YOUR_ADMIN_PASSWORD", "YOUR_ADMIN_PASSWORD") & "', " & 0 &
                    ", " & 1 & ", '" & "');"
            RunSqlStudentChoices(sSql, 0, 0)
            Cursor = Cursors.Default
            MsgBox("Οι χρήστες έχουν διαγραφεί με επιτυχία." & Chr(13) & Chr(10) & "Η εφαρμογή θα να επανεκκινήσει.", vbInformation + vbOKOnly, "Διαγραφή Διαγωνισμάτων")
            ' A new instance is started before End stops this one, so the restarted program sees
            ' only the Admin user.
            Process.Start("Melvirel.exe")
            End
        End If
    End Sub

    ''' <summary>
    ''' The setting is written through RunSqlAccessR, unlike most statements here.
    ''' </summary>
    Private Sub FrmStudentChoices_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'ελέγχει αν δεν θεωρείται τρέχουσα χρονιά (melvirel προηγούμενης χρονιάς)
        'και γίνεται η ρύθμιση
        If Not ThisIsCurrentYear() Then
            Dim sSql As String = "UPDATE Settings SET ConsiderCurrentYear=0"
            RunSqlAccessR(sSql, -10, 0)

        End If

    End Sub

    ''' <summary>
    ''' Empties every base table listed in INFORMATION_SCHEMA and reseeds each, then recreates the
    ''' minimum rows: Admin user, one Settings row, period times and a credentials row.
    ''' </summary>
    Private Sub CmdClearAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClearAll.Click
        If MsgBox("Θέλετε σίγουρα να διαγράψετε όλα τα στοιχεία της βάσης δεδομένων;", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Καθαρισμός Βάσης δεδομένων") = MsgBoxResult.Yes Then
            Cursor = Cursors.WaitCursor
            Dim sSql As String = "Select TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE'"
            Dim dt As DataTable

            dt = RunSqlStudentChoices(sSql, 0, 0)

            If dt.Rows.Count <> 0 Then
                For Each R As DataRow In dt.Rows
                    sSql = "DELETE FROM " & R.Item("TABLE_NAME")
                    RunSqlStudentChoices(sSql, 0, 0)

                    sSql = "DBCC CHECKIDENT(" & R.Item("TABLE_NAME") & ", RESEED, 0);"
                    RunSqlStudentChoices(sSql, 0, 0)
                Next

            End If

            sSql = "INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, userPrivilages, userApproved, xGUID, Ver, TeMobile, userEmail, YPPANemail" _
                    & ") VALUES ('" & "Admin" & "', '" & "Διαχεριστής" & "', '" & "Συστήματος" & "', '" & "00000" & "', '" & "Διαχειριστής" & "', '" & Encrypt("YOUR_ADMIN_PASSWORD", "YOUR_ADMIN_PASSWORD") & "', " & 0 &
                    ", " & 1 & ", '" & "', 2, '" & "', '" & "', '" & "');"
            RunSqlStudentChoices(sSql, 0, 0)

            ' Settings is empty at this point, so the UPDATEs below, which have no WHERE clause,
            ' apply to this one new row.
            sSql = "INSERT INTO Settings (SchoolType) VALUES (3);"
            RunSqlStudentChoices(sSql, 0, 0)


            ' Seven "start-end" ranges separated by ";" for seven-period days; per8 holds eight
            ' for eight-period days.
            sSql = "UPDATE Settings SET per7 = '07:30-08:15;08:15-09:00;09:15-10:00;10:00-10:45;11:10-11:55;11:55-12:40;12:50-13:35';"
            RunSqlStudentChoices(sSql, 0, 0)

            sSql = "UPDATE Settings SET per8 = '07:30-08:10;08:10-08:50;09:05-09:45;09:45-10:25;10:45-11:25;11:25-12:05;12:15-12:55;12:55-13:35';"
            RunSqlStudentChoices(sSql, 0, 0)


            ' An empty days8 means no day has an eighth period; the Excel load writes the same
            ' ";"-separated format.
            sSql = "UPDATE Settings SET days8 = '';"
            RunSqlStudentChoices(sSql, 0, 0)

            ' CredentialsID goes to RunSqlAccessR and is then used in the WHERE of the UPDATE
            ' below, which therefore needs that call to fill it with the new row's id.
            Dim CredentialsID As Integer
            sSql = "INSERT INTO tblCredentials (enc_key) VALUES ('')"
            RunSqlAccessR(sSql, CredentialsID, 0)

            ' A new GUID is the key for every credential field below and is also stored as
            ' enc_key.
            My.Settings.xGUID = System.Guid.NewGuid().ToString()
            ' Server values are decrypted with the fixed key and re-encrypted with the new GUID;
            ' sPath holds the decrypted ServerPassword and is written back to ServerPassword.
            Dim sPath As String = Decrypt(My.Settings.ServerPassword, "ENCRYPTION_KEY_PLACEHOLDER")
            Dim sUserName As String = Decrypt(My.Settings.ServerUserName, "ENCRYPTION_KEY_PLACEHOLDER")
            Dim sServerPath As String = Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
            ' UserID and Password are encrypted with the same GUID; the two remote fields receive
            ' encrypted literal strings.
            sSql = "UPDATE tblCredentials SET enc_key = '" & My.Settings.xGUID &
                    "', sqllogin= '" & Encrypt(UserID, My.Settings.xGUID) &
                    "', sqlpassword ='" & Encrypt(Password, My.Settings.xGUID) &
                    "', ServerPath ='" & Encrypt(sServerPath, My.Settings.xGUID) &
                    "', ServerUsername ='" & Encrypt(sUserName, My.Settings.xGUID) &
                    "', ServerPassword ='" & Encrypt(sPath, My.Settings.xGUID) &
                    "', RemoteServerSqlLogin ='" & Encrypt("RemoteLogin", My.Settings.xGUID) &
                    "', RemoteServerSqlPassword ='" & Encrypt("RemotePassword", My.Settings.xGUID) &
                    "' WHERE CredentialsID = " & CredentialsID
            RunSqlAccessR(sSql, -10, 0)


            Cursor = Cursors.Default

            MsgBox("Τα στοιχεία της βάσης δεδομένων έχουν διαγραφεί με επιτυχία." & Chr(13) & Chr(10) & "Η εφαρμογή θα να επανεκκινήσει.", vbInformation + vbOKOnly, "Καθαρισμός Βάσης δεδομένων")
            ' Restarts the executable so it starts from the freshly seeded database.
            Process.Start("Melvirel.exe")
            End
        End If


    End Sub

    ''' <summary>
    ''' Deletes every activity and restarts numbering, then calls CopyTableActivities_ on the
    ''' emptied table.
    ''' </summary>
    Private Sub CmdDeleteAllActivities_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDeleteAllActivities.Click
        If MsgBox("Θέλετε σίγουρα να διαγράψετε όλες τις δραστηριότητες;", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Διαγραφή Δραστηριοτήτων") = MsgBoxResult.Yes Then
            Dim sSql As String = "DELETE FROM Activities;"

            RunSqlStudentChoices(sSql, 0, 0)

            sSql = "DBCC CHECKIDENT(Activities, RESEED, 0);"
            RunSqlStudentChoices(sSql, 0, 0)
            CopyTableActivities_()
            MsgBox("Οι δραστηριότητες έχουν διαγραφεί με επιτυχία.", vbInformation + vbOKOnly, "Διαγραφή Δραστηριοτήτων")

        End If
    End Sub

    ''' <summary>
    ''' When rbAsc is checked the timetable checkbox is cleared and hidden and its caption is
    ''' appended to chkTeacherNames after " / ". Unchecking cuts the caption at the first " / ", so
    ''' it expects that suffix to be present.
    ''' </summary>
    Private Sub RbAsc_CheckedChanged(sender As Object, e As EventArgs) Handles rbAsc.CheckedChanged
        chkTeacherTimeTable.Checked = Not (rbAsc.Checked)
        chkTeacherTimeTable.Visible = Not (rbAsc.Checked)
        If rbAsc.Checked Then
            chkTeacherNames.Text &= " / " & chkTeacherTimeTable.Text
        Else
            chkTeacherNames.Text = Strings.Left(chkTeacherNames.Text, chkTeacherNames.Text.IndexOf(" / "))
        End If
    End Sub

End Class
