' Generates one Word evaluation document per support student for each chosen teacher, and writes
' all files into a single folder picked once through a save dialog. Each method gathers teacher
' names, reads the school settings, the director's title and the current term, then runs one
' timetable query per teacher and passes each resulting row to CreateAndFormatWordDocument. The
' two methods differ in their entry condition and in where the teacher names come from. Two
' progress bars and a label track teachers and students while files are written. A final message
' box reports success, cancellation or that there was no data.
Imports System.IO

Partial Public Class frmStudentSpecialNeeds
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Proceeds only when TabPage2 is visible and dgvTeachers has a current row, then iterates
    ''' dgvTeachers.SelectedRows directly, so the teacher names come from that selection whichever
    ''' grid is visible.
    ''' </summary>
    Private Sub fillWordDocument_Axiologisi_stirixis_TEMP()

        Dim Dgv_teachers As New List(Of String)
        Dim currentDgv As DataGridView = VisibleDgv() 'Returns the Visible DataGridView or Nothing, if both are not visible!

        If Not IsNothing(currentDgv) Then 'If I have selected a student or teacher!!
            Select Case currentDgv.Name
                Case dgvSpecialNeedsStudents_perTeacher.Name
                    For Each row As DataGridViewRow In dgvTeachers.SelectedRows
                        Dgv_teachers.Add(row.Cells("Καθηγητής").Value)
                    Next
                Case dgvMyStudents.Name
                    Dgv_teachers.Add(MyModule.TeacherName)
            End Select
        End If

        Dim boMsgbox As Boolean
        Dim SchoolName, SchoolYear, class_, AMLastNameFirstName, SpecialNeed, TeacherName, backgr As String

        ' With no current row, or with the tab hidden, nothing happens and no message box appears.
        If TabPage2.Visible And Not IsNothing(dgvTeachers.CurrentRow) Then


            boMsgbox = False


            SchoolName = ""
            SchoolYear = ""
            class_ = ""
            backgr = "Α"
            AMLastNameFirstName = ""
            SpecialNeed = ""
            TeacherName = ""
            Dim Directors_gender = "Διευθυντή/τριας"
            Dim Σήμερα As String = GetDateTimeFromSQLServer.ToString("dd/MM/yyyy")

            ' Each settings row is projected to its four columns; only the first row is read
            ' below, so any further rows are ignored.
            Dim SettingsCollection = From Settings In Settings_.AsEnumerable
                                     Select New With {.SchoolName = Settings("SchoolName"), .SchoolYear = Settings("SchoolYear"), .SchoolDistrict = Settings("SchoolDistrict"), .Syndetiki = Settings("Syndetiki")}


            ' An empty settings table stops the method before any query, dialog or progress bar
            ' change.
            If SettingsCollection.Count = 0 Then
                MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." &
                       vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
                Exit Sub
            End If

            SchoolName = SettingsCollection(0).SchoolName
            SchoolYear = SettingsCollection(0).SchoolYear
            ' A district code missing from CypDistrictDic gives an empty District rather than an
            ' exception from Item.
            If CypDistrictDic.ContainsKey(SettingsCollection(0).SchoolDistrict) Then
                District = CypDistrictDic.Item(SettingsCollection(0).SchoolDistrict)
            Else
                District = ""
            End If
            Syndetiki = SettingsCollection(0).Syndetiki

            ' tblExtraDuties_ is filled on demand so that the director query below never runs
            ' against Nothing.
            If IsNothing(tblExtraDuties_) Then
                CopyTabletblExtraDuties_()
            End If

            ' Reads the approved extra-duty rows with dtType 16, whose dtClass value selects the
            ' director's title.
            Dim FileDgvAdd = From dt In tblExtraDuties_.AsEnumerable Where dt("dtApproved") And dt("dtType") = 16
                             Select dt("dtClass")

            ' With no matching row the neutral default title stays; otherwise only the first row
            ' counts, and any value other than "Γυναίκα" gives the male title.
            If FileDgvAdd.Count > 0 Then
                If FileDgvAdd.FirstOrDefault = "Γυναίκα" Then
                    Directors_gender = "Διευθύντρια"
                Else
                    Directors_gender = "Διευθυντής"
                End If
            End If


            ' SemestersDic is reloaded before the lookups; Item throws if any of the six keys is
            ' absent.
            LoadNewSemestersDic()
            Dim FirstDayA_Trimester As Date = SemestersDic.Item("A_Start")
            Dim LastDayA_Trimester As Date = SemestersDic.Item("A_End")
            Dim FirstDayB_Trimester As Date = SemestersDic.Item("B_Start")
            Dim LastDayB_Trimester As Date = SemestersDic.Item("B_End")
            Dim FirstDayChristmasVacations As Date = SemestersDic.Item("Christmas_Start")
            Dim LastDayChristmasVacations As Date = SemestersDic.Item("Christmas_End")
            Dim Today As Date = GetDateTimeFromSQLServer()

            'School year start and end
            Dim str As String() = Split(SettingsCollection(0).SchoolYear, "-")

            'Set the term from the current date
            If GetDateTimeFromSQLServer().Date > LastDayA_Trimester.Date Then
                ' The term letter depends only on the server date compared with the end of the
                ' first term. If A_End is the 20th and today is the 21st of that month, Β is
                ' chosen. On the 20th itself Α stays, because the test is strictly greater and
                ' .Date drops the times.
                backgr = "Β"
            Else
                backgr = "Α"
            End If

            Dim FolderPath As String = ""
            Dim boCreateWordOK As Boolean = True
            Dim HasData As Boolean = False
            Dim SaveDialogWasShown As Boolean = False
            ' The teacher bar advances one step per selected row, so its Maximum equals the
            ' selection count and is reached after the last teacher.
            pbSelectedTeachersToPrint.Value = 0
            pbSelectedTeachersToPrint.Maximum = dgvTeachers.SelectedRows.Count
            For Each row As DataGridViewRow In dgvTeachers.SelectedRows
                TeacherName = row.Cells("Καθηγητής").Value
                ' The inner set takes students whose AM is longer than AM_Length and starts with
                ' 1, joined to the timetable entries whose TmSynd equals their class. The outer
                ' join then finds the student whose AM equals the last AM_Length characters. With
                ' AM_Length 4, an inner AM of 11234 matches student 1234, whose Class is returned.
                ' Single quotes in the teacher name are doubled so the name stays one SQL literal.
                Dim sqlΠαίρνει As String = "SELECT Students.AM, Students.LastName, Students.FirstName, TeacherName, Class, Subject FROM (
SELECT DISTINCT AM, LastName, FirstName,TeacherName,Subject,TmSynd FROM TimeTable JOIN Students ON Class=TmSynd WHERE LEN(AM)>" & AM_Length & " AND LEFT(AM,1)=1 AND TeacherName = '" & Replace(TeacherName, "'", "''") & "' ) AS SetA
JOIN
Students ON Students.AM=RIGHT(SetA.AM," & AM_Length & ")
ORDER BY Class, SetA.LastName, SetA.FirstName"

                ' Whenever the per-teacher student grid has a current row, the query is narrowed
                ' to that student's AM, compared against the trailing AM_Length characters. Each
                ' teacher then yields only that student's rows.
                If Not IsNothing(dgvSpecialNeedsStudents_perTeacher.CurrentRow) Then
                    Dim selectedStudentSN_AM As String = dgvSpecialNeedsStudents_perTeacher.CurrentRow.Cells("ΑΜ").Value
                    sqlΠαίρνει = "SELECT Students.AM, Students.LastName, Students.FirstName, TeacherName, Class, Subject FROM (
SELECT DISTINCT AM, LastName, FirstName,TeacherName,Subject,TmSynd FROM TimeTable JOIN Students ON Class=TmSynd WHERE LEN(AM)>" & AM_Length & " AND LEFT(AM,1)=1 AND TeacherName = '" & Replace(TeacherName, "'", "''") & "' AND RIGHT(AM," & AM_Length & ")=" & selectedStudentSN_AM & " ) AS SetA
JOIN
Students ON Students.AM=RIGHT(SetA.AM," & AM_Length & ")
ORDER BY Class, SetA.LastName, SetA.FirstName"
                End If
                Dim tb As DataTable = RunSqlAccessR(sqlΠαίρνει, -10, 0)

                pbSelectedTeachersToPrint.Visible = True
                pbSelectedTeachersToPrint.Value += 1
                ' A teacher with no rows skips the dialog and file creation but still advances the
                ' teacher bar.
                If tb.Rows.Count > 0 Then
                    ' The dialog opens once, for the first teacher who has rows, and suggests that
                    ' teacher's file name. Only the chosen folder is kept, and every later file
                    ' goes there.
                    If Not SaveDialogWasShown Then
                        SaveDialogWasShown = True

                        Using dlg = New SaveFileDialog
                            dlg.Title = "Επιλέξτε το φάκελο για αποθήκευση"
                            dlg.Filter = "DOCX Files (*.docx)|*.docx"
                            dlg.FileName = String.Format("{0}.docx", TeacherName)

                            ' Cancelling leaves boCreateWordOK False for the rest of the loop, so
                            ' no teacher gets files. The loop still queries the remaining
                            ' teachers, and boMsgbox True makes the final message report the
                            ' cancellation.
                            If Not dlg.ShowDialog() = DialogResult.OK Then
                                boCreateWordOK = False
                                boMsgbox = True
                            Else
                                FolderPath = dlg.FileName
                                FolderPath = Path.GetDirectoryName(FolderPath)
                            End If
                        End Using
                    End If

                    ' Both flags are checked because later teachers arrive with SaveDialogWasShown
                    ' already True and rely on the earlier folder choice.
                    If SaveDialogWasShown And boCreateWordOK Then
                        boMsgbox = True
                        pbSelectedStudentsToPrint.Maximum = tb.Rows.Count
                        pbSelectedStudentsToPrint.Value = 0
                        For Each TmRow As DataRow In tb.Rows
                            pbSelectedStudentsToPrint.Visible = True
                            pbSelectedStudentsToPrint.Value += 1

                            Dim IsLastFile As Boolean = False
                            ' IndexOf gives the row's position within this teacher's table, so
                            ' IsLastFile marks the last student of each teacher, not of the whole
                            ' run.
                            If tb.Rows.IndexOf(TmRow) = tb.Rows.Count - 1 Then
                                IsLastFile = True
                            End If

                            class_ = TmRow("Class").ToString
                            AMLastNameFirstName = TmRow("AM").ToString & " " & TmRow("LastName").ToString & " " & TmRow("FirstName").ToString
                            SpecialNeed = TmRow("Subject").ToString


                            ' The path joins folder, teacher and the AM-plus-name string. For
                            ' example, folder D:\Out, teacher T and student "1234 L F" give
                            ' D:\Out\T - 1234 L F.docx. Two rows with the same teacher, AM and
                            ' names but different subjects produce the same path for both calls.
                            Dim TempFilename As String = FolderPath & "\" & TeacherName & " - " & AMLastNameFirstName & ".docx"
                            lblPrintingMessage.Text = "Εκτύπωση " & TeacherName & " - " & AMLastNameFirstName & ".docx"
                            lblPrintingMessage.Visible = True
                            ' The term letter, date string and director title computed above are
                            ' shared by every document. District and Syndetiki carry the values
                            ' assigned from the settings row.
                            CreateAndFormatWordDocument(TempFilename, SchoolName, SchoolYear, class_, backgr, AMLastNameFirstName, SpecialNeed, TeacherName, Syndetiki, District, Directors_gender, Σήμερα, IsLastFile)
                        Next
                        pbSelectedStudentsToPrint.Visible = False
                    End If
                End If
                ' The bar is hidden after each teacher and shown again at the next iteration, so
                ' it disappears once the loop ends.
                pbSelectedTeachersToPrint.Visible = False
            Next
            lblPrintingMessage.Visible = False

            ' boMsgbox is True only after a cancelled dialog or after files were written.
            ' Otherwise no teacher had rows, and the no-data message appears.
            If boMsgbox = True Then
                If boCreateWordOK = True Then
                    MessageBox.Show(String.Format("Το/α αρχείο/α δημιουργήθηκε/καν με επιτυχία: {0}", FolderPath),
               "Επιτυχία", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Η διαδικασία δημιουργίας αρχείου ακυρώθηκε.", "Ακύρωση",
               MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Δεν βρέθηκαν δεδομένα για εκτύπωση. " &
           "Οι καθηγητές/τριες που επιλέξατε δεν διδάσκουν σε τμήματα του προγράμματος στήριξης ή δεν διδάσκουν μάθημα στήριξης στον επιλεγμένο μαθητή.", "Εκτύπωση",
           MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the teacher list from the grid that VisibleDgv reports. It holds every selected
    ''' teacher when the per-teacher student grid is visible, the single name in
    ''' MyModule.TeacherName when dgvMyStudents is visible, and nobody when neither grid is visible.
    ''' </summary>
    Private Sub fillWordDocument_Axiologisi_stirixis()

        Dim Dgv_teachers As New List(Of String)
        Dim currentDgv As DataGridView = VisibleDgv() 'Returns the Visible DataGridView or Nothing, if both are not visible!

        If Not IsNothing(currentDgv) Then 'If I have selected a student or teacher!!
            Select Case currentDgv.Name
                Case dgvSpecialNeedsStudents_perTeacher.Name
                    For Each row As DataGridViewRow In dgvTeachers.SelectedRows
                        Dgv_teachers.Add(row.Cells("Καθηγητής").Value)
                    Next
                Case dgvMyStudents.Name
                    Dgv_teachers.Add(MyModule.TeacherName)
            End Select
        End If

        Dim boMsgbox As Boolean
        Dim SchoolName, SchoolYear, class_, AMLastNameFirstName, SpecialNeed, TeacherName, backgr As String

        ' An empty list ends the method silently, with no message box.
        If Dgv_teachers.Count > 0 Then
            boMsgbox = False


            SchoolName = ""
            SchoolYear = ""
            class_ = ""
            backgr = "Α"
            AMLastNameFirstName = ""
            SpecialNeed = ""
            TeacherName = ""
            Dim Directors_gender = "Διευθυντή/τριας"
            ' The date comes from the server clock in day/month/year form with two-digit day and
            ' month, and the same string goes into every document of this run.
            Dim Σήμερα As String = GetDateTimeFromSQLServer.ToString("dd/MM/yyyy")

            Dim SettingsCollection = From Settings In Settings_.AsEnumerable
                                     Select New With {.SchoolName = Settings("SchoolName"), .SchoolYear = Settings("SchoolYear"), .SchoolDistrict = Settings("SchoolDistrict"), .Syndetiki = Settings("Syndetiki")}


            If SettingsCollection.Count = 0 Then
                MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." &
                       vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
                Exit Sub
            End If

            SchoolName = SettingsCollection(0).SchoolName
            SchoolYear = SettingsCollection(0).SchoolYear
            If CypDistrictDic.ContainsKey(SettingsCollection(0).SchoolDistrict) Then
                District = CypDistrictDic.Item(SettingsCollection(0).SchoolDistrict)
            Else
                District = ""
            End If
            Syndetiki = SettingsCollection(0).Syndetiki

            If IsNothing(tblExtraDuties_) Then
                CopyTabletblExtraDuties_()
            End If

            Dim FileDgvAdd = From dt In tblExtraDuties_.AsEnumerable Where dt("dtApproved") And dt("dtType") = 16
                             Select dt("dtClass")

            If FileDgvAdd.Count > 0 Then
                If FileDgvAdd.FirstOrDefault = "Γυναίκα" Then
                    Directors_gender = "Διευθύντρια"
                Else
                    Directors_gender = "Διευθυντής"
                End If
            End If


            LoadNewSemestersDic()
            Dim FirstDayA_Trimester As Date = SemestersDic.Item("A_Start")
            Dim LastDayA_Trimester As Date = SemestersDic.Item("A_End")
            Dim FirstDayB_Trimester As Date = SemestersDic.Item("B_Start")
            Dim LastDayB_Trimester As Date = SemestersDic.Item("B_End")
            Dim FirstDayChristmasVacations As Date = SemestersDic.Item("Christmas_Start")
            Dim LastDayChristmasVacations As Date = SemestersDic.Item("Christmas_End")
            Dim Today As Date = GetDateTimeFromSQLServer()

            'School year start and end
            Dim str As String() = Split(SettingsCollection(0).SchoolYear, "-")

            'Set the term from the current date
            If GetDateTimeFromSQLServer().Date > LastDayA_Trimester.Date Then
                backgr = "Β"
            Else
                backgr = "Α"
            End If

            Dim FolderPath As String = ""
            Dim boCreateWordOK As Boolean = True
            Dim HasData As Boolean = False
            Dim SaveDialogWasShown As Boolean = False
            pbSelectedTeachersToPrint.Value = 0
            ' The bar's Maximum is the list length, so for dgvMyStudents it has a single step.
            pbSelectedTeachersToPrint.Maximum = Dgv_teachers.Count
            ' Teachers are processed in list order, which for a selection follows
            ' dgvTeachers.SelectedRows. That order decides whose name the save dialog suggests.
            For Each teacher As String In Dgv_teachers
                TeacherName = teacher
                Dim sqlΠαίρνει As String = "SELECT Students.AM, Students.LastName, Students.FirstName, TeacherName, Class, Subject FROM (
