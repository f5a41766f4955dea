Imports Microsoft.Office.Interop

''' <summary>
''' Lists student and teacher mobile numbers for editing. Each accepted cell edit is written to the
''' database immediately.
''' </summary>
Public Class frmEditPhoneNumbers
    Dim ListOfTelephones As List(Of String)
    ''' <summary>
    ''' Which numbers the report covers: 0 all, 1 student, 2 father, 3 mother, 4 teacher.
    ''' </summary>
    Dim PrintPhoneReportFor As Integer
    ''' <summary>
    ''' PageNo and LastRec1 carry the printing position from one PrintPage call to the next.
    ''' </summary>
    Dim PageNo As Integer = 1, LastRec1 As Integer = 0

#Region "προεόδια φόρτωσης δεομένων Excel"
    Private Sub CmdLoadFromExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoadFromExcel.Click
        'Κουμπί ενέργειας: Εισαγωγή Τηλεφώνων από εξωτερικό αρχείο excel
        'Ο χρήστης επιλέγει αρχείο excel εκτός του προγράμματος με βάση το πρότυπο και 
        'το καταχωρεί στα τηλέφωνα μαθητών, καθηγητών κλπ χρηστών. Εάν δεν υπάρχει χρήστης στο πρότυπο, 
        'τότε η αντίστοιχη γραμμή αγνοείται.
        'ΔΕν καλωντε η μέθοδος γιατί ισως να χρησιμοποιηθεί για εισαγωγή τηλεφώνων από excel
        Call frmRegistration_RegisterStudent.LoadExistingData(True, False)
    End Sub
    ''' <summary>
    ''' Column titles pass unchecked. Any other value must be exactly 8 characters with 9 as the
    ''' first one, so a 9 or 10 character number fails here.
    ''' </summary>
    Private Function ValidatePhoneNumber(ByVal MobilePhone As String) As Boolean
        Dim WorkNumber = 0
        If Not IsDBNull(MobilePhone) Then
            If Not (MobilePhone = "StudentPhone" Or MobilePhone = "FatherPhone" Or MobilePhone = "MotherPhone" Or MobilePhone = "TeacherPhone") Then
                'Εάν αυτό που έρχεται είναι ο τίτλος της στήλης, δε χρειάζεται έλεγχο
                'Οι επόμενοι δύο έλεγχοι αφορούν στην μορφή τηλεφώνου (μήκος 8 με πρώτο ψηφίο 9)
                If Not MobilePhone.Length = 8 Then
                    Return False
                Else
                    WorkNumber = CInt(Microsoft.VisualBasic.Left(MobilePhone, 1))
                    If WorkNumber <> 9 Then
                        Return False
                    End If
                End If
            End If
        End If
        Return True
    End Function

    Private Sub LoadMobilePhones()
        Dim sql As String
        Dim dtPhones As DataTable

        Dim strPath As String = Application.StartupPath
        Dim xlApp As New Excel.Application
        Dim xlWorkBook As Excel.Workbook
        Dim xlWorkSheet As Excel.Worksheet

        ' The file must be MobilePhones.xlsx in the application's startup folder, and its sheet
        ' must be named MobilePhones, the sheet the query reads.
        xlWorkBook = xlApp.Workbooks.Open(strPath + "\MobilePhones.xlsx")
        xlWorkSheet = Nothing
        'Αναζητά το φύλλοστο βιβλίο με το όνομα MobilePhones για να ανοίξει
        Dim NameToSearch = "MobilePhones"
        Dim I As Integer

        Dim xlRange As Excel.Range
        Dim ColumnsCount As Integer

        For I = 1 To xlWorkBook.Sheets.Count
            If xlWorkBook.Sheets(I).Name = NameToSearch Then
                xlWorkSheet = CType(xlWorkBook.Sheets(I), Excel.Worksheet)
            End If
        Next

        If IsNothing(xlWorkSheet) Then
            xlWorkBook.Close(False)
            xlApp.Quit()
            'Δε βρήκε το φύλλο, άρα το αρχείο δεν είναι ολοκληρωμένο
            'Ο χρήστης ειδοποιείται και η εφαρμογή τερματίζει
            MsgBox("Δεν βρέθηκε το φύλλο """ + NameToSearch + """ στο αρχείο MobilePhones.xlsx. Η εφαρμογή θα τερματιστεί.", MsgBoxStyle.Critical, "Κρίσιμο σφάλμα")
            End
        End If

        xlRange = CType(xlWorkSheet.UsedRange, Excel.Range)
        ColumnsCount = xlRange.Columns.Count
        xlWorkBook.Close(False)
        xlApp.Quit()
        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlRange)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlWorkSheet)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlWorkBook)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlApp)

        ' F1 to F6 are positional, so the sheet's columns must appear in this order.
        sql = "SELECT F1 AS AM, F2 AS StudentPhone, F3 AS FatherPhone, F4 AS MotherPhone, F5 AS TeacherPhone, F6 AS PreferredPhone FROM [MobilePhones$]"
        'Το Query που χρησιμοποιείται είναι για provider "Microsoft.ACE.OLEDB.4.0"

        dtPhones = CType(RunSqlExcelMP(sql), DataTable)

        'Δημιουργεί ένα πίνακα με τα τηλέφωνα. Εάν υπάρχουν σφάλματα τα αποεί τα λάθη και ερωτά τον χρήστη να αποφασίσει εάν θα κρατήσει
        Dim ListOfIncorrectData As DataRow() = Nothing
        Dim IncorrectDataFound As Boolean = False
        Dim Correct As Boolean, StudentPhoneOK As Boolean, FatherPhoneOK As Boolean, MotherPhoneOK As Boolean, TeacherPhoneOK As Boolean
        For Each rowPhone As DataRow In dtPhones.Rows
            Correct = True
            ' IsDBNull is tested first with OrElse so ValidatePhoneNumber never receives a DBNull;
            ' an empty cell counts as valid.
            StudentPhoneOK = IsDBNull(rowPhone("StudentPhone")) OrElse ValidatePhoneNumber(rowPhone("StudentPhone"))
            FatherPhoneOK = IsDBNull(rowPhone("FatherPhone")) OrElse ValidatePhoneNumber(rowPhone("FatherPhone"))
            MotherPhoneOK = IsDBNull(rowPhone("MotherPhone")) OrElse ValidatePhoneNumber(rowPhone("MotherPhone"))
            TeacherPhoneOK = IsDBNull(rowPhone("TeacherPhone")) OrElse ValidatePhoneNumber(rowPhone("TeacherPhone"))
            If Not (StudentPhoneOK And FatherPhoneOK And MotherPhoneOK And TeacherPhoneOK) Then
                'Εάν κάποιο από τα τηλέφωνα είναι λάθος
                Correct = False
            End If

            ' A row is incorrect when all four numbers are empty, even if its preference is valid.
            If IsDBNull(rowPhone("StudentPhone")) And IsDBNull(rowPhone("FatherPhone")) And IsDBNull(rowPhone("MotherPhone")) And IsDBNull(rowPhone("TeacherPhone")) Then
                'Εάν δεν είναι δυνατόν ΟΛΑ τα τηλέφωνα να είναι κενά
                Correct = False
            End If

            ' The preference must be present and either have a Val from 1 to 5 or be the header
            ' text itself. And binds tighter than Or, so the range test is evaluated as one unit.
            ' Val reads leading digits, so "3x" counts as 3.
            If Not (Not IsDBNull(rowPhone("PreferredPhone")) AndAlso (Val(rowPhone("PreferredPhone")) >= 1 And Val(rowPhone("PreferredPhone")) <= 5 Or rowPhone("PreferredPhone") = "PreferredPhone")) Then
                Correct = False
            End If

            If Not Correct Then
                'Εάν δεν είναι δυνατόν ΟΛΑ τα τηλέφωνα να είναι κενά
                If IsNothing(ListOfIncorrectData) Then
                    ' The array grows by one slot per incorrect row. ReDim Preserve with the
                    ' current Count as upper bound gives Count + 1 slots, and the new last slot
                    ' takes the row.
                    ReDim ListOfIncorrectData(0)
                Else
                    ReDim Preserve ListOfIncorrectData(ListOfIncorrectData.Count)
                End If
                ListOfIncorrectData(ListOfIncorrectData.Count - 1) = rowPhone
            End If
            If Not Correct Then IncorrectDataFound = True
        Next


        ' The header row comes through as a data row, hence the F1..F6 aliases and the checks for
        ' the column titles. A count above 1 therefore means at least one real number besides the
        ' header.
        Dim ContainsAStudentPhone As Boolean = dtPhones.Select("StudentPhone Not Is Null").Count > 1
        Dim ContainsAFatherPhone As Boolean = dtPhones.Select("FatherPhone Not Is Null").Count > 1
        Dim ContainsAMotherPhone As Boolean = dtPhones.Select("MotherPhone Not Is Null").Count > 1
        Dim ContainsAStudentOrParentPhone As Boolean = ContainsAStudentPhone Or ContainsAFatherPhone Or ContainsAMotherPhone
        Dim ContainsATeacherPhone As Boolean = dtPhones.Select("TeacherPhone Not Is Null").Count > 1
        ' This check runs before anything is deleted, so a file lacking student or parent numbers,
        ' or teacher numbers, leaves the stored numbers untouched.
        If Not (ContainsAStudentOrParentPhone And ContainsATeacherPhone) Then
            MsgBox("Πρέπει να υπάρχει τουλάχιστον ένα τηλέφωνο μαθητή και ένα τηλέφωνο καθηγητή. Η διαδικασία φόρτωσης των δεδομένων θα ακυρωθεί.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Ακύρωση")
            Exit Sub
        End If

        If IncorrectDataFound Then
            'Πρέπει να ειδοποιηθεί ο χρήστης ότι υπάρχουν λάθη και να τον ρωτήσει αν θέλει να προχωρήσει ή να ακυρώσει
            Dim msg = ""
            Dim ShownCount = 0
            ' Rows are removed from dtPhones while looping over the separate ListOfIncorrectData
            ' array, so the table is not being enumerated during removal.
            For Each rowData As DataRow In ListOfIncorrectData
                If ShownCount < 10 Then
                    msg += rowData("AM") & vbNewLine
                    ShownCount += 1
                End If
                'Αφαιρείται από το πίνακα
                dtPhones.Rows.Remove(rowData)
            Next

            'Εφόσον αφαιρέθηκαν οι λανθασμένες γραμμές πρέπει να γίνει επανέλεγχος
            'αν οι επιλογές ισχύουν (υπάρχει κενό τηλέφωνο μαθητή και καθητγητή)
            ContainsAStudentPhone = dtPhones.Select("StudentPhone Not Is Null").Count > 1
            ' Removing the incorrect rows can leave a column with only its header, so the same
            ' test is repeated on the reduced table.
            ContainsAFatherPhone = dtPhones.Select("FatherPhone Not Is Null").Count > 1
            ContainsAMotherPhone = dtPhones.Select("MotherPhone Not Is Null").Count > 1
            ContainsAStudentOrParentPhone = ContainsAStudentPhone Or ContainsAFatherPhone Or ContainsAMotherPhone
            ContainsATeacherPhone = dtPhones.Select("TeacherPhone Not Is Null").Count > 1
            If Not (ContainsAStudentOrParentPhone And ContainsATeacherPhone) Then
                MsgBox("Πρέπει να υπάρχει τουλάχιστον ένα τηλέφωνο μαθητή και ένα τηλέφωνο καθηγητή. Η διαδικασία φόρτωσης των δεδομένων θα ακυρωθεί.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Ακύρωση")
                Exit Sub
            End If

            If ListOfIncorrectData.Count > 10 Then
                msg = "Υπάρχουν " & ListOfIncorrectData.Count & " καταχωρήσεις που έχουν λάθη και έχουν αφαιρεθεί με τις πρώτες 10 να εμφανίζονται παρακάτω." + vbNewLine + msg + "Θέλετε να συνεχίσετε με τη φόρτωση των δεδομένων;"
            Else
                msg = "Υπάρχουν " & ListOfIncorrectData.Count & " καταχωρήσεις που έχουν λάθη και έχουν αφαιρεθεί και εμφανίζονται παρακάτω." + vbNewLine + msg + "Θέλετε να συνεχίσετε με τη φόρτωση των δεδομένων;"
            End If

            If MsgBox(msg, vbYesNo + vbCritical, "Λάθος Καταχωρήσεις") = vbNo Then
                MsgBox("Η διαδικασία φόρτωσης των δεδομένων ακυρώθηκε.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Ακύρωση")
                Exit Sub
            End If
        End If

        'Προχωρά γιατί δεν υπάρχουν ή δε χρειάζεται να προχωρήσει με αυτά που είναι σωστά

        If dtPhones.Rows.Count > 0 Then
            'Εάν υπάρχουν τηλέφωνα που θα αντικαταστήσουν τα ήδη υπάρχοντα
            If MsgBox("Καταχωρείτε νέα τηλέφωνα." + vbNewLine + vbNewLine +
                      "Η ενέργεια αυτή θα διαγράψει όλα τα τηλέφωνα που έχετε ήδη καταχωρημένα." + vbNewLine + vbNewLine +
                      "Σίγουρα θέλετε να προχωρήσετε με αντικατάσταση των τηλεφώνων;",
                      MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Προειδοποίηση") = MsgBoxResult.Yes Then
                'Διαγραφή όλων των προηγουμένων τηλεφώνων
                sql = "DELETE FROM tblTelephones"
                ' Stored numbers are removed only after the user confirms. From here on the table
                ' holds only what this file supplies.
                Call RunSqlAccessR(sql, -10, 0)
                ' DBCC CHECKIDENT with RESEED 0 makes the next identity value 1 on the emptied
                ' table.
                sql = "DBCC CHECKIDENT(tblTelephones, RESEED, 0);"
                Call RunSqlAccessR(sql, -10, 0)

                ' SQL Server accepts at most 1000 rows in one INSERT ... VALUES list, so the
                ' statement is run and restarted every 1000 rows.
                Dim counter As Integer = 0   'Μετρητής για τις εγγραφές που έχουν κατασκευαστεί. Υποτίθεται ότι η insert διαμορφώνεται σε τύπο string και όταν
                'ο μετρητής φτάσει το 1000, καθαρίζει και ξαναρχίζει. Μετά το πέρας της εισαγωγής εκτελούνται οι υπόλοιποι που έμειναν
                '
                sql = "INSERT INTO tblTelephones ( AM, StudentPhone, FatherPhone, MotherPhone, TeacherPhone, PreferredPhone) VALUES "
                For Each rowPhone As DataRow In dtPhones.Rows
                    If Not IsDBNull(rowPhone("AM")) Then
                        Dim AM As Integer = Val(rowPhone("AM"))
                        ' A non-numeric AM, such as a column title, gives Val 0 and the row is
                        ' skipped. Only rows with a non-empty AM whose Val is not 0 are inserted.
                        If rowPhone("AM") <> "" And AM <> 0 Then
                            Dim StudentPhone As String = If(IsDBNull(rowPhone("StudentPhone")), "", rowPhone("StudentPhone").ToString())
                            ' Numbers longer than 10 characters or with no leading numeric value
                            ' are stored as empty. The header texts become empty this way too.
                            If StudentPhone.Length > 10 Or Val(StudentPhone) = 0 Then StudentPhone = ""
                            Dim FatherPhone As String = If(IsDBNull(rowPhone("FatherPhone")), "", rowPhone("FatherPhone").ToString())
                            If FatherPhone.Length > 10 Or Val(FatherPhone) = 0 Then FatherPhone = ""
                            Dim MotherPhone As String = If(IsDBNull(rowPhone("MotherPhone")), "", rowPhone("MotherPhone").ToString())
                            If MotherPhone.Length > 10 Or Val(MotherPhone) = 0 Then MotherPhone = ""
                            Dim TeacherPhone As String = If(IsDBNull(rowPhone("TeacherPhone")), "", rowPhone("TeacherPhone").ToString())
                            If TeacherPhone.Length > 10 Or Val(TeacherPhone) = 0 Then TeacherPhone = ""
                            Dim PreferredPhone = 0
                            ' A row with a teacher number always gets preference 4, whatever the
                            ' file says. Otherwise an empty preference defaults to 2.
                            If TeacherPhone <> "" Then
                                PreferredPhone = 4
                            Else
                                PreferredPhone = Val(If(IsDBNull(rowPhone("PreferredPhone")), 2, rowPhone("PreferredPhone").ToString()))
                            End If

                            ' Rows left with no number at all are not inserted, which also
                            ' guarantees that the fallback loop below finds a number.
                            If StudentPhone <> "" Or FatherPhone <> "" Or MotherPhone <> "" Or TeacherPhone <> "" Then
                                ' The loop ends because at least one number is present, and a
                                ' teacher number has already fixed the preference at 4. Remaining
                                ' rows have a preference from 1 to 5, checked above. Fallbacks are
                                ' 1 to 2, 2 to 3, 3 to 2 if there is a father number else to 1,
                                ' and 4 and 5 to 2. For example, preference 5 with only a mother
                                ' number goes 5, 2, 3 and stops at 3.
                                Dim Found = False
                                'Δημιουργία της εντολής εισαγωγής σε SMS Groups
                                While Not Found
                                    'Αρχίζει από το ιδανικό
                                    Select Case PreferredPhone
                                        Case 1
                                            If StudentPhone <> "" Then
                                                Found = True
                                            End If
                                        Case 2
                                            If FatherPhone <> "" Then
                                                Found = True
                                            End If
                                        Case 3
                                            If MotherPhone <> "" Then
                                                Found = True
                                            End If
                                        Case 4
                                            If TeacherPhone <> "" Then
                                                Found = True
                                            End If
                                        Case 5
                                            If FatherPhone <> "" And MotherPhone <> "" Then
                                                Found = True
                                            End If
                                    End Select

                                    If Not Found Then
                                        'Αν το ιδανικό δεν ικανοποιεί τις απαιτήσεις τότε
                                        '    επιλέγγει το ημανικό με πρώτη προτεραιότητα το τηλέφωνο πατέρα. Εάν αυτός δεν έχει τηλέφωνο
                                        '    τότε επιλέγεται το τηλέφωνο μητέρας χωρίς άλλη αναζήτηση (π.χ. Yπάρχει τηλέφωνο καθηγητή, αλλά ιδανικό είναι μητέρα
                                        '    και επιπλέον τη δεύτερο επιλογή πατέρα δεν έχει τηλέφωνο. Το σύστημα επιλέγει το τηλέφωνο του καθηγητή)
                                        Select Case PreferredPhone
                                            Case 1
                                                PreferredPhone = 2
                                            Case 2
                                                PreferredPhone = 3
                                            Case 3
                                                If FatherPhone <> "" Then
                                                    PreferredPhone = 2
                                                Else
                                                    PreferredPhone = 1
                                                End If
                                            Case 4
                                                PreferredPhone = 2
                                            Case 5
                                                PreferredPhone = 2
                                        End Select
                                        'Δε βρέθηκε το προτεινόμενο αλλά προχωρά να βρει άλλα
                                    End If
                                End While

                                'Προχωρά στη δημιουργία νέων διαταγών
                                sql = sql + "('" & Replace(CStr(rowPhone("AM")), "'", "''") & "','" & Replace(StudentPhone, "'", "''") & "','" & Replace(FatherPhone, "'", "''") & "','" & Replace(MotherPhone, "'", "''") & "','" & Replace(TeacherPhone, "'", "''") & "'," & PreferredPhone & "), "
                                counter += 1
                                If counter = 1000 Then
                                    ' Drops the trailing ", " (2 characters) left by the last row
                                    ' before adding ";".
                                    sql = Microsoft.VisualBasic.Left(sql, sql.Length - 2)
                                    sql += ";"
                                    Call RunSqlAccessR(sql, -10, 0)
                                    sql = "INSERT INTO tblTelephones ( AM, StudentPhone, FatherPhone, MotherPhone, TeacherPhone, PreferredPhone) VALUES "
                                    counter = 0
                                End If
                            End If
                        End If
                    End If

                Next

                sql = Microsoft.VisualBasic.Left(sql, sql.Length - 2)
                sql += ";"
                ' With counter 0 the remaining text is only the INSERT prefix, which is not run.
                ' This covers both an import with no valid rows and a row count that is an exact
                ' multiple of 1000.
                If counter > 0 Then
                    Call RunSqlAccessR(sql, -10, 0)
                End If

                'Διαγραφή όλων των προηγουμένων εντολών
                sql = "DELETE FROM tblSMSGroups"
                ' tblSMSGroups is emptied and reseeded the same way, after the new numbers are in.
                Call RunSqlAccessR(sql, -10, 0)
                sql = "DBCC CHECKIDENT(tblSMSGroups, RESEED, 0);"
                Call RunSqlAccessR(sql, -10, 0)
            End If
        End If
        ' Shown whether or not the replacement was confirmed.
        MsgBox("Η φόρτωση των τηλεφώνων ολοκληρώθηκε.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Φόρτωση Τηλεφώνων")

    End Sub

#End Region

#Region "Έναρξη και Κλείσιμο Φόρμας"
    Private Sub FrmEditPhoneNumbers_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        cmdLoadFromExcel.Focus()
    End Sub
    Private Sub FrmEditPhoneNumbers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Κατά το άνοιγμα της φόρμας πρέπει να γίνουν να συπληρωθούν οι σύγχρονες τιμές
        Call LoadDgvPhones()

    End Sub
#End Region

#Region "Συνάρτηση φόρτωσης Τηλεφάνων"
    Private Sub LoadDgvPhones()
        Dim sql As String
        Dim dt As DataTable

        'Χρήστες
        sql = "Select tblRegistration_StudentsID AS ID, 0 AS isTeacher, CONCAT(Class, ' ', Students.AM, ' ', Students.LastName, ' ', Students.FirstName)" +
            " AS [Μαθητής/Καθηγητής], StMobNo AS [Τηλέφωνο Μαθητή], F_MobPhone AS [Τηλέφωνο Πατέρα], M_MobPhone AS [Τηλέφωνο Μητέρας], '' AS [Τηλέφωνο Καθηγητή], DefaultTel AS [Προεπιλεγμένο Τηλέφωνο]" +
            " From tblRegistration_Students JOIN Students on tblRegistration_Students.AM=Students.AM" +
            " WHERE DefaultTel<>0" +
            " UNION" +
            " Select UsersID AS ID, 1 AS isTeacher, PMP + ' ' + FullName AS [Μαθητής/Καθηγητής], '' AS [Τηλέφωνο Μαθητή], '' AS [Τηλέφωνο Πατέρα], '' AS [Τηλέφωνο Μητέρας], TeMobile AS [Τηλέφωνο Καθηγητή], 4 AS [Προεπιλεγμένο Τηλέφωνο]" +
            " From tblUsers JOIN Teachers on tblUsers.userPMP=Teachers.PMP" +
            " WHERE TeMobile<>''" +
            " ORDER BY [Μαθητής/Καθηγητής]"

        ' Students with DefaultTel 0 are left out, which is how the Delete button hides a student.
        ' Teachers appear only with a non-empty TeMobile and always show preference 4. ID is
        ' either the student registration ID or the user ID, so isTeacher decides which table a
        ' row belongs to.
        dt = CType(RunSqlAccessR(sql, -10, 0), DataTable)
        dgvPhones.DataSource = dt
        ' Other handlers read cells by these column aliases, so renaming an alias in the query
        ' breaks them.
        dgvPhones.Columns.Item("ID").Visible = False
        dgvPhones.Columns.Item("isTeacher").Visible = False
        dgvPhones.Columns.Item("Μαθητής/Καθηγητής").ReadOnly = True
        dgvPhones.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

    End Sub
    Private Sub TxtSearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        'Αυτή η συνάρτηση ξαναγεμίζει το DGV με τα τηλέφωνα ανάλογα με την αναζήτηση που έχει κάνει ο χειριστής
        Dim sql As String, dt As DataTable
        Dim t As String = txtSearch.Text
        ' Single quotes are stripped from the search text before it goes into the LIKE patterns.
        t = Replace(t, "'", "")
        ' Must return the same columns and aliases as LoadDgvPhones. An empty box lists the same
        ' rows, because LIKE '%%' matches any non-null value such as AM.
        sql = "Select tblRegistration_StudentsID AS ID, 0 AS isTeacher, CONCAT(Class, ' ', Students.AM, ' ', Students.LastName, ' ', Students.FirstName)" +
            " AS [Μαθητής/Καθηγητής], StMobNo AS [Τηλέφωνο Μαθητή], F_MobPhone AS [Τηλέφωνο Πατέρα], M_MobPhone AS [Τηλέφωνο Μητέρας], '' AS [Τηλέφωνο Καθηγητή], DefaultTel AS [Προεπιλεγμένο Τηλέφωνο] " +
            " From tblRegistration_Students JOIN Students on tblRegistration_Students.AM=Students.AM" +
            " WHERE DefaultTel<>0 AND (" +
                    "Students.AM Like '%" + t + "%'" +
                    " OR Students.LastName Like '%" + t + "%'" +
                    " OR Students.FirstName Like '%" + t + "%'" +
                    " OR StMobNo Like '%" + t + "%'" +
                    " OR F_MobPhone Like '%" + t + "%'" +
                    " OR M_MobPhone Like '%" + t + "%'" +
                    " OR CONCAT(Class, ' ', Students.AM, ' ', Students.LastName, ' ', Students.FirstName) Like '%" + t + "%'" +
                ")" +
            " UNION " +
            " Select UsersID AS ID, 1 AS isTeacher, PMP + ' ' + FullName AS [Μαθητής/Καθηγητής], '' AS [Τηλέφωνο Μαθητή], '' AS [Τηλέφωνο Πατέρα], '' AS [Τηλέφωνο Μητέρας], TeMobile AS [Τηλέφωνο Καθηγητή], 4 AS [Προεπιλεγμένο Τηλέφωνο]" +
            " From tblUsers JOIN " +
            " Teachers on tblUsers.userPMP=Teachers.PMP" +
            " WHERE TeMobile<>'' AND (" +
                    "PMP Like '%" + t + "%'" +
                    " OR FullName Like '%" + t + "%'" +
                    " OR TeMobile Like '%" + t + "%' " +
                ")" +
            " ORDER BY [Μαθητής/Καθηγητής]"

        dt = CType(RunSqlAccessR(sql, -10, 0), DataTable)
        dgvPhones.DataSource = dt
        dgvPhones.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

    End Sub
    Private Sub DgvPhones_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPhones.CellValueChanged
        'Κάθε φορά που γίνεται update στο DGV, το παρόν κατηχωρείται στη βάση δεόμενων και 
        '    αντικαθιστά την πρότερη κατάσταση. Εάν το DefaultTel δεν αντιστοιχεί στο είδος του χρήστη (μαθητής - καθηγητής), τότε 
        '    αυτή η ρύθμιση απαγορεύεται ο χρήστης πρέπει να την αλλάξει
        'Παρακάτω έρχονται τα τηλέφωνα. Αν είναι κενά (DBNull) παίρνουν τιμή Nothing
        Dim AM As Integer = CType(dgvPhones.CurrentRow.Cells("ID").Value, Integer)
        Dim StudentPhone As String = If(IsDBNull(dgvPhones.CurrentRow.Cells("Τηλέφωνο Μαθητή").Value), Nothing, dgvPhones.CurrentRow.Cells("Τηλέφωνο Μαθητή").Value)
        Dim FatherPhone As String = If(IsDBNull(dgvPhones.CurrentRow.Cells("Τηλέφωνο Πατέρα").Value), Nothing, dgvPhones.CurrentRow.Cells("Τηλέφωνο Πατέρα").Value)
        Dim MotherPhone As String = If(IsDBNull(dgvPhones.CurrentRow.Cells("Τηλέφωνο Μητέρας").Value), Nothing, dgvPhones.CurrentRow.Cells("Τηλέφωνο Μητέρας").Value)
        Dim TeacherPhone As String = If(IsDBNull(dgvPhones.CurrentRow.Cells("Τηλέφωνο Καθηγητή").Value), Nothing, dgvPhones.CurrentRow.Cells("Τηλέφωνο Καθηγητή").Value)
        Dim PreferredPhone As String = If(IsDBNull(dgvPhones.CurrentRow.Cells("Προεπιλεγμένο Τηλέφωνο").Value), Nothing, dgvPhones.CurrentRow.Cells("Προεπιλεγμένο Τηλέφωνο").Value)
        Dim isTeacher As Boolean = dgvPhones.CurrentRow.Cells("isTeacher").Value
        'Παρακάτω το PMP θα πρέπει να πάρει το χαρακτήρα (απαιτούνται ειδικές διεργασίες μέχρι να βρεθεί το ASCII του κενού χαρακτήρα)
        Dim PMP As String = ""
        Dim LastNameFirstName As String = dgvPhones.CurrentRow.Cells("Μαθητής/Καθηγητής").Value
        ' Takes the text before the first space of the display column. For a teacher row that
        ' column starts with PMP followed by a space.
        PMP = Microsoft.VisualBasic.Left(LastNameFirstName, InStr(LastNameFirstName, " ") - 1)

        Dim sql As String
        'Εάν ο χρήστης είναι καθηγητής τότε δεν επιστρέφει προκαθορισμένος αριθμός τηλεφώνου, άρα θέτεται στο 4.
        'Πρέπει να γίνει είτε ερώτημα και να αντικατασταθεί η τιμή στην οθόνη είτε να επισημανθεί ο χρήστης.
        '    Στην περίπτωση της τιμής 4 να γίνει ερώτημα ενώ στην περίπτωση που η προκαθορισμένη τιμή είναι άλλη 1 2 3 5, να αντικατασταθεί στο πλέγμα 
        '    και να γίνει ερώτημα.
        Dim DefaultTelForTeacher As Integer = 4
        If Not isTeacher Then
            sql = "SELECT DefaultTel FROM tblRegistration_Students WHERE tblRegistration_StudentsID = " + CType(AM, String)   'Το original είναι Students
            Dim dtDefaultTelForTeacher As DataTable = CType(RunSqlAccessR(sql, -10, 0), DataTable)
            'Για μαθητή
            DefaultTelForTeacher = dtDefaultTelForTeacher.Rows(0)("DefaultTel")
        End If
        '
        If Not (PreferredPhone = 1 Or PreferredPhone = 2 Or PreferredPhone = 3 Or PreferredPhone = 4 Or PreferredPhone = 5) Then
            MsgBox("Δεν μπορείτε να δηλώσετε Προεπιλεγμένο Τηλέφωνο το τηλέφωνο " + PreferredPhone + ". Παρακαλώ επιλέξτε 1 ή 2 ή 3 ή 4 ή 5.", vbInformation + vbOKOnly, "Σφάλμα στο Προεπιλεγμένο Τηλέφωνο")
            ' The handler is detached while the cell is reset, so the reset does not raise
            ' CellValueChanged and run these checks again.
            RemoveHandler dgvPhones.CellValueChanged, AddressOf DgvPhones_CellValueChanged
            dgvPhones.CurrentRow.Cells("Προεπιλεγμένο Τηλέφωνο").Value = DefaultTelForTeacher
            AddHandler dgvPhones.CellValueChanged, AddressOf DgvPhones_CellValueChanged
        ElseIf DefaultTelForTeacher <> 4 And PreferredPhone = 4 Then
            MsgBox("Δεν μπορείτε να δηλώσετε Προεπιλεγμένο Τηλέφωνο το τηλέφωνο 4 σε μαθητή. Παρακαλώ επιλέξτε 1 ή 2 ή 3 ή 5.", vbInformation + vbOKOnly, "Σφάλμα στο Προεπιλεγμένο Τηλέφωνο")
            RemoveHandler dgvPhones.CellValueChanged, AddressOf DgvPhones_CellValueChanged
            dgvPhones.CurrentRow.Cells("Προεπιλεγμένο Τηλέφωνο").Value = DefaultTelForTeacher
            AddHandler dgvPhones.CellValueChanged, AddressOf DgvPhones_CellValueChanged
        ElseIf DefaultTelForTeacher = 4 And PreferredPhone <> 4 Then
            MsgBox("Δεν μπορείτε να δηλώσετε Προεπιλεγμένο Τηλέφωνο το τηλέφωνο 1 ή 2 ή 3 ή 5 σε Καθηγητή. Παρακαλώ επιλέξτε 4.", vbInformation + vbOKOnly, "Σφάλμα στο Προεπιλεγμένο Τηλέφωνο")
            RemoveHandler dgvPhones.CellValueChanged, AddressOf DgvPhones_CellValueChanged
            dgvPhones.CurrentRow.Cells("Προεπιλεγμένο Τηλέφωνο").Value = DefaultTelForTeacher
            AddHandler dgvPhones.CellValueChanged, AddressOf DgvPhones_CellValueChanged
        Else
            If Not isTeacher Then
                'Εάν επικαιροποιείται μαθητής
                sql = "UPDATE tblRegistration_Students SET StMobNo = '" + Replace(StudentPhone, "'", "''") + "', F_MobPhone = '" + Replace(FatherPhone, "'", "''") + "', M_MobPhone = '" + Replace(MotherPhone, "'", "''") + "', DefaultTel = '" + PreferredPhone + "' WHERE tblRegistration_StudentsID = " + CType(AM, String) + ""     'Το Original είναι Students
                Call RunSqlAccessR(sql, -10, 0)
            Else
                'Εάν επικαιροποιείται καθητγητής
                sql = "UPDATE tblUsers SET TeMobile = '" + Replace(TeacherPhone, "'", "''") + "' WHERE userPMP = '" + Replace(PMP, "'", "''") + "'"
                Call RunSqlAccessR(sql, -10, 0)
            End If
            'Παρακάτω γίνεται επικαιροποίηση των τηλεφώνων για τις εντολές εισαγωγής σε περιπτώσεις που κάποιο τηλέφωνο γίνει κενό και
            'καλύπτεται από άλλο (όποτε δεν ρωτά ο χρήστης)
            Call mdCopyTablesToPublicVar.CopyTableStudentTelephones_()
        End If
    End Sub
    Private Sub CmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        If Not IsNothing(dgvPhones.CurrentRow) Then
            Dim id As Integer = dgvPhones.CurrentRow.Cells("ID").Value
            Dim isTeacher As Boolean = dgvPhones.CurrentRow.Cells("isTeacher").Value
            Dim sql As String
            Dim dt As DataTable
            If Not isTeacher Then
                'Εάν επικαιροποιείται μαθητής
                sql = "UPDATE tblRegistration_Students SET DefaultTel = '" + CType(0, String) + "' WHERE tblRegistration_StudentsID = " + CType(id, String) + ""    'Το original είναι Students
                ' Only student rows change. DefaultTel 0 removes the student from the grid query
                ' while the stored numbers stay.
                dt = CType(RunSqlAccessR(sql, -10, 0), DataTable)
            End If
            Call LoadDgvPhones()

        Else
            MsgBox("Δεν υπάρχει καταχώρηση επιλεγμένη. Η διαγραφή δεν μπορεί να συνεχίσει." + vbNewLine + "Επιλέξτε μια καταχώρηση και δοκιμάστε ξανά", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Αδύνατη Διαγραφή")
        End If

    End Sub
    Private Sub DgvPhones_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgvPhones.CurrentCellChanged
        'Αυτή η διαδικασία εντοπίζει την επιλογή του χρήστη και ελέγχει κατά πόσο είναι επιλέξιμη
        'η γραμμή για διαγραφή. Αν είναι απαγορεύεται (πάει σαν καταστροφή) και απενεργοποιείται
        'το ανάλογο κουτί εντολής για να μη μπορεί ο χρήστης να ενεργοποιήσει διαδικασία διαγραφής
        cmdDelete.Enabled = False

        ' The button stays disabled with no row or on a teacher row; only a student row can be
        ' hidden.
        If Not IsNothing(dgvPhones.CurrentRow) Then  'Εάν υπάρχει γραμμή να εμφανιστεί, τότε οκ
            Dim isTeacher As Boolean = dgvPhones.CurrentRow.Cells("isTeacher").Value
            cmdDelete.Enabled = Not (isTeacher)
            'Ενεργοποιείται μόνο στην περίπτωση που δεν είναι καθηγητής
        End If
    End Sub

    Private Sub MnuPrint_To_All_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPrint_To_All.Click
        PrintPhoneReportFor = 0
        Call GetListOfTelephones(PrintPhoneReportFor)
    End Sub
    Private Sub GetListOfTelephones(ByVal PrintPhoneReportFor As Integer)
        Dim TeacherPhone As String = Nothing,
                StudentPhone As String = Nothing,
                FatherPhone As String = Nothing,
                MotherPhone As String = Nothing
        ' A new list is built on every call. Empty or missing numbers are left out, and the order
        ' student, father, mother, teacher is kept.
        ListOfTelephones = New List(Of String)
        If Not IsNothing(dgvPhones.CurrentRow) Then
            StudentPhone = Convert.ToString(dgvPhones.CurrentRow.Cells("Τηλέφωνο Μαθητή").Value)
            FatherPhone = Convert.ToString(dgvPhones.CurrentRow.Cells("Τηλέφωνο Πατέρα").Value)
            MotherPhone = Convert.ToString(dgvPhones.CurrentRow.Cells("Τηλέφωνο Μητέρας").Value)
            TeacherPhone = Convert.ToString(dgvPhones.CurrentRow.Cells("Τηλέφωνο Καθηγητή").Value)
        End If

        ' Code 0 takes every number; 1 to 4 take only the student, father, mother or teacher
        ' number.
        If PrintPhoneReportFor = 0 Or PrintPhoneReportFor = 1 Then
            If Not IsNothing(StudentPhone) AndAlso StudentPhone <> "" Then
                ListOfTelephones.Add(StudentPhone)
            End If
        End If

        If PrintPhoneReportFor = 0 Or PrintPhoneReportFor = 2 Then
            If Not IsNothing(FatherPhone) AndAlso FatherPhone <> "" Then
                ListOfTelephones.Add(FatherPhone)
            End If
        End If
        If PrintPhoneReportFor = 0 Or PrintPhoneReportFor = 3 Then
            If Not IsNothing(MotherPhone) AndAlso MotherPhone <> "" Then
                ListOfTelephones.Add(MotherPhone)
            End If
        End If
        If PrintPhoneReportFor = 0 Or PrintPhoneReportFor = 4 Then
            If Not IsNothing(TeacherPhone) AndAlso TeacherPhone <> "" Then
                ListOfTelephones.Add(TeacherPhone)
            End If
        End If

        ' With no number to report, no print dialog is shown.
        If ListOfTelephones.Count > 0 Then Call PrintSentSMS()

    End Sub

    Sub PrintSentSMS()
        ' PageNo and LastRec1 must be reset before each job, or a second print would start where
        ' the previous one stopped.
        PageNo = 1
        LastRec1 = 0
        Dim prntdoc As Printing.PrintDocument = New Printing.PrintDocument
        AddHandler prntdoc.PrintPage, AddressOf PrintDocumentSentSMS_PrintPage
        AddHandler prntdoc.BeginPrint, Sub(s As Object, ev As Printing.PrintEventArgs)
                                           PageNo = 1
                                           LastRec1 = 0
                                       End Sub
        Dim prntDlg As PrintDialog = New PrintDialog()
        'Ανοίγει το δίαλογο α θέλει να εκτυπώσει, να διαμορφώσει εκτυπωτή. Εάν ο χρήστης του πει OK, τυπώνει το Document, αλλιώς εμφανίζει PrintPreviewDialog
        Dim ln = prntdoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count
        'Ορίζει έγγραφο με χαρτί τύπου Α4
        For i = 0 To ln - 1
            ' Picks the printer's A4 entry if it lists one; otherwise the default paper size
            ' stays.
            If prntdoc.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind() = Printing.PaperKind.A4 Then
                prntdoc.DefaultPageSettings.PaperSize = prntdoc.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        'Ορίζει τα περιθώρια του εγγράφου
        prntdoc.DefaultPageSettings.Margins.Left = 54
        ' Margins are in hundredths of an inch, so 54 is 0.54 inch and the bottom margin of 80 is
        ' 0.8 inch.
        prntdoc.DefaultPageSettings.Margins.Right = 54
        prntdoc.DefaultPageSettings.Margins.Top = 50
        prntdoc.DefaultPageSettings.Margins.Bottom = 80

        prntDlg.Document = prntdoc
        Dim res As DialogResult = prntDlg.ShowDialog()
        If res = DialogResult.OK Then
            prntdoc.Print()
        Else
            ' Cancelling the print dialog opens a preview instead of aborting. The preview renders
            ' through the same PrintPage handler.
            Dim prvdocument As New PrintPreviewDialog()
            prvdocument.Document = prntdoc
            prvdocument.ShowDialog()
        End If
    End Sub
    Sub PrintDocumentSentSMS_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim X As Single = e.MarginBounds.Left
        Dim FontSize As Integer = 12   'Initial font size
        Dim FontName As String = "Arial"
        Dim FontRegular As FontStyle = 0
        Dim FontBold As FontStyle = FontStyle.Bold
        Dim FontBoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim Y As Single = e.MarginBounds.Top
        Dim TmpRect As RectangleF
        Dim TmpFloat As Single = 0
        Dim PrintFont As Font = New Font(FontName, FontSize, FontBold)
        Dim ArialBoldUnderline14 As New Font(FontName, FontSize + 10, FontBoldUnderline)
        Dim ArialBoldUnderline12 As New Font(FontName, FontSize, FontBoldUnderline)
        Dim ArialBoldUnderline9 As New Font(FontName, FontSize - 3, FontRegular)
        Dim ArialBold12 As New Font(FontName, FontSize, FontRegular)
        Dim ArialBlack As Brush = Brushes.Black
        Dim format As StringFormat = New StringFormat(StringFormatFlags.LineLimit) With {.LineAlignment = StringAlignment.Center}

        ' Print header
        Dim ListSettings = (From Settings In Settings_
                                        Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolType = Settings("SchoolType"))
        Dim ListOfTeachers As Integer = (From u In tblUsers_
                                Where u("userPrivilages") = 3
                                Select u).Count()

        ' Without a settings row nothing is drawn, and HasMorePages stays False, so the job ends
        ' after this page.
        If ListSettings.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." + vbNewLine + "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Όνομα Σχολείου και Σχολική χρονιά")
        Else

            ' PrintPage runs once per page and runs the query again each time. LastRec1 and PageNo
            ' are the only state carried from one page to the next.
            Dim LastRec As Integer = LastRec1
            LastRec1 += 1
            X = e.MarginBounds.Left

            'print two boxes top go east and west
            format.Alignment = StringAlignment.Near
            TmpRect = New RectangleF(X, Y - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString(ListSettings(0).SchoolName, ArialBoldUnderline9, Brushes.Black, TmpRect, format)
            X += TmpRect.Width

            'get school year from ListSettings
            format.Alignment = StringAlignment.Far
            TmpRect = New RectangleF(X, Y - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & ListSettings(0).SchoolYear, ArialBoldUnderline9, Brushes.Black, TmpRect, format)

            X = e.MarginBounds.Left

            ' Each number has its quotes doubled, and all are joined into one IN clause. Two
            ' numbers A and B give IN ('A','B').
            Dim StrSentToMessagesId As String = String.Join("','", ListOfTelephones.Select(Function(phone) Replace(phone, "'", "''")))
            ' The lower bound is the From date and the upper bound the day after the To date,
            ' formatted yyyy/MM/dd and compared with DateTimeToExpire. The report itself prints DateTimeCreated.
            Dim sql As String = "SELECT *
  FROM tblMessage JOIN tblMessageRecepient ON tblMessage.MessageID=tblMessageRecepient.MessageID
  WHERE RecepientPhone IN ('" + StrSentToMessagesId + "')
AND DateTimeToExpire>='" + dtpFrom.Value.Date.ToString("yyyy/MM/dd") + "' AND DateTimeToExpire<'" + dtpTo.Value.Date.AddDays(1).ToString("yyyy/MM/dd") + "'"

            Dim dt As DataTable = CType(RunSqlAccessR(sql, -10, 0), DataTable)

            Dim widthA = 40
            Dim widthID = 40
            Dim Widthtm = 140
            Dim widthREg = 0
            ' The recipient column is laid out only for the all-numbers report; otherwise its 160
            ' width goes to the message text.
            If PrintPhoneReportFor = 0 Then
                'Εάν τα τηλέφωνα δεν προέρχονται από κάποιον εκπαιδευτικό ή μαθητή τότε εμφανίζεται και η στήλη Παραλήπτης
                widthREg = 160
            End If
            ' Message text gets what is left of the margin width. For example, a 700-wide area
            ' with the recipient column gives 700 - 160 - 140 - 40 - 40 = 320.
            Dim widthtEXT As Integer = e.MarginBounds.Width - widthREg - Widthtm - widthID - widthA
            'Εάν υπάρχουν μηνύματα τότε τυπώνεται η επικεφαλίδα στην πρώτη σελίδα
            If dt.Rows.Count > 0 And PageNo = 1 Then
                ' The title block is printed only on the first page and only when there are
                ' messages.
                Dim tmpText = "Αναλυτική Κατάσταση Απεσταλμένων Μηνυμάτων"
                format.Alignment = StringAlignment.Center
                TmpRect = New RectangleF(X, Y, e.MarginBounds.Width, 22)
                e.Graphics.DrawString(tmpText, ArialBoldUnderline12, Brushes.Black, TmpRect, format)
                Y += TmpRect.Height

                tmpText = "Τα μηνύματα αφορούν τον/την: " & dgvPhones.CurrentRow.Cells("Μαθητής/Καθηγητής").Value
                format.Alignment = StringAlignment.Near
                TmpRect = New RectangleF(X, Y, e.MarginBounds.Width, 22)
                e.Graphics.DrawString(tmpText, ArialBold12, Brushes.Black, TmpRect, format)
                Y += TmpRect.Height

                tmpText = ""
                Select Case PrintPhoneReportFor
                    Case 0
                        tmpText = "Όλα τα τηλέφωνα"
                    Case 1
                        tmpText = "Μαθητή"
                    Case 2
                        tmpText = "Πατέρα"
                    Case 3
                        tmpText = "Μητέρα"
                    Case 4
                        tmpText = "Καθηγητή"
                End Select
                tmpText += "(" + String.Join(", ", ListOfTelephones) + ")"
                format.Alignment = StringAlignment.Near
                TmpRect = New RectangleF(X, Y, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("Στάληκαν στον/στην: " + tmpText, ArialBold12, Brushes.Black, TmpRect, format)
                Y += TmpRect.Height

                format.Alignment = StringAlignment.Near
                TmpRect = New RectangleF(X, Y, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("Ημερομηνίες από: " + dtpFrom.Value.Date.ToString("dd/MM/yyyy") + " μέχρι: " + dtpTo.Value.Date.ToString("dd/MM/yyyy"), ArialBold12, Brushes.Black, TmpRect, format)
                Y += TmpRect.Height

            End If

            X = e.MarginBounds.Left
            Y += TmpRect.Height

            format.Alignment = StringAlignment.Center
            TmpRect = New RectangleF(X, Y, widthA, 44)
            e.Graphics.DrawString("Α/Α", ArialBold12, Brushes.Black, TmpRect, format)
            X += TmpRect.Width

            TmpRect = New RectangleF(X, Y, widthID, 44)
            e.Graphics.DrawString("ID", ArialBoldUnderline12, Brushes.Black, TmpRect, format)
            X += TmpRect.Width

            TmpRect = New RectangleF(X, Y, widthtEXT, 44)
            e.Graphics.DrawString("Μήνυμα", ArialBoldUnderline12, Brushes.Black, TmpRect, format)
            X += TmpRect.Width

            TmpRect = New RectangleF(X, Y, Widthtm, 44)
            e.Graphics.DrawString("Ημερομηνία Αποστολής", ArialBoldUnderline12, Brushes.Black, TmpRect, format)
            X += TmpRect.Width

            If PrintPhoneReportFor = 0 Then
                TmpRect = New RectangleF(X, Y, widthREg, 44)
                e.Graphics.DrawString("Παραλήπτης", ArialBoldUnderline12, Brushes.Black, TmpRect, format)
            End If

            'increment to next line
            Y += 22

            'Print data here
            While LastRec < dt.Rows.Count And LastRec < LastRec1
                ' LastRec1 stays one ahead of LastRec. After both are incremented, LastRec1 - 2 is
                ' the row just measured and LastRec1 - 1 is its 1-based serial number. For the
                ' first row, LastRec goes from 0 to 1 and LastRec1 from 1 to 2, so row index 0 is
                ' drawn with serial 1.
                Dim count1 = 1

                X = e.MarginBounds.Left

                Dim tmp = Replace(dt.Rows(LastRec1 - 1)("MessageText"), vbNewLine, " ")
                tmp = dt.Rows(LastRec1 - 1)("MessageText")

                ' Row height is the height of the message text wrapped to the message column
                ' width.
                Dim size As Single = e.Graphics.MeasureString(tmp, PrintFont, widthtEXT, StringFormat.GenericDefault).Height

                'increment to next line
                Dim RecepientType As String = "Άγνωστο"
                ' When the row does not fit, LastRec1 is stepped back so the next page's LastRec
                ' starts on this same row. HasMorePages makes the framework call this handler
                ' again for that page.
                If Y + TmpRect.Height + size > e.MarginBounds.Height Then
                    LastRec1 -= 1
                    PageNo += 1
                    e.HasMorePages = True
                    Return
                End If
                LastRec += 1
                LastRec1 += 1
                Y += TmpRect.Height

                TmpRect = New RectangleF(X, Y, e.MarginBounds.Width, size)

                ' The recipient number is matched against the selected row's student, father,
                ' mother and teacher numbers.
                Select Case True
                    Case dt.Rows(LastRec1 - 2)("RecepientPhone") = Convert.ToString(dgvPhones.CurrentRow.Cells("Τηλέφωνο Μαθητή").Value)
                        'Μαθητής
                        RecepientType = "Μαθητής"
                    Case dt.Rows(LastRec1 - 2)("RecepientPhone") = Convert.ToString(dgvPhones.CurrentRow.Cells("Τηλέφωνο Πατέρα").Value)
                        'Πατέρας
                        RecepientType = "Πατέρας"
                    Case dt.Rows(LastRec1 - 2)("RecepientPhone") = Convert.ToString(dgvPhones.CurrentRow.Cells("Τηλέφωνο Μητέρας").Value)
                        'Μητέρα
                        RecepientType = "Μητέρα"
                    Case dt.Rows(LastRec1 - 2)("RecepientPhone") = Convert.ToString(dgvPhones.CurrentRow.Cells("Τηλέφωνο Καθηγητή").Value)
                        'Καθηγητής
                        RecepientType = "Καθηγητής"
                End Select

                'Draws box around the line
                e.Graphics.DrawRectangle(Pens.Black, TmpRect.Left, TmpRect.Top, TmpRect.Width, TmpRect.Height)

                X = e.MarginBounds.Left
                format.LineAlignment = StringAlignment.Near
                format.Alignment = StringAlignment.Near
                TmpRect = New RectangleF(X, Y, widthA, size)
                e.Graphics.DrawString(LastRec1 - 1, ArialBold12, Brushes.Black, TmpRect, format)
                X += TmpRect.Width

                TmpRect = New RectangleF(X, Y, widthID, size)
                e.Graphics.DrawString(dt.Rows(LastRec1 - 2)("MessageID"), ArialBoldUnderline12, Brushes.Black, TmpRect, format)
                X += TmpRect.Width

                TmpRect = New RectangleF(X, Y, widthtEXT, size)
                e.Graphics.DrawString(dt.Rows(LastRec1 - 2)("MessageText"), ArialBoldUnderline12, Brushes.Black, TmpRect, format)
                X += TmpRect.Width

                TmpRect = New RectangleF(X, Y, Widthtm, size)
                e.Graphics.DrawString(dt.Rows(LastRec1 - 2)("DateTimeCreated"), ArialBoldUnderline12, Brushes.Black, TmpRect, format)
                X += TmpRect.Width

                'Εάν τα τηλέφωνα δεν προέρχονται από κάποιον εκπαιδευτικό ή μαθητή τότε εμφανίζεται και η στήλη Παραλήπτης
                If PrintPhoneReportFor = 0 Then
                    TmpRect = New RectangleF(X, Y, widthREg, size)
                    e.Graphics.DrawString(RecepientType, ArialBold12, Brushes.Black, TmpRect, format)
                End If

                'Loop to view next print line
            End While

            'Αν ο αριθμός των written records είναι μικρότερα από πραγματικά είναι New Page!!!!
            If LastRec < dt.Rows.Count Then e.HasMorePages = True

        End If


    End Sub
    Private Sub MnuPrint_To_Father_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPrint_To_Father.Click
        PrintPhoneReportFor = 2
        Call GetListOfTelephones(PrintPhoneReportFor)
    End Sub
    Private Sub MnuPrint_To_Student_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPrint_To_Student.Click
        PrintPhoneReportFor = 1
        Call GetListOfTelephones(PrintPhoneReportFor)
    End Sub
    Private Sub MnuPrint_To_Mother_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPrint_To_Mother.Click
        PrintPhoneReportFor = 3
        Call GetListOfTelephones(PrintPhoneReportFor)
    End Sub

    Private Sub MnuPrint_To_Teacher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPrint_To_Teacher.Click
        PrintPhoneReportFor = 4
        Call GetListOfTelephones(PrintPhoneReportFor)
    End Sub
#End Region

End Class
