' Imports the per-student sheet of TimeTable.xlsx into Students and StudentChoices. Excel
' automation is used only to check that the sheet exists, and Excel is then shut down. The rows
' themselves are read through RunSqlExceltt as columns F1, F2 and so on: F1 is the full name, F2
' the AM, F3 the value stored as OMP, F5 the class, and columns after F6 hold choices. A new-year
' answer wipes a fixed set of tables and rebuilds Students from scratch. Otherwise Students is
' reconciled row by row, with each change applied both to the database and to the cached
' Students_. StudentChoices is then rebuilt from every non-null choice cell, and the click
' handler's backups taken beforehand are what RestoreBak uses when a student cannot be found.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Environment
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports Word = Microsoft.Office.Interop.Word
Partial Public Class FrmStudentChoices
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ends the whole application if the sheet is missing or a choice row names a student not in
    ''' Students_; otherwise it returns normally after the Excel check at the end.
    ''' </summary>
    Private Sub LoadMathitesTmhmataChoices()
        Dim Path As String = Application.StartupPath
        ' A full Excel instance is opened only to check, by exact name, that the sheet exists
        ' before the data is read by query.
        Dim appExcel As New Excel.Application
        Dim appWorkBooks As Excel.Workbook = appExcel.Workbooks.Open(Path & "\TimeTable.xlsx")
        Dim appWorkBook As Excel.Worksheet = Nothing
        For i = 1 To appWorkBooks.Sheets.Count
            If appWorkBooks.Sheets(i).Name = "Συνδιδασκαλιών_ανά_Μαθητή" Then
                appWorkBook = appWorkBooks.Sheets(i)
            End If
        Next
        ' Without the sheet, the workbook is closed and Excel quit and released before End, so no
        ' reference is left held.
        If IsNothing(appWorkBook) Then
            MsgBox("Δεν βρέθηκε το φύλλο ""Συνδιδασκαλιών_ανά_Μαθητή"" στο αρχείο με τους μαθητές. Η εφαρμογή θα τερματιστεί.", vbCritical + vbOKOnly, "Κρίσιμο σφάλμα")
            appWorkBooks.Close(False)
            appExcel.Quit()
            NAR(appWorkBooks)
            NAR(appExcel)
            End
        End If
        ' The column count is read while the workbook is still open; after Quit, the COM objects
        ' are released innermost first: range, sheet, workbook, application.
        Dim usedVertRange As Excel.Range = appWorkBook.UsedRange
        Dim FullnumberOfCoulomns As Integer = usedVertRange.Columns.Count
        appWorkBooks.Close(False)
        appExcel.Quit()
        NAR(usedVertRange)
        NAR(appWorkBook)
        NAR(appWorkBooks)
        NAR(appExcel)
        Dim strSql As String, dt As DataTable
        Dim InsertAllowed As Boolean
        ' The filters below refer to the columns by the names F1, F2 and so on rather than by
        ' header text.
        strSql = "Select * from [Συνδιδασκαλιών_ανά_Μαθητή$] "
        dt = RunSqlExceltt(strSql)

        ' Every single and double quote is removed from non-null cells, because later steps place
        ' these values inside single-quoted SQL literals and DataTable.Select filters without
        ' escaping. O'Brien becomes OBrien in both places, so filters still match what was stored.
        For Each dRow As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If Not IsDBNull(dRow(col)) Then
                    ' InStr returns a position or 0, and Or on the two integers is non-zero when
                    ' either quote is present. For O'Brien it is 2 Or 0 = 2, which CBool turns
                    ' into True.
                    If CBool(InStr(dRow(col), "'", CompareMethod.Binary) Or InStr(dRow(col), """", CompareMethod.Binary)) Then
                        dRow(col) = Replace(dRow(col), "'", "")
                        dRow(col) = Replace(dRow(col), """", "")
                    End If
                End If
            Next
        Next

        ' An empty read skips everything down to the final cleanup, so StudentChoices and Students
        ' keep their current rows.
        If dt.Rows.Count > 0 Then
            strSql = "DELETE FROM StudentChoices;"
            RunSqlStudentChoices(strSql, 0, 0)
            strSql = "DBCC CHECKIDENT(StudentChoices, RESEED, 0);"
            RunSqlStudentChoices(strSql, 0, 0)

            Dim StrSqlSchoolYear As String
            Dim dt2 As DataTable
            ' The question is skipped, with the answer taken as No, when
            ' Settings.ConsiderCurrentYear is true; a null or false value still asks. Rows(0)
            ' requires Settings to hold at least one row.
            StrSqlSchoolYear = "SELECT ConsiderCurrentYear FROM Settings"
            dt2 = RunSqlAccessR(StrSqlSchoolYear, -10, 0)
            Dim MsgConsiderCurrentYear As Boolean = True
            If Not IsDBNull(dt2.Rows(0)("ConsiderCurrentYear")) Then
                If CBool(dt2.Rows(0)("ConsiderCurrentYear")) Then
                    MsgConsiderCurrentYear = False
                End If
            End If
            Dim Answer As MsgBoxResult = MsgBoxResult.No
            If MsgConsiderCurrentYear Then
                Answer = MsgBox("Καταχωρείτε πληροφορίες για νέα χρονιά;" & vbCrLf & vbCrLf &
                       "Αν επιλέξετε Yes θα διαγραφούν:" & vbCrLf &
                       "   -Οι απουσίες." & vbCrLf &
                       "   -Η καταχωρημένη ύλη." & vbCrLf &
                       "   -Τα διαγωνίσματα." & vbCrLf &
                       "   -Οι δραστηριότητες." & vbCrLf &
                       "   -Οι καταγγελίες." & vbCrLf &
                       "   -Τα επιπρόσθετα καθήκοντα καθηγητών." & vbCrLf &
                       "   -Τα τηλέφωνα Μαθητών και Καθηγητών καθώς και οι Ομάδες." & vbCrLf &
                       "   -Οι Αναπληρώσεις." & vbCrLf &
                       "   -Τα δεδομένα των Παιδαγωγικών Ομάδων." & vbCrLf &
                       "που έχουν καταχωρηθεί μέχρι τώρα." & vbCrLf & vbCrLf &
                       "Αν επιλέξετε No θα ενημερωθεί η λίστα με τους μαθητές και τα υπόλοιπα στοιχεία δεν θα αλλάξουν.", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Προειδοποίηση")
            End If
            If Answer = MsgBoxResult.Yes Then
                'Delete the Table Values From some Tables
                strSql = "Select TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE'"
                Dim dt121 As DataTable = RunSqlStudentChoices(strSql, 0, 0)
                If dt121.Rows.Count <> 0 Then
                    Dim tblList As New List(Of String) From {"StudentChoices", "Students", "Absence", "TaughtMaterial", "tblDeclareTest", "tblDeclareTest_Grades",
                            "Activities", "tblOffences", "tblOffences_Students", "tblExtraDuties", "AbscentTeachers", "Substitutes", "tblTelephones",
                            "tblSMSGroups", "tblAlternateWeeks", "tblJustifyAbsence", "tblPO", "tblUserPreferences", "Sync", "tblAddStudentsToSynd",
                            "tblExams_AvailableTeachers", "tblExams_ExtraRooms", "tblExams_Students", "tblExams_Subjects", "tblExams_TimeTable",
                            "tblExams_AbscentStudents", "tblPCProblems", "tblPCProblems_Solution", "Absence_Delay", "tblClubsTeachers", "tblExcusePermit",
                            "tblExcusePermit_In", "tblClubsTeachers", "tblClubsStudents", "Activities_ddk_Approve", "tblSchooSchedule",
                            "tblSmallLeave_Leave", "tblSmallLeave_Students", "tblMessageAutoSMSErrorLog"}
                    ' Only names returned as base tables that also appear in tblList are cleared,
                    ' so listed names missing from the database are simply passed over. RESEED 0
                    ' makes the next identity value 1.
                    For Each rd As DataRow In dt121.Rows
                        If tblList.Contains(rd("TABLE_NAME")) Then
                            strSql = "DELETE FROM " & rd("TABLE_NAME")
                            RunSqlStudentChoices(strSql, 0, 0)
                            strSql = "DBCC CHECKIDENT(" & rd("TABLE_NAME") & ", RESEED, 0);"
                            RunSqlStudentChoices(strSql, 0, 0)
                        End If
                    Next
                    'ReCalculate Completed Absences for Substitutes and Teachers
                End If
                ' Teacher counters go back to the same defaults LoadTeachersIntoDatabase gives a
                ' teacher it has no stored values for.
                strSql = "UPDATE Teachers SET TotSub=7, TPforSub=0, NoSubs=0, TPforSub2=0"
                RunSqlStudentChoices(strSql, 0, 0)
                'EndOf-ReCalculate

                Dim dateDate As New DateTime
                ' The school year comes from the server clock. For a date in month 3 of year Y,
                ' sYear is (Y-1)-Y. For month 9 it is Y-(Y+1).
                dateDate = GetDateTimeFromSQLServer()
                Dim dtYear As Integer = dateDate.Year
                Dim intMonth As Integer = dateDate.Month
                Dim sYear As String
                sYear = dtYear & "-" & (dtYear + 1)
                If intMonth >= 1 And intMonth <= 6 Then
                    sYear = (dtYear - 1) & "-" & dtYear
                End If
                strSql = "UPDATE Settings SET SchoolYear = '" & sYear & "';"
                RunSqlStudentChoices(strSql, 0, 0)

                'Check if the AM is big 
                Dim checkAM_Length As Boolean = False
                ' Only the first over-long numeric AM triggers the warning. The warning does not
                ' stop anything, and those rows are still inserted.
                For Each r1 As DataRow In dt.Rows
                    If Not IsDBNull(r1(1)) AndAlso IsNumeric(r1(1)) Then
                        If r1(1).ToString.Length > AM_Length Then
                            checkAM_Length = True
                            Exit For
                        End If
                    End If
                Next
                If checkAM_Length Then
                    MsgBox("Φαίνεται να υπάρχει Αρ. Μητρώου μεγαλύτερος από " & AM_Length & " ψηφία." & vbCrLf & vbCrLf &
                        "Αν ο Αρ. Μητρώου αφορά μαθητές στήριξης αλφαβητισμού κλπ τότε συνεχίστε. Αν όχι τότε πρέπει να διορθώσετε στις γενικές ρυθμίσεις.", MsgBoxStyle.Critical, "Πιθανό σφάλμα στα δεδομένα.")
                End If
                'Enf of check-AM_Length

                'Add the AM Kanenas on the Students' List
                strSql = "INSERT INTO Students ( AM, LastName, FirstName, Guardian, Class, OMP) VALUES (" & "'" & AM_Kanenas & "'" & ", '" & "Κανένας" & "', '" & "'" & ", '" & "'" & ", '" & "'" & ", " & "''" & "), "
                ' The statement already holds the AM_Kanenas row, so the trim below never runs on
                ' a bare prefix here.
                InsertAllowed = True
                For Each row As DataRow In dt.Rows
                    Try
                        ' A row is skipped only when each of its first five cells is null or
                        ' equals its header text. This drops the header row and fully blank rows;
                        ' any other value in those cells keeps the row.
                        If IsDBNull(row(0)) OrElse row(0) = "ΟΝΟΜΑ" Then
                            If IsDBNull(row(1)) OrElse row(1) = "ΑΡ.ΜΗΤ." Then
                                If IsDBNull(row(2)) OrElse row(2) = "Κατεύθυνση" Then
                                    If IsDBNull(row(3)) OrElse row(3) = "Είδίκευση" Then
                                        If (IsDBNull(row(4)) OrElse row(4) = "Νέο Τμήμα") Then
                                            GoTo NextRow1
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        Dim namepieces(1) As String
                        ' Split with limit 2 cuts at the first space. The first word becomes the
                        ' last name, and the rest, spaces included, becomes the first name. A name
                        ' with no space gets an empty first name.
                        namepieces = Split(row(0), " ", 2)
                        'Get Last Name
                        Dim MLastName As String = namepieces(0)
                        'Get First Name
                        Dim MFirstName As String = ""
                        If namepieces.Length > 1 Then
                            MFirstName = namepieces(1)
                        End If
                        'END
                        'Get the Guardian
                        Dim MGuardian As String = ""
                        ' F3 is written into OMP while Guardian is written empty. A null AM is
                        ' written as 0.
                        If Not IsDBNull(row(2)) Then
                            MGuardian = row(2)
                        End If
                        'END
                        strSql = strSql & "('" & (If(IsDBNull(row(1)), 0, row(1).ToString)) & "'," & "'" & MLastName & "'," & "'" & MFirstName & "','" & "" & "'," & "'" & row(4) & "', " & "'" & MGuardian & "'), "
                        ' This jump passes over the NextRow1 label, which is reached only from the
                        ' skip test above.
                        GoTo skipNextRow1
NextRow1:
                        InsertAllowed = False
                    Catch
                        ' A failing row only shows a message. It is left out of the statement, and
                        ' the loop continues.
                        MsgBox("Παρουσιάστηκε σφάλμα. Η εφαρμογή θα συνεχίσει κανονικά", vbOKOnly, "Σφάλμα")
                    End Try
skipNextRow1:
                Next
                ' Drops the trailing ", " of the last row; every student row goes in this one
                ' statement.
                strSql = Strings.Left(strSql, strSql.Length - 2)
                strSql = strSql & ";"
                RunSqlStudentChoices(strSql, 0, 0)

                ' Students_ is reloaded so the choice lookup below finds the newly assigned
                ' StudentIDs.
                CopyTableStudents_()

                ' Mappings with no user are removed here. The click handler later deletes mappings
                ' whose AM is gone and re-links StudentID by AM.
                strSql = "DELETE FROM [tblStudentUsers_UserMappings] WHERE UserID IS NULL"
                RunSqlAccessR(strSql, -10, 0)
            Else
                If MsgConsiderCurrentYear Then
                    Answer = MsgBox("Να θεωρούνται όλες οι επόμενες καταχωρήσεις ως ενημέρωση τρέχουσας χρονιάς και να μήν ερωτηθείτε ξανά;" & vbCrLf & vbCrLf &
                           "Μπορείτε να αλλάξετε τη ρύθμιση από τις Γενικές Ρυθμίσεις.", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Να μην ερωτηθώ ξανά.")
                    ' Storing ConsiderCurrentYear=1 makes later imports skip the new-year question
                    ' and take this update path directly.
                    If Answer = MsgBoxResult.Yes Then
                        strSql = "UPDATE Settings SET ConsiderCurrentYear=1"
                        RunSqlAccessR(strSql, -10, 0)
                    End If
                End If

                ' Students_ is refreshed so reconciliation starts from the stored rows. From here
                ' on, each change is applied to both the database and Students_ to keep them in
                ' step.
                CopyTableStudents_()
                Dim checkAM_Length As Boolean = False
                For Each r1 As DataRow In dt.Rows
                    If Not IsDBNull(r1(1)) AndAlso IsNumeric(r1(1)) Then
                        If r1(1).ToString.Length > AM_Length Then
                            checkAM_Length = True
                            Exit For
                        End If
                    End If
                Next
                If checkAM_Length Then
                    MsgBox("Φαίνεται να υπάρχει Αρ. Μητρώου μεγαλύτερος από " & AM_Length & " ψηφία." & vbCrLf & vbCrLf &
                        "Αν ο Αρ. Μητρώου αφορά μαθητές στήριξης αλφαβητισμού κλπ τότε συνεχίστε. Αν όχι τότε πρέπει να διορθώσετε στις γενικές ρυθμίσεις.", MsgBoxStyle.Critical, "Πιθανό σφάλμα στα δεδομένα.")
                End If
                InsertAllowed = True
                For Each row As DataRow In dt.Rows
                    Try
                        If IsDBNull(row(0)) OrElse row(0) = "ΟΝΟΜΑ" Then
                            If IsDBNull(row(1)) OrElse row(1) = "ΑΡ.ΜΗΤ." Then
                                If IsDBNull(row(2)) OrElse row(2) = "Κατεύθυνση" Then
                                    If IsDBNull(row(3)) OrElse row(3) = "Είδίκευση" Then
                                        If (IsDBNull(row(4)) OrElse row(4) = "Νέο Τμήμα") Then
                                            GoTo NextRow2
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Last Name
                        Dim namepieces(1) As String
                        namepieces = Split(row(0), " ", 2)
                        Dim MLastName As String = namepieces(0)
                        ' First Name
                        Dim MFirstName As String = ""
                        If namepieces.Length > 1 Then
                            MFirstName = namepieces(1)
                        End If
                        'Get the Guardian
                        Dim MGuardian As String = ""
                        If Not IsDBNull(row(2)) Then
                            MGuardian = row(2)
                        End If
                        ' The first lookup needs an exact match on AM, names, class and OMP. Int
                        ' converts the AM text to a number, and a null AM is matched as 0.
                        Dim strFindStudent As String = "AM = '" & If(IsDBNull(row(1)), 0, Int(row(1).ToString)) & "' AND LastName ='" & MLastName & "' AND FirstName='" & MFirstName & "' AND Class='" & row(4) & "' AND OMP='" & MGuardian & "'"
                        Dim drFindStudent() As DataRow = Students_.Select(strFindStudent)

                        ' When several rows match exactly, all but the first are deleted from
                        ' Students and Students_, and the lookup is repeated without OMP. Three
                        ' identical rows leave one, which the second lookup then finds.
                        If drFindStudent.Count > 1 Then
                            Dim intI As Integer
                            For intI = 1 To drFindStudent.Count - 1
                                strSql = "Delete FROM Students WHERE StudentID=" & drFindStudent(intI)("StudentID") & ";"
                                RunSqlStudentChoices(strSql, 0, 0)
                                Students_.Rows.Remove(drFindStudent(intI))
                            Next
                            strFindStudent = "AM = '" & If(IsDBNull(row(1)), 0, Int(row(1).ToString)) & "' AND LastName ='" & MLastName & "' AND FirstName='" & MFirstName & "' AND Class='" & row(4) & "'"
                            drFindStudent = Students_.Select(strFindStudent)
                        End If
                        ' With no exact match, a stored student with the same names, class and OMP
                        ' is taken as the same person whose AM changed.
                        If drFindStudent.Count = 0 Then
                            '--------------------
                            strFindStudent = "LastName ='" & MLastName & "' AND FirstName='" & MFirstName & "' AND Class='" & row(4) & "' AND OMP='" & MGuardian & "'"
                            drFindStudent = Students_.Select(strFindStudent)
                            If drFindStudent.Count > 0 Then
                                ' The AM change goes ahead only if the sheet has at most one row
                                ' with this full name and class under either the new AM or the
                                ' stored row's second column. With two or more such rows, a new
                                ' student is inserted instead.
                                strFindStudent = "(F2 = '" & (If(IsDBNull(row(1)), 0, row(1).ToString)) & "' OR F2 = '" & drFindStudent(0)(1) & "')  AND F1='" & MLastName & " " & MFirstName & "' AND F5='" & row(4) & "'"
                                Dim drFindStudent3() As DataRow = dt.Select(strFindStudent)
                                If Not drFindStudent3.Count > 1 Then
                                    ' The UPDATE changes every stored row with these names, class
                                    ' and OMP, while only the first cached row gets the new AM. An
                                    ' empty AM is written as 0.
                                    strSql = "UPDATE Students SET AM = " & (If(row(1).ToString.Length = 0, 0, row(1).ToString)) & " WHERE LastName ='" & MLastName & "' AND FirstName='" & MFirstName & "' AND Class='" & row(4) & "' AND OMP='" & MGuardian & "';"
                                    RunSqlStudentChoices(strSql, 0, 0)
                                    drFindStudent(0)("AM") = (If(row(1).ToString.Length = 0, 0, row(1).ToString))
                                Else
                                    GoTo InsertNewValue2
                                End If
                            Else
                                '----------------------
                                If (row(1).ToString.Length > 0) Then
                                    ' With no name match, an existing non-empty AM means the same
                                    ' student with changed details. Names, class and OMP are
                                    ' overwritten, and Guardian is cleared.
                                    strFindStudent = "AM = " & Int(row(1)) & ""
                                    drFindStudent = Students_.Select(strFindStudent)
                                    If drFindStudent.Count > 0 Then
                                        strSql = "UPDATE Students SET LastName = '" & MLastName & "', FirstName = '" & MFirstName & "', Guardian = '" & "" & "', Class = '" & row(4) & "', OMP = '" & MGuardian & "' WHERE (((AM)=" & row(1).ToString & "));"
                                        RunSqlStudentChoices(strSql, 0, 0)
                                        drFindStudent(0)("LastName") = MLastName
                                        drFindStudent(0)("FirstName") = MFirstName
                                        drFindStudent(0)("Guardian") = ""
                                        drFindStudent(0)("Class") = row(4)
                                        drFindStudent(0)("OMP") = MGuardian
                                    End If
                                End If
                            End If
                        End If

                        ' drFindStudent holds the result of the last lookup made. Any hit means
                        ' the row is handled; an AM lookup with no hit falls through to insertion.
                        If drFindStudent.Count <> 0 Then
                            GoTo skipLine
                        End If
InsertNewValue2:
                        Dim NewStudentID As Integer
                        strSql = "INSERT INTO Students ( AM, LastName, FirstName, Guardian, Class, OMP) VALUES ('" & (If(row(1).ToString.Length = 0, 0, row(1).ToString)) & "','" & MLastName & "','" & MFirstName & "','" & "" & "', '" & row(4) & "', '" & MGuardian & "');"
                        ' The value NewStudentID holds after this call becomes the StudentID of
                        ' the new cached row, which the choice lookup below depends on.
                        RunSqlStudentChoices(strSql, NewStudentID, 0)
                        'insert row into data table 
                        Dim UpdateRow As DataRow = Students_.NewRow
                        UpdateRow("StudentID") = NewStudentID
                        UpdateRow("AM") = (If(row(1).ToString.Length = 0, 0, row(1).ToString))
                        UpdateRow("LastName") = MLastName
                        UpdateRow("FirstName") = MFirstName
                        UpdateRow("Guardian") = ""
                        UpdateRow("Class") = row(4)
                        UpdateRow("OMP") = MGuardian
                        Students_.Rows.Add(UpdateRow)
skipLine:
                        ' Continue For keeps normal rows from reaching NextRow2, which only
                        ' skipped header rows jump to.
                        Continue For
NextRow2:
                        InsertAllowed = False
                    Catch ex As Exception
                        MsgBox("Παρουσιάστηκε σφάλμα. Η εφαρμογή θα συνεχίσει κανονικά", vbOKOnly, "Σφάλμα")
                    End Try

                Next

                ' A copy is iterated because matching rows are removed from Students_ inside the
                ' loop.
                Dim TestTable As DataTable = Students_.Copy
                For Each row As DataRow In TestTable.Rows
                    If row("AM") <> 0 Then
                        'Check for the same AM on the 'Students' table.
                        Dim strFindStudent As String = "F2 = '" & row("AM") & "'"
                        strFindStudent = "F2 = '" & row("AM") & "' AND F1 ='" & row("LastName") & " " & row("FirstName") & "' AND F5='" & row("Class") & "'"
                        Dim drFindStudent() As DataRow = dt.Select(strFindStudent)
                        ' A student with a non-zero AM is deleted when the sheet has no row with
                        ' that AM, full name and class. The AM_Kanenas row is exempt, and so are
                        ' AMs longer than AM_Length, which the next pass handles.
                        If drFindStudent.Count = 0 And row("AM") <> AM_Kanenas And row("AM").ToString.Length <= AM_Length Then
                            strSql = "Delete FROM Students WHERE StudentID=" & row("StudentID") & ";"
                            RunSqlStudentChoices(strSql, 0, 0)
                            strFindStudent = "StudentID=" & row("StudentID")
                            Dim drFindStudent2() As DataRow = Students_.Select(strFindStudent)
                            For Each rim As DataRow In drFindStudent2
                                Students_.Rows.Remove(rim)
                            Next

                        End If
                    Else
                        'Check for the same name and Missing AMon the 'Students' table.
                        Dim strFindStudent As String = "F1 ='" & row("LastName") & " " & row("FirstName") & "' AND F5='" & row("Class") & "'"
                        Dim drFindStudent() As DataRow = dt.Select(strFindStudent)
                        ' Students with AM 0 are matched by full name and class only, and are
                        ' deleted by those same keys.
                        If drFindStudent.Count = 0 Then
                            strSql = "Delete FROM Students WHERE LastName ='" & row("LastName") & "' AND FirstName='" & row("FirstName") & "' AND Class='" & row("Class") & "';"
                            RunSqlStudentChoices(strSql, 0, 0)

                            strFindStudent = "LastName='" & row("LastName") & "' AND FirstName='" & row("FirstName") & "' AND Class='" & row("Class") & "'"
                            Dim drFindStudent2() As DataRow = Students_.Select(strFindStudent)
                            For Each rim As DataRow In drFindStudent2
                                Students_.Rows.Remove(rim)
                            Next
                        End If

                    End If
                Next

                TestTable = Students_.Copy
                For Each row As DataRow In TestTable.Rows
                    ' Over-long AMs are compared by their last AM_Length characters. With
                    ' AM_Length 4, AM 123456 gives 3456, and the long row is deleted only when no
                    ' Students row has AM 3456.
                    If row("AM") <> 0 And row("AM").ToString.Length > AM_Length Then
                        Dim shortAM As Integer = Strings.Right(row("AM").ToString, AM_Length)
                        strSql = "SELECT * FROM Students WHERE AM=" & shortAM
                        Dim dt11 As DataTable = RunSqlAccessR(strSql, -10, 0)
                        If dt11.Rows.Count = 0 Then
                            strSql = "Delete FROM Students WHERE StudentID=" & row("StudentID") & ";"
                            RunSqlStudentChoices(strSql, 0, 0)

                            Dim strFindStudent As String = "StudentID=" & row("StudentID")
                            Dim drFindStudent2() As DataRow = Students_.Select(strFindStudent)
                            For Each rim As DataRow In drFindStudent2
                                Students_.Rows.Remove(rim)
                            Next
                        End If
                    End If
                Next
            End If
            ' Choices are rebuilt for every sheet row in both branches; StudentChoices was already
            ' emptied above.
            Dim counter As Integer = 0
            strSql = "INSERT INTO StudentChoices ( StudentID, Choice) VALUES "
            InsertAllowed = True
            For Each row As DataRow In dt.Rows
                Try
                    If IsDBNull(row(0)) OrElse row(0) = "ΟΝΟΜΑ" Then
                        If IsDBNull(row(1)) OrElse row(1) = "ΑΡ.ΜΗΤ." Then
                            If IsDBNull(row(2)) OrElse row(2) = "Κατεύθυνση" Then
                                If IsDBNull(row(3)) OrElse row(3) = "Είδίκευση" Then
                                    If (IsDBNull(row(4)) OrElse row(4) = "Νέο Τμήμα") Then
                                        GoTo NextRow3
                                    End If
                                End If
                            End If
                        End If
                    End If

                    Dim strSqlTmp As String
                    ' A row with an AM finds its student by AM alone. Without one, it uses names
                    ' and class, split the same way as in the student passes.
                    If Not IsDBNull(row(1)) Then
                        strSqlTmp = "AM = '" & row(1) & "'"
                    Else
                        Dim namepieces(1) As String
                        namepieces = Split(row(0), " ", 2)
                        'Get Last Name
                        Dim MLastName As String = namepieces(0)
                        'Get First Name
                        Dim MFirstName As String = ""
                        If namepieces.Length > 1 Then
                            MFirstName = namepieces(1)
                        End If

                        strSqlTmp = "LastName ='" & MLastName & "' AND FirstName='" & MFirstName & "' AND Class='" & row(4) & "'"
                    End If
                    Dim drFindStudent() As DataRow = Students_.Select(strSqlTmp)

                    Dim studID As Integer = 0
                    ' If the student is not in Students_, drFindStudent is empty and index 0
                    ' throws. The tables are then restored from the click handler's backups, the
                    ' application is restarted, and this process ends.
                    Try
                        studID = drFindStudent(0)("StudentID")
                    Catch ex As Exception
                        MsgBox("Εμφανίστηκε σφάλμα κατά την εισαγωγή των δεδομένων. Το πρόβλημα εμφανίζεται στον μαθητή: " & strSqlTmp & vbCrLf &
                               "Ίσως ο μαθητής να εμφανίζεται 2 φορές και να έχει αλλάξει ο ΑΜ ή να μήν ανήκει σε κανένα τμήμα." & vbCrLf &
                               "Παρακαλώ ελέγξετε, εκτελέστε τη διαδικασία ξανά και αν το πρόβλημα συνεχιστεί επικοινωνήστε με τον διαχειριστή του προγράμματος." & vbCrLf &
                               "Δεν έχουν γίνει αλλαγές στα δεδομένα. Η εφαρμογή θα επανεκκινήσει",
                               vbCritical, "Κρίσιμο Σφάλμα")
                        RestoreBak()
                        Process.Start("Melvirel.exe")
                        End
                    End Try

                    For Each col As DataColumn In dt.Columns
                        ' F1 to F6 are student details. Every non-null cell in any later column
                        ' becomes one (StudentID, Choice) row, so a student with choices in F7, F8
                        ' and F10 adds three rows.
                        If col.ColumnName <> "F1" And col.ColumnName <> "F2" And col.ColumnName <> "F3" And col.ColumnName <> "F4" And col.ColumnName <> "F5" And col.ColumnName <> "F6" Then
                            If Not IsDBNull(row(col)) Then
                                strSql = strSql & "('" & studID & "','" & row(col) & "'), "
                                counter += 1
                                ' As in the timetable fill, a batch is sent at 1000 rows, the most
                                ' one VALUES list accepts, and the prefix restarts.
                                If counter = 1000 Then
                                    strSql = Strings.Left(strSql, strSql.Length - 2)
                                    strSql = strSql & ";"
                                    RunSqlStudentChoices(strSql, 0, 0)
                                    strSql = "INSERT INTO StudentChoices ( StudentID, Choice) VALUES "
                                    counter = 0
                                End If
                            End If
                        End If
                    Next

                    GoTo skipNextRow3
NextRow3:
                    InsertAllowed = False
skipNextRow3:
                Catch
                    MsgBox("Παρουσιάστηκε σφάλμα. Η εφαρμογή θα συνεχίσει κανονικά", vbOKOnly, "Σφάλμα")
                End Try
            Next
            strSql = Strings.Left(strSql, strSql.Length - 2)
            strSql = strSql & ";"
            ' A counter of 0 means only the bare prefix remains. That happens when no choices were
            ' found or when the last batch held exactly 1000 rows.
            If counter > 0 Then
                RunSqlStudentChoices(strSql, 0, 0)
            End If

        Else

        End If
        ' Cells holding an empty string are not null, so they produce choices with an empty value,
        ' and those rows are removed here. This step runs even when the sheet read was empty.
        strSql = "DELETE FROM StudentChoices where Choice=''"
        RunSqlAccessR(strSql, -10, 0)
        ' Excel is checked once more at the end. Unlike in the click handler, Cancel does not
        ' return early, since the import has already finished.
        If Process.GetProcessesByName("excel").GetLength(0) > 0 Then
            If MsgBox("Η εφαρμογή Excel είναι ανοικτή. Παρακαλώ κλείστε την εφαρμογή και δοκιμάστε ξανά." & vbCrLf &
                      "Αν δεν βλέπετε την εφαρμογή Excel να τρέχει μπορεί να τρέχει στο παρασκήνιο. Βεβαιωθείτε ότι δεν το χρειάζεστε και πατήστε στο ΟΚ για να κλείσει αυτόματα.",
                       MsgBoxStyle.OkCancel, "Κλείστε την εφαρμογή Excel") = MsgBoxResult.Ok Then
                Try
                    Dim proc() As Process = Process.GetProcessesByName("excel")
                    For Each ps As Process In proc
                        ps.Kill()
                    Next
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

End Class