SELECT DISTINCT AM, LastName, FirstName,TeacherName,Subject,TmSynd FROM TimeTable JOIN Students ON Class=TmSynd WHERE LEN(AM)>" & AM_Length & " AND LEFT(AM,1)=1 AND TeacherName = '" & Replace(TeacherName, "'", "''") & "' ) AS SetA
JOIN
Students ON Students.AM=RIGHT(SetA.AM," & AM_Length & ")
ORDER BY Class, SetA.LastName, SetA.FirstName"

                ' The student filter applies whichever grid is visible, as long as
                ' dgvSpecialNeedsStudents_perTeacher has a current row.
                If Not IsNothing(dgvSpecialNeedsStudents_perTeacher.CurrentRow) Then
                    Dim selectedStudentSN_AM As String = dgvSpecialNeedsStudents_perTeacher.CurrentRow.Cells("ΑΜ").Value
                    sqlΠαίρνει = "SELECT Students.AM, Students.LastName, Students.FirstName, TeacherName, Class, Subject FROM (
SELECT DISTINCT AM, LastName, FirstName,TeacherName,Subject,TmSynd FROM TimeTable JOIN Students ON Class=TmSynd WHERE LEN(AM)>" & AM_Length & " AND LEFT(AM,1)=1 AND TeacherName = '" & Replace(TeacherName, "'", "''") & "' AND RIGHT(AM," & AM_Length & ")=" & selectedStudentSN_AM & " ) AS SetA
JOIN
Students ON Students.AM=RIGHT(SetA.AM," & AM_Length & ")
ORDER BY Class, SetA.LastName, SetA.FirstName"
                End If
                Dim tb As DataTable = RunSqlAccessR(sqlΠαίρνει, -10, 0)

                pbSelectedTeachersToPrint.Visible = True
                pbSelectedTeachersToPrint.Value += 1
                If tb.Rows.Count > 0 Then
                    ' A teacher whose query returns rows after a cancelled dialog does not reopen
                    ' it, because SaveDialogWasShown is already True.
                    If Not SaveDialogWasShown Then
                        SaveDialogWasShown = True

                        Using dlg = New SaveFileDialog
                            dlg.Title = "Επιλέξτε το φάκελο για αποθήκευση"
                            dlg.Filter = "DOCX Files (*.docx)|*.docx"
                            dlg.FileName = String.Format("{0}.docx", TeacherName)

                            If Not dlg.ShowDialog() = DialogResult.OK Then
                                boCreateWordOK = False
                                boMsgbox = True
                            Else
                                FolderPath = dlg.FileName
                                FolderPath = Path.GetDirectoryName(FolderPath)
                            End If
                        End Using
                    End If

                    If SaveDialogWasShown And boCreateWordOK Then
                        boMsgbox = True
                        pbSelectedStudentsToPrint.Maximum = tb.Rows.Count
                        pbSelectedStudentsToPrint.Value = 0
                        For Each TmRow As DataRow In tb.Rows
                            pbSelectedStudentsToPrint.Visible = True
                            pbSelectedStudentsToPrint.Value += 1

                            Dim IsLastFile As Boolean = False
                            If tb.Rows.IndexOf(TmRow) = tb.Rows.Count - 1 Then
                                IsLastFile = True
                            End If

                            class_ = TmRow("Class").ToString
                            AMLastNameFirstName = TmRow("AM").ToString & " " & TmRow("LastName").ToString & " " & TmRow("FirstName").ToString
                            SpecialNeed = TmRow("Subject").ToString


                            Dim TempFilename As String = FolderPath & "\" & TeacherName & " - " & AMLastNameFirstName & ".docx"
                            lblPrintingMessage.Text = "Εκτύπωση " & TeacherName & " - " & AMLastNameFirstName & ".docx"
                            lblPrintingMessage.Visible = True
                            ' Each row produces one call, in the query's order of class, then last
                            ' name and first name.
                            CreateAndFormatWordDocument(TempFilename, SchoolName, SchoolYear, class_, backgr, AMLastNameFirstName, SpecialNeed, TeacherName, Syndetiki, District, Directors_gender, Σήμερα, IsLastFile)
                        Next
                        pbSelectedStudentsToPrint.Visible = False
                    End If
                End If
                pbSelectedTeachersToPrint.Visible = False
            Next
            lblPrintingMessage.Visible = False

            ' boMsgbox is set only once some teacher has rows. If every listed teacher lacks
            ' support classes, the run ends in the no-data message even though the loop ran.
            If boMsgbox = True Then
                If boCreateWordOK = True Then
                    MessageBox.Show(String.Format("Το/α αρχείο/α δημιουργήθηκε/καν με επιτυχία: {0}", FolderPath),
               "Επιτυχία", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Η διαδικασία δημιουργίας αρχείου ακυρώθηκε.", "Ακύρωση",
               MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Δεν βρέθηκαν δεδομένα για εκτύπωση. " &
           "Οι καθηγητές/τριες που επιλέξατε δεν διδάσκουν σε τμήματα του προγράμματος στήριξης ή δεν διδάσκουν μάθημα στήριξης στον επιλεγμένο μαθητή.", "Εκτύπωση",
           MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            End If
        End If
    End Sub

End Class
