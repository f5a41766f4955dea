' Builds one Word evaluation document per teacher and subject for the students selected in the
' dgvKatoikon grid. It also holds two menu handlers that open other dialogs, and a helper that
' writes a Word table cell whose last part is bold. To generate the documents, the code reads the
' school settings, the extra-duties table, the semester dates and the tblSpecialNeedsStudents
' rows. For each selected student it finds the teachers whose timetable entries match the
' student's class or choices and whose subject is among the student's home subjects. The first
' student with any match triggers one template download and one folder prompt, and every matching
' pair is then saved as its own document in that folder.
Imports System.Net
Imports Microsoft.Office.Interop
Partial Public Class frmStudentSpecialNeeds
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes the plain text followed by the bold text into one cell, then bolds only the trailing
    ''' part by locating it from the range's end position.
    ''' </summary>
    Private Sub addTextToWordTableCell(cellRange As Word.Range, normalText As String, boldText As String)
        cellRange.Text = normalText & boldText
        ' Unbolds the whole cell first, so only the tail ends up bold, whatever formatting the
        ' cell had before.
        cellRange.Bold = 0
        ' Example: a cell starting at position 10 that holds "ab" & "cd" plus its end-of-cell mark
        ' ends at 15, so boldStart = 15 - 2 - 1 = 12 and boldEnd = 14, which covers exactly "cd".
        Dim boldStart As Integer = cellRange.End - boldText.Length - 1 ' -1 is for the end of cell mark
        Dim boldEnd As Integer = boldStart + boldText.Length
        ' SetRange narrows the caller's range object itself, so after this call cellRange covers
        ' only the bold part.
        cellRange.SetRange(boldStart, boldEnd)
        cellRange.Bold = 1
    End Sub

    ''' <summary>
    ''' Shows the settings form with only the TabPage23 tab left, selecting that tab before the
    ''' others are removed.
    ''' </summary>
    Private Sub mnuSettings_GeneralSettings_Click(sender As Object, e As EventArgs) Handles mnuSettings_GeneralSettings.Click 'φέρνει στο προσκήνιο το Frmgeneralsettings
        Dim generalSettings As FrmGeneralSettings
        Me.Cursor = Cursors.WaitCursor
        generalSettings = FrmGeneralSettings
        generalSettings.TabControl1.SelectedTab = generalSettings.TabPage23
        ' Loops over a copied list because removing pages from the TabPages collection while
        ' enumerating it directly would fail.
        For Each objTabpage As TabPage In generalSettings.TabControl1.TabPages.Cast(Of TabPage).ToList()
            If objTabpage.Name <> "TabPage23" Then
                generalSettings.TabControl1.TabPages.Remove(objTabpage)
            End If
        Next
        generalSettings.ShowDialog()
        ' Disposing the default form instance means the next reference to FrmGeneralSettings
        ' creates a new form with all its tabs.
        generalSettings.Dispose()
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub mnuAddHomeTeachers_Click(sender As Object, e As EventArgs) Handles mnuAddHomeTeachers.Click
        ' Creates a new instance on each click, so the dialog always opens from a fresh state.
        Dim HomeTeachers = New frmStudentSpecialNeeds_HomeTeachersAddEdit
        HomeTeachers.ShowDialog()
        HomeTeachers = Nothing
    End Sub

    Private Sub fillWordDocument_AxiologisiMathiti_Mh_Exetazomena()
        ' Does nothing when the tab is hidden or the grid has no current row.
        If tpKatoikon.Visible And (Not IsNothing(dgvKatoikon.CurrentRow)) Then
            Dim all_teachers As Boolean = False
            Dim schoolName_ As String = ""
            Dim schoolYear_ As String = ""
            Dim className_ As String = ""
            Dim sms_ As String = "Α"
            Dim StudentNameAM As String = ""
            Dim subject_ As String = ""
            Dim teacherName_ As String = ""
            Dim boss As String = "Διευθυντή/τριας"
            Dim SchName = From Settings In Settings_
                          Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolDistrict = Settings("SchoolDistrict"), Syndetiki = Settings("Syndetiki")
            ' Only the first settings row is used, and with no row the method stops before
            ' touching any other data.
            If SchName.Count = 0 Then
                MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine _
                          & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
                Exit Sub
            End If
            schoolName_ = SchName(0).SchoolName
            schoolYear_ = SchName(0).SchoolYear
            ' District and Syndetiki are not locals, so the values written here stay visible
            ' outside this method; an unknown district code leaves District empty.
            If CypDistrictDic.ContainsKey(SchName(0).SchoolDistrict) Then
                District = CypDistrictDic(SchName(0).SchoolDistrict)
            Else
                District = ""
            End If
            Syndetiki = SchName(0).Syndetiki
            ' Loads the extra-duties table on first use only.
            If IsNothing(tblExtraDuties_) Then
                CopyTabletblExtraDuties_()
            End If
            ' Approved rows of dtType 16 decide the title: "Γυναίκα" in dtClass picks the feminine
            ' form, any other value the masculine one, and no such row keeps the neutral default.
            Dim vice = From dt In tblExtraDuties_
                       Where dt("dtApproved") And
                       dt("dtType") = 16
                       Select dt.Item("dtClass")
            If vice.Count > 0 Then
                If vice.FirstOrDefault = "Γυναίκα" Then
                    boss = "Διευθύντρια"
                Else
                    boss = "Διευθυντής"
                End If
            End If
            ' Must run before the lookups below, since each key is read directly and a missing one
            ' would throw.
            LoadNewSemestersDic()
            Dim semA_Start As Date = SemestersDic("A_Start")
            Dim semA_End As Date = SemestersDic("A_End")
            Dim semB_Start As Date = SemestersDic("B_Start")
            Dim semB_End As Date = SemestersDic("B_End")
            Dim semChristmas_Start As Date = SemestersDic("Christmas_Start")
            Dim semChristmas_End As Date = SemestersDic("Christmas_End")
            Dim Today As Date = GetDateTimeFromSQLServer()
            '2023-2024
            Dim schoolYearParts() As String
            ' For example, "2023-2024" splits into "2023" and "2024".
            schoolYearParts = Split(SchName(0).SchoolYear, "-")

            ' The server time decides the semester: if A_End is 31 January and the server reports
            ' 5 February, sms_ becomes "Β".
            If GetDateTimeFromSQLServer <= semA_End Then
                sms_ = "Α"
            Else
                sms_ = "Β"
            End If
            Dim blankFileURL As String = My.Settings("SpecialNeedsTemplateUrl")
            ' The temporary template always has the same name, so each download overwrites the
            ' previous one.
            Dim blankFilePath As String = System.IO.Path.GetTempPath & "Αξιολόγηση μαθητή - Χωρίς Οδηγίες.dotx"
            Dim destination_folder_path_ As String = ""
            Dim blnContinueAfterChooseFolder As Boolean = True
            Dim blnFileDownloaded As Boolean = False
            ' These flags make the download and the folder prompt happen once per run, while
            ' blnContinueAfterChooseFolder records whether the user cancelled the prompt.
            Dim blnStopAskForDestinationFolder As Boolean = False
            ' copy all rows of tblSpecialNeedsStudents to datatable 
            Dim sql As String = "SELECT * FROM tblSpecialNeedsStudents"
            Dim dtSpecialNeedsStudents As DataTable = RunSqlAccessR(sql, -10, 0)

            Dim selectedTeachers As New List(Of String)
            ' Collects the distinct ΑΜ values of every row that has a selected cell, so three
            ' selected cells spread over two rows give two values.
            For Each cell As DataGridViewCell In dgvKatoikon.SelectedCells
                Dim row As DataGridViewRow = dgvKatoikon.Rows(cell.RowIndex)
                If selectedTeachers.Contains(row.Cells("ΑΜ").Value) = False Then
                    selectedTeachers.Add(row.Cells("ΑΜ").Value)
                End If
            Next cell
            For Each teacherAm As String In selectedTeachers
                Dim teachers_l = From tb In dtSpecialNeedsStudents
                                 Where CStr(tb("AM")) = teacherAm
                                 Select tb
                ' Only the first matching tblSpecialNeedsStudents row is read, and its stored
                ' strings are turned into subject lists by frmStudentSpecialNeedsAddEdit.
                If teachers_l.ToList.Count > 0 Then
                    Dim stirixi As String = teachers_l.ToList.FirstOrDefault()("stirixi")
                    Dim homeSubjects As String = teachers_l.ToList.FirstOrDefault()("homeSubjects")
                    Dim apallages As String = teachers_l.ToList.FirstOrDefault()("apallages")
                    Dim lstStirixiSubjects As List(Of String) = frmStudentSpecialNeedsAddEdit.ret_ListOfStirixiSubjects(stirixi)
                    Dim lstHomeSubjects As List(Of String) = frmStudentSpecialNeedsAddEdit.ret_ListOfHomeSubjects(homeSubjects)
                    Dim lstApallages As List(Of String) = frmStudentSpecialNeedsAddEdit.ret_ListOfApallagesSubjects(apallages)
                    Dim students_l = From st In Students_
                                     Where CStr(st("AM")) = teacherAm
                                     Select st
                    ' If Students_ has no match, StudentNameAM and className_ keep whatever an
                    ' earlier iteration left in them.
                    If students_l.ToList.Count > 0 Then
                        StudentNameAM = students_l.ToList.FirstOrDefault()("AM") & " " & students_l.ToList.FirstOrDefault()("LastName") & " " & students_l.ToList.FirstOrDefault()("FirstName")
                        className_ = students_l.ToList.FirstOrDefault()("Class")
                    End If
                    Dim students As List(Of Object) = (From st In Students_ Where CStr(st("AM")) = teacherAm Select st("StudentID")).ToList()
                    Dim students_Classes = From st In Students_ Where CStr(st("AM")) = teacherAm Select st("Class")
                    Dim students_StudentChoices = From sc In StudentChoices_ Where students.Contains(sc("StudentID")) Select sc("Choice")
                    ' Union merges the class codes with the chosen-course codes without
                    ' duplicates, so with class "B1" and choice "X3" the timetable rows whose
                    ' TmSynd is either code qualify.
                    Dim students_unionLists As List(Of Object) = students_Classes.Union(students_StudentChoices).ToList()
                    ' Distinct reduces repeated timetable slots to one teacher/subject pair each.
                    Dim TeacherLessons = (From tt In TimeTable_ Where students_unionLists.Contains(tt.Field(Of String)("TmSynd")) Select TeacherName = tt("TeacherName"), Subject = tt("Subject") Distinct).ToList()
                    ' Keeps only the pairs whose subject is listed in the student's home subjects,
                    ' and each pair left here produces one document.
                    Dim result = (From s In TeacherLessons Where lstHomeSubjects.Contains(s.Subject) Select s).ToList()
                    'copy blank document
                    If result.Count > 0 Then
                        ' A failed download shows the error and leaves the whole method, so the
                        ' temporary file cleanup and the final message are both skipped.
                        If blnFileDownloaded = False Then
                            Using client As New WebClient()
                                Try
                                    ' Download the file
                                    client.DownloadFile(blankFileURL, blankFilePath)
                                    Console.WriteLine("File downloaded successfully to " & blankFilePath)
                                Catch ex As Exception
                                    Console.WriteLine("An error occurred: " & ex.Message)
                                    MessageBox.Show(ex.Message, "Εκτύπωση", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End Try

                            End Using
                            ' The template is fetched at most once per run.
                            blnFileDownloaded = True
                        End If
                        '................... Choose File Folder ......................
                        If blnStopAskForDestinationFolder = False Then
                            blnStopAskForDestinationFolder = True
                            Dim fileDialog As New FolderBrowserDialog()
                            ' The prompt starts at the last chosen folder, and choosing OK stores
                            ' the new folder for the next run.
                            fileDialog.SelectedPath = destination_folder_path
                            Dim dlgAnswer As DialogResult = fileDialog.ShowDialog()
                            If dlgAnswer = DialogResult.OK Then
                                destination_folder_path_ = fileDialog.SelectedPath
                                destination_folder_path = destination_folder_path_
                            End If
                            If dlgAnswer = DialogResult.Cancel Then
                                ' Cancelling blocks document creation for every remaining student
                                ' and suppresses both final messages.
                                blnContinueAfterChooseFolder = False
                                all_teachers = True
                            End If

                        End If
                        'Επιλέξαμε στον φάκελο αποθήκευσης. 
                        If blnStopAskForDestinationFolder And blnContinueAfterChooseFolder Then
                            ' Marks that at least one student produced documents, which later
                            ' selects the completion message.
                            all_teachers = True
                            For Each teacherLesson In result
                                subject_ = teacherLesson.Subject
                                teacherName_ = teacherLesson.TeacherName
                                ' Each document gets its own Word instance, created late-bound,
                                ' and Finally quits it even when a bookmark lookup or SaveAs
                                ' throws; that exception then leaves this method.
                                Dim docApp_Start As Object = CreateObject("Word.Application")
                                Try
                                    ' Adding a document from the .dotx creates a new document
                                    ' based on the template, so the template file itself stays
                                    ' unchanged for the next pair.
                                    Dim doc_Start As Object = docApp_Start.Documents.Add(blankFilePath)
                                    docApp_Start.Visible = False
                                    docApp_Start.ActiveDocument.Bookmarks("School_Name").Range.text = schoolName_
                                    docApp_Start.ActiveDocument.Bookmarks("School_Year").Range.text = schoolYear_
                                    docApp_Start.ActiveDocument.Bookmarks("Class").Range.text = className_
                                    docApp_Start.ActiveDocument.Bookmarks("Student_AM_LastName_FirstName").Range.Text = StudentNameAM
                                    docApp_Start.ActiveDocument.Bookmarks("Subject").Range.Text = subject_
                                    docApp_Start.ActiveDocument.Bookmarks("Teacher_Name").Range.Text = teacherName_
                                    ' The file name includes the subject, so two subjects taught by one
                                    ' teacher to this student go to separate paths.
                                    docApp_Start.ActiveDocument.SaveAs(destination_folder_path_ & "\" & StudentNameAM & " - " & teacherName_ & " - " & CleanFileName(subject_) & ".docx")
                                    ' The document was just saved under the new name, so closing
                                    ' without saving loses nothing.
                                    docApp_Start.ActiveDocument.Close(SaveChanges:=False)
                                Finally
                                    docApp_Start.Quit(SaveChanges:=False)
                                    docApp_Start = Nothing
                                End Try
                            Next
                        End If

                    End If 'result

                End If 'end if there are students places register as homeTeacher
            Next 'end for every teacher in dgv

            ' delete blank file
            Try
                ' Check if the file exists before attempting to delete it
                If System.IO.File.Exists(blankFilePath) Then
                    ' Delete the file
                    System.IO.File.Delete(blankFilePath)
                    Console.WriteLine("File deleted successfully from " & blankFilePath)
                Else
                    ' This path is reached when no student had matching lessons, so no template
                    ' was ever downloaded.
                    Console.WriteLine("File not found at " & blankFilePath)
                End If
            Catch ex As Exception
                ' Handle any errors that occur during the deletion
                Console.WriteLine("An error occurred: " & ex.Message)
            End Try
            ' There are three outcomes: documents were made, so completion is reported; nothing
            ' matched, so the no-data message is shown; or the folder prompt was cancelled, so no
            ' message appears.
            If all_teachers And blnContinueAfterChooseFolder Then
                MessageBox.Show("Η εκτύπωση ολοκληρώθηκε", "Εκτύπωση", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            ElseIf blnContinueAfterChooseFolder Then
                MessageBox.Show("Δεν βρέθηκαν δεδομένα για εκτύπωση. Οι καθηγητές/τριες που επιλέξατε δεν διδάσκουν σε τμήματα του προγράμματος στήριξης ή δεν διδάσκουν μάθημα στήριξης στον επιλεγμένο μαθητή.", "Εκτύπωση", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Runs the document generation from the menu item.
    ''' </summary>
    Private Sub mnuPrint_AxiologisiMathiti_Mh_Exetazomena_Click(sender As Object, e As EventArgs) Handles mnuPrint_AxiologisiMathiti_Mh_Exetazomena.Click
        fillWordDocument_AxiologisiMathiti_Mh_Exetazomena()
    End Sub

End Class
