' Imports teacher names, teacher timetables and student classes and choices into the database from
' files in the startup folder, then restarts the application. The click handler checks the files
' and any running Excel, copies Teachers, TimeTable, Students and StudentChoices into _bak tables,
' runs the selected loaders, fills gaps in the timetable, shows a series of follow-up dialogs,
' repairs student user mappings and finally drops the _bak copies. LoadTeachersIntoDatabase
' rebuilds Teachers from a spreadsheet while keeping the per-teacher values already held in
' Teachers_, and on failure it calls RestoreBak and ends the process. NAR releases a COM object
' and forces a garbage collection.
Partial Public Class FrmStudentChoices
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Releases a COM reference through Marshal.ReleaseComObject and ignores any exception it
    ''' throws. Because o is passed ByVal, setting it to Nothing affects only the local copy, not
    ''' the caller's variable.
    ''' </summary>
    Private Sub NAR(ByVal o As Object)

        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
            o = Nothing
        Catch ex As Exception
            o = Nothing
        Finally
            o = Nothing

            ' Runs whether or not the release succeeded, so every call forces a full collection.
            GC.Collect()

        End Try
    End Sub


    Private Sub CmdStudentClassesAndChoices_Click(sender As Object, e As EventArgs) Handles cmdStudentClassesAndChoices.Click
        Dim sqlstr As String
        Dim i As Integer
        Dim dt As DataTable
        ' Requires Program.xlsx or Program.xml, plus TimeTable.xlsx. For example, a folder with
        ' only Program.xml and TimeTable.xlsx passes, while Program.xlsx without TimeTable.xlsx
        ' fails.
        If (Not IO.File.Exists(Application.StartupPath & "\Program.xlsx") And Not IO.File.Exists(Application.StartupPath & "\Program.xml")) Or Not IO.File.Exists(Application.StartupPath & "\TimeTable.xlsx") Then
            MsgBox("Τα Excel αρχεία δεν είναι διαθέσιμα. Παρακαλώ διορθώστε και δοκιμάστε ξανά.", MsgBoxStyle.Critical, "Δεν υπάρχουν τα αρχεία")
            Exit Sub
        End If
        If MsgBox("Θέλετε σίγουρα να προχωρήσετε με αλλαγές στα δεδομένα;", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Αλλαγή δεδομένων") = MsgBoxResult.Yes Then
            ' At this point no table has been copied or changed, so Cancel leaves the data
            ' untouched. The Try wraps the whole loop, so if one Kill throws, the remaining Excel
            ' processes are skipped and the error is silently ignored.
            If Process.GetProcessesByName("excel").GetLength(0) > 0 Then
                If MsgBox("Η εφαρμογή Excel είναι ανοικτή. Παρακαλώ κλείστε την εφαρμογή και δοκιμάστε ξανά." & vbCrLf & "Αν δεν βλέπετε την εφαρμογή Excel να τρέχει μπορεί να τρέχει στο παρασκήνιο. Βεβαιωθείτε ότι δεν το χρειάζεστε και πατήστε στο ΟΚ για να κλείσει αυτόματα.", MsgBoxStyle.OkCancel, "Κλείστε την εφαρμογή Excel") = MsgBoxResult.Ok Then
                    Try
                        For Each MyProc As Process In Process.GetProcessesByName("excel")
                            MyProc.Kill()
                        Next
                    Catch ex As Exception

                    End Try
                Else
                    Exit Sub
                End If
            End If
            ' Each of the four tables follows the same pattern: drop an existing user table of the
            ' _bak name, then recreate it with SELECT INTO. SELECT INTO fails when the target
            ' table already exists, which is why the drop must come first.
            sqlstr = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[Teachers_bak]') AND TYPE IN (N'U')"
            dt = RunSqlStudentChoices(sqlstr, 0, 0)
            If dt.Rows.Count = 1 Then
                sqlstr = "DROP TABLE Teachers_bak"
                RunSqlStudentChoices(sqlstr, 0, 0)
            End If
            sqlstr = "SELECT * INTO Teachers_bak FROM teachers"
            RunSqlStudentChoices(sqlstr, 0, 0)
            sqlstr = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[TimeTable_bak]') AND TYPE IN (N'U')"
            dt = RunSqlStudentChoices(sqlstr, 0, 0)
            If dt.Rows.Count = 1 Then
                sqlstr = "DROP TABLE TimeTable_bak"
                RunSqlStudentChoices(sqlstr, 0, 0)
            End If
            sqlstr = "SELECT * INTO TimeTable_bak FROM TimeTable"
            RunSqlStudentChoices(sqlstr, 0, 0)
            sqlstr = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[Students_bak]') AND TYPE IN (N'U')"
            dt = RunSqlStudentChoices(sqlstr, 0, 0)
            If dt.Rows.Count = 1 Then
                sqlstr = "DROP TABLE Students_bak"
                RunSqlStudentChoices(sqlstr, 0, 0)
            End If
            sqlstr = "SELECT * INTO Students_bak FROM Students"
            ' This copy passes 60 as the third argument, while the other copies pass 0.
            RunSqlStudentChoices(sqlstr, 0, 60)
            sqlstr = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[StudentChoices_bak]') AND TYPE IN (N'U')"
            dt = RunSqlStudentChoices(sqlstr, 0, 0)
            If dt.Rows.Count = 1 Then
                sqlstr = "DROP TABLE StudentChoices_bak"
                RunSqlStudentChoices(sqlstr, 0, 0)
            End If
            sqlstr = "SELECT * INTO StudentChoices_bak FROM StudentChoices"
            RunSqlStudentChoices(sqlstr, 0, 0)
            Cursor = Cursors.WaitCursor
            ' The rbOrologio radio button chooses the source for teacher names. The teacher
            ' timetable is loaded only on the rbOrologio path.
            If chkTeacherNames.Checked Then
                If rbOrologio.Checked Then
                    LoadTeachersIntoDatabase()
                Else
                    LoadTeachersIntoDatabaseFromAsc()
                End If
            End If

            If chkTeacherTimeTable.Checked Then
                If rbOrologio.Checked Then
                    CmdLoadTeacherProgramFromExcel()
                End If
            End If

            If chkStudentNamesClassesChoices.Checked Then
                ' Excel is checked again before the student import. Cancelling here restores the
                ' tables from the backups taken above and then returns.
                If Process.GetProcessesByName("excel").GetLength(0) > 0 Then
                    If MsgBox("Η εφαρμογή Excel είναι ανοικτή. Παρακαλώ κλείστε την εφαρμογή και δοκιμάστε ξανά." & vbCrLf & "Αν δεν βλέπετε την εφαρμογή Excel να τρέχει μπορεί να τρέχει στο παρασκήνιο. Βεβαιωθείτε ότι δεν το χρειάζεστε και πατήστε στο ΟΚ για να κλείσει αυτόματα.", MsgBoxStyle.OkCancel, "Κλείστε την εφαρμογή Excel") = MsgBoxResult.Ok Then
                        Try
                            For Each MyProc As Process In Process.GetProcessesByName("excel")
                                MyProc.Kill()
                            Next
                        Catch ex As Exception

                        End Try
                    Else
                        RestoreBak()
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                End If
                LoadMathitesTmhmataChoices()
                frmEditStudentsSynd.CommitChangesInSynds()
            End If
            ' Replacing the class responsibilities is offered only on the non-rbOrologio path, and
            ' only after any student import has finished.
            If chkTeacherNames.Checked Then
                If rbOrologio.Checked = False Then
                    If MsgBox("Θέλετε να αντικατασταθούν οι υπευθυνότητες τμημάτων με αυτές που υπάρχουν στο αρχείο;" & vbCrLf & "Αν επιλέξετε Yes θα διαγραφούν μόνο οι υπεύθυνοι καθηγητές τμημάτων (όχι άλλες υπευθυνότητες όπως ΒΔ) και θα αντικατασταθούν με αυτές που βρίσκονται στο αρχείο.", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Υπεύθυνοι Τμημάτων") = MsgBoxResult.Yes Then
                        LoadTeachersYpeythinousIntoDatabaseFromAsc()
                    End If
                End If
            End If

            ' The LINQ queries below read TimeTable_ and Teachers_ after these two calls. Days,
            ' Periods and teacher names are each made distinct, so each slot is checked once.
            CopyTableTimeTable_()
            CopyTableTeachers_()
            Dim Days = (From TimeTable In TimeTable_
                        Select TimeTable("Day")).Distinct.ToList
            Dim Periods = (From TimeTable In TimeTable_
                         Select TimeTable("Period")).Distinct.ToList
            Dim TeachersToAdd = (From Teachers In Teachers_
                                 Order By Teachers("FullName")
                                 Select Teachers("FullName")).Distinct.ToList
            i = 0
            sqlstr = "INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES "

            ' teacherToAdd iterates teacher names. The loops add one row with an empty subject, TmSynd and
            ' room for every missing teacher/day/period slot. For example, 30 teachers × 5 days ×
            ' 7 periods gives 1050 slots; with 1000 present, 50 rows are inserted.
            For Each teacherToAdd In TeachersToAdd
                For Each Period In Periods
                    For Each Day In Days
                        ' For each slot, this query scans the whole TimeTable_ table. The work
                        ' therefore grows with teachers × periods × days × timetable rows.
                        Dim ValuesExist = (From TimeTable In TimeTable_
                                        Where TimeTable("TeacherName") = teacherToAdd And TimeTable("Day") = Day And TimeTable("Period") = Period
                                        Select TimeTable("TeacherName")).Distinct.ToList
                        If ValuesExist.Count = 0 Then
                            ' Apostrophes are doubled so that names containing a quote stay inside
                            ' the SQL string literal.
                            sqlstr &= "('" & Replace(teacherToAdd.ToString, "'", "''") & "', '" & Replace(Day.ToString, "'", "''") & "', '" & Replace(Period.ToString, "'", "''") & "', '" & "" & "', '" & "" & "', '" & "" & "'), "
                            i += 1
                            ' SQL Server accepts at most 1000 row value expressions in one INSERT
                            ' ... VALUES. The batch is therefore sent at 1000 rows, and the
                            ' statement text is reset together with the counter.
                            If i = 1000 Then
                                ' Drops the trailing ", " left after the last row tuple.
                                sqlstr = Strings.Left(sqlstr, sqlstr.Length - 2)
                                sqlstr &= ";"
                                RunSqlStudentChoices(sqlstr, 0, 0)
                                sqlstr = "INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES "
                                i = 0
                            End If
                        End If
                    Next
                Next
            Next
            ' When i is 0, the trim cuts into "VALUES ", but that statement is never run because
            ' the check below skips it.
            sqlstr = Strings.Left(sqlstr, sqlstr.Length - 2)
            sqlstr &= ";"
            If i > 0 Then
                RunSqlStudentChoices(sqlstr, 0, 0)
            End If

            ' The four dialogs run modally one after another, and each is disposed once it closes.
            ' The cursor switches between default and wait around them.
            With frmRemoveNonTeachers
                .ShowDialog()
                .Dispose()

            End With

            Cursor = Cursors.Default
            With FrmOrphanEntries
                .ShowDialog()
                .Dispose()
            End With
            Cursor = Cursors.WaitCursor
            With frmOrphanTests
                .ShowDialog()
                .Dispose()
            End With
            Cursor = Cursors.Default
            With frmIncompleteTimeTable
                .ShowDialog()
                .Dispose()
            End With

            ' Users are deleted before their mappings because the user IDs are found through those
            ' mappings. Reversing the order would leave the orphaned users with nothing to match.
            sqlstr = "DELETE FROM [tblStudentUsers] WHERE tblStudentUsersID IN (SELECT [UserID] FROM [tblStudentUsers_UserMappings] WHERE StudentAM NOT IN (SELECT [AM] FROM [Students]))"
            RunSqlAccessR(sqlstr, -10, 0)
            sqlstr = "DELETE FROM [tblStudentUsers_UserMappings] WHERE StudentAM NOT IN (SELECT [AM] FROM [Students])"
            RunSqlAccessR(sqlstr, -10, 0)
            ' Mappings that remain after the delete get their StudentID refreshed from Students
            ' through a match on AM. This matters because Students may have been reloaded with new
            ' IDs.
            sqlstr = "UPDATE tblStudentUsers_UserMappings 
   SET tblStudentUsers_UserMappings.StudentID = Students.StudentID 
   FROM tblStudentUsers_UserMappings  INNER JOIN  Students ON tblStudentUsers_UserMappings.StudentAM = Students.AM"
            RunSqlAccessR(sqlstr, -10, 0)

            ' The import succeeded, so the _bak copies taken at the start are dropped again.
            sqlstr = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[Teachers_bak]') AND TYPE IN (N'U')"
            dt = RunSqlStudentChoices(sqlstr, 0, 0)
            If dt.Rows.Count = 1 Then
                sqlstr = "DROP TABLE Teachers_bak"
                RunSqlStudentChoices(sqlstr, 0, 0)
            End If

            sqlstr = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[TimeTable_bak]') AND TYPE IN (N'U')"
            dt = RunSqlStudentChoices(sqlstr, 0, 0)
            If dt.Rows.Count = 1 Then
                sqlstr = "DROP TABLE TimeTable_bak"
                RunSqlStudentChoices(sqlstr, 0, 0)
            End If

            sqlstr = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[Students_bak]') AND TYPE IN (N'U')"
            dt = RunSqlStudentChoices(sqlstr, 0, 0)
            If dt.Rows.Count = 1 Then
                sqlstr = "DROP TABLE Students_bak"
                RunSqlStudentChoices(sqlstr, 0, 0)
            End If

            sqlstr = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[StudentChoices_bak]') AND TYPE IN (N'U')"
            dt = RunSqlStudentChoices(sqlstr, 0, 0)
            If dt.Rows.Count = 1 Then
                sqlstr = "DROP TABLE StudentChoices_bak"
                RunSqlStudentChoices(sqlstr, 0, 0)
            End If


            MsgBox("Οι πληροφορίες έχουν καταχωρηθεί με επιτυχία." & vbCrLf & "Η εφαρμογή θα επανεκκινήσει.", MsgBoxStyle.Information, "Επιτυχία")
            Close()
            ' Starts the executable again from the working directory. The End statement that
            ' follows stops the current process immediately, so no further code in the form runs.
            Process.Start("Melvirel.exe")
            End
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the Teachers table from the names in a spreadsheet and keeps the existing values
    ''' for names that already appear in Teachers_. Any exception triggers RestoreBak and then ends
    ''' the whole application.
    ''' </summary>
    Private Sub LoadTeachersIntoDatabase()
        Try
            Dim dicPmp As New Dictionary(Of String, String)
            Dim dicTotSub As New Dictionary(Of String, Integer)
            Dim dicTPforSub As New Dictionary(Of String, Integer)
            Dim dicTPforSub2 As New Dictionary(Of String, Integer)
            Dim dicNoSubs As New Dictionary(Of String, Boolean)
            ' Keys are trimmed full names. When a name occurs twice, only the first row is used,
            ' because the later ones are skipped once any dictionary holds that key.
            For Each dr As DataRow In Teachers_.Rows
                Dim FullName As String = Trim(dr.Item("FullName").ToString)
                If dicPmp.ContainsKey(FullName) Or dicTotSub.ContainsKey(FullName) Or dicTPforSub.ContainsKey(FullName) Or dicTPforSub2.ContainsKey(FullName) Or dicNoSubs.ContainsKey(FullName) Then Continue For
                ' PMP is stored only when it is non-empty, so a teacher with a blank PMP falls
                ' back to "" below, the same as an unknown teacher.
                If dr.Item("PMP").ToString.Length > 0 Then dicPmp.Add(FullName, dr.Item("PMP"))
                dicTotSub.Add(FullName, dr.Item("TotSub"))
                dicTPforSub.Add(FullName, dr.Item("TPforSub"))
                dicTPforSub2.Add(FullName, dr.Item("TPforSub2"))
                dicNoSubs.Add(FullName, dr.Item("NoSubs"))
            Next
            Dim sqlstr As String
            ' Reads column F1 as FullName from the rows where F3 is not a single space, sorted by
            ' name. RunSqlExcel decides which workbook is queried.
            sqlstr = "SELECT `Sheet1$`.F1 AS FullName FROM `Sheet1$` `Sheet1$` WHERE (`Sheet1$`.F3<>' ') ORDER BY `Sheet1$`.F1"
            Dim dt As DataTable = RunSqlExcel(sqlstr)

            ' All teachers are deleted even when the spreadsheet returns no rows. In that case
            ' Teachers stays empty.
            sqlstr = "DELETE FROM Teachers;"
            RunSqlStudentChoices(sqlstr, 0, 0)
            ' After a DELETE on a table that held rows, reseeding to 0 makes the next inserted
            ' identity value 1.
            sqlstr = "DBCC CHECKIDENT(Teachers, RESEED, 0);"
            RunSqlStudentChoices(sqlstr, 0, 0)
            If dt.Rows.Count > 0 Then

                sqlstr = "INSERT INTO Teachers (PMP, FullName, TotSub,TPforSub, NoSubs,TPforSub2  ) VALUES "
                For Each dr As DataRow In dt.Rows
                    Dim FullName As String = Trim(dr.Item("FullName").ToString)
                    Dim pmp As String = If(dicPmp.ContainsKey(FullName), dicPmp(FullName), "")
                    ' New names get the defaults. For example, a name missing from Teachers_ is
                    ' inserted with PMP '', TotSub 7 and zero for TPforSub, NoSubs and TPforSub2.
                    Dim TotSub As Integer = If(dicTotSub.ContainsKey(FullName), dicTotSub(FullName), 7)
                    Dim TPforSub As Integer = If(dicTPforSub.ContainsKey(FullName), dicTPforSub(FullName), 0)
                    Dim TPforSub2 As Integer = If(dicTPforSub2.ContainsKey(FullName), dicTPforSub2(FullName), 0)
                    Dim NoSubs As Integer = If(dicNoSubs.ContainsKey(FullName), dicNoSubs(FullName), 0)
                    ' Every spreadsheet row becomes one tuple in a single multi-row INSERT, and
                    ' the column order here matches the column list above. Only the two text
                    ' values are quoted and apostrophe-escaped.
                    sqlstr &= "('" & Replace(pmp, "'", "''") & "', '" & Replace(FullName, "'", "''") & "', " & TotSub & ", " & TPforSub & ", " & NoSubs & ", " & TPforSub2 & "), "
                Next

                sqlstr = Strings.Left(sqlstr, sqlstr.Length - 2)
                sqlstr &= ";"
                RunSqlStudentChoices(sqlstr, 0, 0)
            End If
        Catch ex As Exception
            ' The first box shows the raw error. The second tells the user the application will
            ' close, and then RestoreBak is called before End ends the process.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "Error: " & Err.Number)
            MsgBox("Παρουσιάστηκε κρίσιμο σφάλμα και η εφαρμογή θα τερματιστεί." & vbCrLf & "Ξεκινήστε ξανά την εφαρμογή. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με τον υπεύθυνο του προγράμματος." & vbCrLf & "Δεν έχουν γίνει αλλαγές στα δεδομένα", MsgBoxStyle.Critical, "Κρίσιμο Σφάλμα")
            RestoreBak()
            End
        End Try

    End Sub


End Class
