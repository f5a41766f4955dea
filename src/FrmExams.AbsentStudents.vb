Imports System.Globalization
Imports System.Drawing.Printing

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form


#Region "Ελλείψεις και Απουσίες Εξετάσεων"

    Private Sub txtAbscentSearchTerm_TextChanged(sender As Object, e As EventArgs) Handles txtAbscentSearchTerm.TextChanged
        ' Show the WaitCursor while filtering
        Me.Cursor = Cursors.WaitCursor

        ' Perform the filtering
        filterdgvAbsenceStudentsPerDate(txtAbscentSearchTerm.Text)

        colourdgvAbsenceStudentsPerDate()

        ' Revert to the default cursor after filtering
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub filterdgvAbsenceStudentsPerDate(ByVal searchTerm As String)
        ' Single and double quotes are stripped, not escaped, because the term is placed inside
        ' the quoted LIKE literal of the RowFilter expression built below.
        Dim CleanSerchTerm As String = searchTerm.Trim().Replace("'", "").Replace("""", "")

        ' Retrieve the original DataTable of the DataGridView
        Dim originalData As DataTable = dgvAbsenceStudentsPerDate_DataSource

        ' A term that is only spaces trims to empty, so it also restores the full unfiltered
        ' table.
        If String.IsNullOrEmpty(CleanSerchTerm) Then
            ' If the search term is empty, reset the DataGridView to show all rows
            dgvAbsenceStudentsPerDate.DataSource = originalData
        Else
            ' Build the RowFilter
            Dim rowFilter As String = ""

            ' The term is OR-ed across every column, so a row is kept when any column contains it.
            ' For example, with two columns and the term "ab", the filter reads "CONVERT([ΑΜ],
            ' 'System.String') LIKE '%ab%' OR CONVERT([Επώνυμο], 'System.String') LIKE '%ab%'".
            For Each column As DataColumn In originalData.Columns
                If rowFilter <> "" Then rowFilter &= " OR "

                ' Wrap column names in square brackets; a column that is not text (the AM) is
                ' compared as text, since LIKE takes only text.
                rowFilter &= $"CONVERT([{column.ColumnName}], 'System.String') LIKE '%{CleanSerchTerm}%'"
            Next

            ' Create a new DataView based on the original DataTable
            Dim dv As New DataView(originalData)
            dv.RowFilter = rowFilter

            ' Set the DataSource to the filtered view
            dgvAbsenceStudentsPerDate.DataSource = dv
        End If
    End Sub

    Private Sub loadStudentPerDateResults()
        Dim dt As Date = dtAbscentDate.Value
        ' This unfiltered table is kept in a field so that each filter starts again from the full
        ' result and filters never stack.
        dgvAbsenceStudentsPerDate_DataSource = getStudentsPerDate(dt)
        dgvAbsenceStudentsPerDate.DataSource = dgvAbsenceStudentsPerDate_DataSource

        ' Format the "Ώρα Έναρξης" column to display only hours and minutes
        dgvAbsenceStudentsPerDate.Columns("Ώρα Έναρξης").DefaultCellStyle.Format = "HH:mm"
        ' ExamsSubject holds the raw subject keys joined by " | ". It stays in the grid because
        ' the double-click and delete handlers read it, but users do not see it.
        If dgvAbsenceStudentsPerDate.Columns.Contains("ExamsSubject") Then
            dgvAbsenceStudentsPerDate.Columns("ExamsSubject").Visible = False
        End If

        ' Autosize all columns to fit the content
        dgvAbsenceStudentsPerDate.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

    End Sub

    Private Function getStudentsPerDate(ByVal dt As Date) As DataTable
        Dim st, SQLstring As String
        Dim ResultsT As DataTable = Nothing   ' Table that recieves the results
        ' Year-first text format that is inserted into the ExamDate comparison below.
        Dim Date_a As String = dt.ToString("yyyy/MM/dd")

        ' One row per student, start time and room. Several subjects in the same slot are merged
        ' into three parallel " | " lists: codes, display names and raw keys. The grouping also
        ' includes diefkolynseis, so each distinct value of it yields its own row.
        SQLstring = "SELECT " &
               "    tblExams_Students.[AM] AS ΑΜ," &
               "    LastName AS Επώνυμο," &
               "    FirstName AS Όνομα," &
               "    Class AS Τμήμα," &
               "    StartTime AS [Ώρα Έναρξης]," &
               "	STRING_AGG(" &
               "        ISNULL(tblExams_SubjectOfficialName.SubjectCode, '')," &
               "        ' | '" &
               "    ) AS [Κωδικός Μαθ.]," &
               "    STRING_AGG(" &
               "        ISNULL(tblExams_SubjectOfficialName.SubjectOfficial, tblExams_Students.[ExamsSubject])," &
               "        ' | '" &
               "    ) AS Μάθημα," &
               "    	STRING_AGG(" &
               "        [tblExams_Students].ExamsSubject," &
               "        ' | '" &
               "    ) AS ExamsSubject," &
               "    [ExamRoom] AS Αίθουσα" &
               " FROM " &
               "    [tblExams_Students] " &
               " JOIN " &
               "    tblExams_TimeTable " &
               " ON " &
               "    [tblExams_Students].ExamsSubject = tblExams_TimeTable.ExamsSubject" &
               " LEFT JOIN " &
               "    tblExams_SubjectOfficialName " &
               " ON " &
               "    tblExams_Students.ExamsSubject = tblExams_SubjectOfficialName.ExamsSubject" &
               " JOIN " &
               "    Students " &
               " ON " &
               "    Students.AM = tblExams_Students.AM" &
               " LEFT JOIN " &
               "    tblSpecialNeedsStudents " &
               " ON " &
               "    tblSpecialNeedsStudents.AM = tblExams_Students.AM" &
               " WHERE " &
               "    [ExamDate] = '" & Date_a & "'" &
               " GROUP BY " &
               "    tblExams_Students.[AM], " &
               "    LastName, " &
               "    FirstName, " &
               "    Class, " &
               "    StartTime, " &
               "    diefkolynseis, " &
               "    [ExamRoom]" &
               " ORDER BY " &
               "    StartTime, Class, LastName, FirstName;"

        st = SQLstring

        ResultsT = RunSqlAccessR(st, -10, 0)

        Dim strKey As String = "Ώρα Έναρξης"

        ' Loop through each row of the table
        For Each row As DataRow In ResultsT.Rows
            ' Check if the value can be parsed as a date/time
            If Not IsDBNull(row(strKey)) AndAlso DateTime.TryParse(row(strKey).ToString(), Nothing) Then
                ' Convert to a date/time object and format to remove seconds
                Dim parsedDate As DateTime = DateTime.Parse(row(strKey).ToString())
                ' The time value is replaced by text without seconds, e.g. 09:30:00 becomes
                ' "09:30".
                row(strKey) = parsedDate.ToString("HH:mm") ' Display only hours and minutes
            End If
        Next

        Return ResultsT

    End Function

    Private Sub dtAbscentDate_ValueChanged(sender As Object, e As EventArgs) Handles dtAbscentDate.ValueChanged
        Me.Cursor = Cursors.WaitCursor
        loadStudentPerDateResults()
        ' Absences are loaded after the exam list, and the colouring runs last, because it walks
        ' the grid rows that were just bound.
        loaddgvAbscent(dtAbscentDate.Value) ' Load absents data for the selected date
        colourdgvAbsenceStudentsPerDate()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub TabPage21_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage21.VisibleChanged
        ' VisibleChanged also fires when the tab is hidden, so data is reloaded only when it
        ' becomes visible.
        If TabPage21.Visible = True Then
            loadStudentPerDateResults()
            loaddgvAbscent(dtAbscentDate.Value) ' Load absents data for the selected date
        End If
    End Sub

    ''' <summary>
    ''' At most one absence record per student and subject key. The check ignores the exam date, so
    ''' an existing record for that pair on any date blocks the insert and shows a message instead.
    ''' </summary>
    Private Sub saveAbscentStudent(stAM As String, ExamsSubject As String)
        Dim CountM As Integer
        ' Check if the record already exists
        Dim checkQuery As String = "SELECT COUNT(*) FROM tblExams_AbscentStudents WHERE AM = '" & Replace(stAM, "'", "''") & "' AND ExamsSubject = '" & Replace(ExamsSubject, "'", "''") & "'"
        ' Run the query
        Dim dtCount As DataTable = RunSqlAccessR(checkQuery, -10, 0)
        ' COUNT(*) always returns exactly one row, so Rows(0) exists.
        CountM = Convert.ToInt32(dtCount.Rows(0)(0))

        If CountM = 0 Then
            ' If no record exists, insert the new record
            Dim insertQuery As String = "INSERT INTO tblExams_AbscentStudents (AM, ExamsSubject) VALUES ('" & Replace(stAM, "'", "''") & "', '" & Replace(ExamsSubject, "'", "''") & "')"

            RunSqlAccessR(insertQuery, -10, 0)

        Else
            ' If the record exists, alert the user
            MessageBox.Show("Η εγγραφή υπάρχει ήδη.", "Διπλή Εγγραφή", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub loaddgvAbscent(dt As Date)
        dgvAbscentAll.DataSource = getAbscentPerDate(dt, cbAbscent_ShowAll.Checked)

        ' Format the "Ημερομηνία" column to display only date
        If dgvAbscentAll.Columns.Contains("Ημερομηνία") Then
            dgvAbscentAll.Columns("Ημερομηνία").DefaultCellStyle.Format = "dd/MM/yyyy"
        End If
        If dgvAbscentAll.Columns.Contains("ExamsSubject") Then
            dgvAbscentAll.Columns("ExamsSubject").Visible = False
        End If


        ' Format the "Ώρα Έναρξης" column to display only hours and minutes
        dgvAbscentAll.Columns("Ώρα Έναρξης").DefaultCellStyle.Format = "HH:mm"

        ' Autosize all columns to fit the content
        dgvAbscentAll.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ' Every path that reloads absences also refreshes the red highlighting of the exam list.
        colourdgvAbsenceStudentsPerDate()

        ' Define the allowed columns for editing
        Dim allowedColumns As New List(Of String) From {"Λόγος Απουσίας", "Σχόλια"}

        ' Loop through all columns and set ReadOnly to True for columns not in the allowed list
        For Each column As DataGridViewColumn In dgvAbscentAll.Columns
            If Not allowedColumns.Contains(column.Name) Then
                column.ReadOnly = True
            End If
        Next
    End Sub

    Private Function getAbscentPerDate(ByVal dt As Date, showAllDates As Boolean) As DataTable
        Dim st, SQLstring As String
        Dim ResultsT As DataTable = Nothing   ' Table that receives the results
        Dim Date_a As String


        ' The show-all branch has no date filter and adds ExamDate as Ημερομηνία. Otherwise both
        ' queries return the same columns.
        If showAllDates Then
            Date_a = dt.ToString("yyyy/MM/dd")
            SQLstring = "SELECT " &
               "    tblExams_AbscentStudents.[AM] AS ΑΜ," &
               "    LastName AS Επώνυμο," &
               "    FirstName AS Όνομα," &
               "    Class AS Τμήμα," &
               "    StartTime AS [Ώρα Έναρξης]," &
               "ExamDate AS Ημερομηνία," &
               "	STRING_AGG(" &
               "        ISNULL(tblExams_SubjectOfficialName.SubjectCode, '')," &
               "        ' | '" &
               "    ) AS [Κωδικός Μαθ.]," &
               "    STRING_AGG(" &
               "        ISNULL(tblExams_SubjectOfficialName.SubjectOfficial, tblExams_AbscentStudents.[ExamsSubject])," &
               "        ' | '" &
               "    ) AS Μάθημα," &
               "	STRING_AGG(" &
               "        tblExams_AbscentStudents.ExamsSubject," &
               "        ' | '" &
               "    ) AS ExamsSubject," &
               "    ISNULL(diefkolynseis, '') AS Διευκολύνσεις," &
               "	AbsenceReason AS [Λόγος Απουσίας]," &
               "	AbsenceComments AS Σχόλια" &
               " FROM " &
               "    tblExams_AbscentStudents " &
               " JOIN " &
               "    tblExams_TimeTable " &
               " ON " &
               "    tblExams_AbscentStudents.ExamsSubject = tblExams_TimeTable.ExamsSubject" &
               " LEFT JOIN " &
               "    tblExams_SubjectOfficialName " &
               " ON " &
               "    tblExams_AbscentStudents.ExamsSubject = tblExams_SubjectOfficialName.ExamsSubject" &
               " JOIN " &
               "    Students " &
               " ON " &
               "    Students.AM = tblExams_AbscentStudents.AM" &
               " LEFT JOIN " &
               "    tblSpecialNeedsStudents " &
               " ON " &
               "    tblSpecialNeedsStudents.AM = tblExams_AbscentStudents.AM" &
               "" &
               " GROUP BY " &
               "    tblExams_AbscentStudents.[AM], " &
               "    LastName, " &
               "    FirstName, " &
               "    Class, " &
               "    StartTime, " &
               "ExamDate," &
               "    diefkolynseis," &
               "	AbsenceReason," &
               "	AbsenceComments" &
               " ORDER BY " &
               "    StartTime, Class, LastName, FirstName;"
        Else
            Date_a = dt.ToString("yyyy/MM/dd")

            SQLstring = "SELECT " &
           "    tblExams_AbscentStudents.[AM] AS ΑΜ," &
           "    LastName AS Επώνυμο," &
           "    FirstName AS Όνομα," &
           "    Class AS Τμήμα," &
           "    StartTime AS [Ώρα Έναρξης]," &
           "	STRING_AGG(" &
           "        ISNULL(tblExams_SubjectOfficialName.SubjectCode, '')," &
           "        ' | '" &
           "    ) AS [Κωδικός Μαθ.]," &
           "    STRING_AGG(" &
           "        ISNULL(tblExams_SubjectOfficialName.SubjectOfficial, tblExams_AbscentStudents.[ExamsSubject])," &
           "        ' | '" &
           "    ) AS Μάθημα," &
           "	STRING_AGG(" &
           "        tblExams_AbscentStudents.ExamsSubject," &
           "        ' | '" &
           "    ) AS ExamsSubject," &
           "    ISNULL(diefkolynseis, '') AS Διευκολύνσεις," &
           "	AbsenceReason AS [Λόγος Απουσίας]," &
           "	AbsenceComments AS Σχόλια" &
           " FROM " &
           "    tblExams_AbscentStudents " &
           " JOIN " &
           "    tblExams_TimeTable " &
           " ON " &
           "    tblExams_AbscentStudents.ExamsSubject = tblExams_TimeTable.ExamsSubject" &
           " LEFT JOIN " &
           "    tblExams_SubjectOfficialName " &
           " ON " &
           "    tblExams_AbscentStudents.ExamsSubject = tblExams_SubjectOfficialName.ExamsSubject" &
           " JOIN " &
           "    Students " &
           " ON " &
           "    Students.AM = tblExams_AbscentStudents.AM" &
           " LEFT JOIN " &
           "    tblSpecialNeedsStudents " &
           " ON " &
           "    tblSpecialNeedsStudents.AM = tblExams_AbscentStudents.AM" &
           " WHERE " &
           "    [ExamDate] = '" & Date_a & "'" &
           " GROUP BY " &
           "    tblExams_AbscentStudents.[AM], " &
           "    LastName, " &
           "    FirstName, " &
           "    Class, " &
           "    StartTime, " &
           "    diefkolynseis," &
           "	AbsenceReason," &
           "	AbsenceComments" &
           " ORDER BY " &
           "    StartTime, Class, LastName, FirstName;"
        End If


        st = SQLstring

        ResultsT = RunSqlAccessR(st, -10, 0)

        Dim strKey As String = "Ώρα Έναρξης"

        ' Loop through each row of the table
        For Each row As DataRow In ResultsT.Rows
            ' Check if the value can be parsed as a date/time
            If Not IsDBNull(row(strKey)) AndAlso DateTime.TryParse(row(strKey).ToString(), Nothing) Then
                ' Convert to a date/time object and format to remove seconds
                Dim parsedDate As DateTime = DateTime.Parse(row(strKey).ToString())
                row(strKey) = parsedDate.ToString("HH:mm") ' Display only hours and minutes
            End If
        Next

        ' Only the show-all query returns this column. ParseExact throws a FormatException unless
        ' the text is exactly year/month/day with four, two and two digits.
        If ResultsT.Columns.Contains("Ημερομηνία") Then
            ' Reformat the date for each row in the table

            For Each row As DataRow In ResultsT.Rows
                Dim dateString As String = row("Ημερομηνία").ToString()
                Dim parsedDate As DateTime = DateTime.ParseExact(dateString, "yyyy/MM/dd", CultureInfo.InvariantCulture)
                ' The date is stored back as dd/MM/yyyy text.
                row("Ημερομηνία") = parsedDate.ToString("dd/MM/yyyy") ' Formatted date
            Next

        End If

        Return ResultsT

    End Function

    Private Sub btnAbscentDelete_Click(sender As Object, e As EventArgs) Handles btnAbscentDelete.Click
        If dgvAbscentAll.SelectedCells.Count > 0 Then
            Dim dtAbscent As DataTable
            Dim selectedRows As HashSet(Of DataGridViewRow)
            Dim results As DialogResult
            Dim absenceID As Integer

            Dim SQLstring As String = "SELECT * FROM tblExams_AbscentStudents"
            ' The whole absence table is read once before the loop, and each selected subject is
            ' then matched in memory.
            dtAbscent = RunSqlAccessR(SQLstring, -10, 0)

            ' Get the selected rows from the DataGridView and remove duplicates
            selectedRows = New HashSet(Of DataGridViewRow)
            ' Several selected cells in one row collapse into a single row through the HashSet, so
            ' each row is processed once.
            For Each cell As DataGridViewCell In dgvAbscentAll.SelectedCells
                selectedRows.Add(dgvAbscentAll.Rows(cell.RowIndex))
            Next

            ' Confirm deletion with the user
            results = MessageBox.Show("Είστε σίγουροι ότι θέλετε να διαγράψετε τις επιλεγμένες εγγραφές;", "Επιβεβαίωση Διαγραφής", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)

            If results = DialogResult.Yes Then
                ' Loop through the selected rows and extract the data
                For Each selectedRow In selectedRows
                    Dim stAM As String = selectedRow.Cells("ΑΜ").Value.ToString()
                    ' Retrieve the exam subjects
                    Dim stExamsSubject = selectedRow.Cells("ExamsSubject").Value.ToString()
                    Dim SubjectCode = selectedRow.Cells("Κωδικός Μαθ.").Value.ToString()
                    ' The i-th raw subject key pairs with the i-th code. Codes with no official
                    ' name become empty strings, so both lists have one entry per aggregated
                    ' subject.
                    Dim SubjectNameList As List(Of String) = stExamsSubject.Split(New String() {" | "}, StringSplitOptions.None).ToList()
                    Dim SubjectCodeList As List(Of String) = SubjectCode.Split(New String() {" | "}, StringSplitOptions.None).ToList()
                    For subjectIndex As Integer = 0 To SubjectNameList.Count - 1
                        stExamsSubject = SubjectNameList(subjectIndex)
                        SubjectCode = SubjectCodeList(subjectIndex)
                        ' Only the first matching record for this student and subject is deleted.
                        Dim absenceRows = dtAbscent.AsEnumerable().Where(Function(sql) sql("AM") = stAM And sql("ExamsSubject") = stExamsSubject).Select(Function(sql) sql).ToList()
                        If absenceRows.Count > 0 Then
                            absenceID = absenceRows.FirstOrDefault()("tblExams_AbscentStudentsID")
                            DeleteSelectedAbscentStudent(absenceID)
                        End If
                    Next
                Next
                ' The grid is refreshed once, after all deletions.
                loaddgvAbscent(dtAbscentDate.Value) ' Refresh the DataGridView
            End If
        Else
            MessageBox.Show("Παρακαλώ επιλέξτε εγγραφές για διαγραφή.", "Καμία Επιλογή", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    Private Sub DeleteSelectedAbscentStudent(tblExams_AbscentStudentsID As Integer)
        Dim strDel As String = "DELETE FROM [dbo].[tblExams_AbscentStudents] WHERE tblExams_AbscentStudentsID=" & tblExams_AbscentStudentsID
        RunSqlAccessR(strDel, -10, 0)
    End Sub


    Private Sub dgvAbsenceStudentsPerDate_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvAbsenceStudentsPerDate.CellDoubleClick
        Me.Cursor = Cursors.WaitCursor
        ' Header clicks report -1 for the row or column and are ignored.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            ' Get the value of cell in the row of the double-clicked cell
            Dim selectedRow As DataGridViewRow = dgvAbsenceStudentsPerDate.Rows(e.RowIndex)

            ' Retrieve the value of the "ΑΜ" column in the selected row
            Dim StudentAM = selectedRow.Cells("ΑΜ").Value.ToString()

            ' Retrieve the exam subjects
            Dim stExamsSubject = selectedRow.Cells("ExamsSubject").Value.ToString()
            Dim SubjectCode = selectedRow.Cells("Κωδικός Μαθ.").Value.ToString()
            Dim SubjectNameList As List(Of String) = stExamsSubject.Split(New String() {" | "}, StringSplitOptions.None).ToList()
            Dim SubjectCodeList As List(Of String) = SubjectCode.Split(New String() {" | "}, StringSplitOptions.None).ToList()
            For subjectIndex As Integer = 0 To SubjectNameList.Count - 1
                stExamsSubject = SubjectNameList(subjectIndex)
                SubjectCode = SubjectCodeList(subjectIndex)
                ' One absence record is saved for each subject merged into the double-clicked row.
                saveAbscentStudent(StudentAM, stExamsSubject)
            Next

            loaddgvAbscent(dtAbscentDate.Value) ' Load absents data for the selected date
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub dgvAbsenceStudentsPerDate_Sorted(sender As Object, e As EventArgs) Handles dgvAbsenceStudentsPerDate.Sorted
        ' Row colours are applied again after every sort.
        colourdgvAbsenceStudentsPerDate()

    End Sub

    ''' <summary>
    ''' This reruns the per-date query and reloads all recorded absences on each call, so it costs
    ''' two database round trips.
    ''' </summary>
    Private Sub colourdgvAbsenceStudentsPerDate()
        Dim dt As Date = dtAbscentDate.Value
        Dim dtAbsentStudents As DataTable = getStudentsPerDate(dt)
        Dim SQLstring As String = "SELECT * FROM tblExams_AbscentStudents"
        Dim dtAbscentS As DataTable = RunSqlAccessR(SQLstring, -10, 0)

        ' Loop through each row in the DataGridView and set the original color
        For Each row As DataGridViewRow In dgvAbsenceStudentsPerDate.Rows
            ' Every row is reset first, so rows whose absences were deleted lose their red colour.
            row.DefaultCellStyle.BackColor = Color.White ' Set to original color (e.g., White)
        Next

        ' Loop through each row of the absent students DataTable
        For Each rowa As DataRow In dtAbsentStudents.Rows
            ' Retrieve the value of the "ΑΜ" and "ExamsSubject" column in the absent student row
            Dim stAM As String = rowa("ΑΜ").ToString()
            Dim stExamsSubject As String = rowa("ExamsSubject").ToString()
            Dim stSCode As String = rowa("Κωδικός Μαθ.").ToString()
            Dim SubjCode As String
            SubjCode = stSCode

            Dim SubjectNameList As List(Of String) = stExamsSubject.Split(New String() {" | "}, StringSplitOptions.None).ToList()
            Dim SubjectCodeList As List(Of String) = stSCode.Split(New String() {" | "}, StringSplitOptions.None).ToList()
            For subjectIndex As Integer = 0 To SubjectNameList.Count - 1
                stExamsSubject = SubjectNameList(subjectIndex)
                stSCode = SubjectCodeList(subjectIndex)
                Dim absenceRows = dtAbscentS.AsEnumerable().Where(Function(sql) sql("AM") = stAM And sql("ExamsSubject") = stExamsSubject).Select(Function(sql) sql).ToList()
                If absenceRows.Count > 0 Then
                    For Each row As DataGridViewRow In dgvAbsenceStudentsPerDate.Rows
                        ' Check if the combination of ΑΜ and ExamsSubject matches
                        If row.Cells("ΑΜ").Value = stAM And row.Cells("Κωδικός Μαθ.").Value = SubjCode Then ' Assuming "ΑΜ" is the column name in DataGridView
                            row.DefaultCellStyle.BackColor = Color.Red 'Set to red if the combination matches an absent student
                        End If
                    Next
                End If
            Next
        Next
    End Sub

    Private Sub cbAbscent_ShowAll_CheckedChanged(sender As Object, e As EventArgs) Handles cbAbscent_ShowAll.CheckedChanged
        ' Load absents data for the selected date
        loaddgvAbscent(dtAbscentDate.Value)
    End Sub

    Private Sub MCDailyReport_DateChanged(sender As Object, e As DateRangeEventArgs) Handles MCDailyReport.DateChanged
        ' The checkbox value is passed inverted.
        LoadcbPrintWhat_Time(Not (chkDailyReportAll.Checked))
    End Sub

    ' Εκτυπωση Αναφορας Απουσιών Εξετάσεων στις Εξετάσεις
    Public Sub PrintAbsentsPerSubjectPerSelectedDate()

        ' The page and record counters are reset on every run, so a second print starts again at
        ' page 1 and the first record.
        PageNo = 1 'showes the printed page No
        LastRec = 0
        LastRec2 = 0
        LastRec3 = 0
        LastRec4 = 0
        AA2_Count = 0
        LastRoomRec = 0

        ' Create a new PrintDocument object
        Dim printDoc As New PrintDocument()

        ' Attach a handler to the PrintPage event
        AddHandler printDoc.PrintPage, AddressOf PrintAbsentsPerSubjectPerSelectedDate_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler printDoc.BeginPrint, AddressOf ResetReportCounters

        ' Create a new PrintDialog object
        Dim printDialog1 As New PrintDialog()

        ' The ParalaviEpitropi report prints in portrait; every other report prints in landscape.
        If ParalaviEpitropi Then
            printDoc.DefaultPageSettings.Landscape = False
        Else
            printDoc.DefaultPageSettings.Landscape = True
        End If

        ' Set the PaperSize to A4
        For i As Integer = 0 To printDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If printDoc.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                printDoc.DefaultPageSettings.PaperSize = printDoc.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next

        ' Set the desired margins (1 inch = 100 hundredths of an inch)
        printDoc.DefaultPageSettings.Margins.Left = 54
        printDoc.DefaultPageSettings.Margins.Right = 54
        printDoc.DefaultPageSettings.Margins.Top = 50
        printDoc.DefaultPageSettings.Margins.Bottom = 40

        ' Set the PrintDocument for the PrintDialog
        printDialog1.Document = printDoc

        ' Show the PrintDialog
        Dim dlgResult As DialogResult = printDialog1.ShowDialog()

        ' Cancelling the print dialog does not abort; it opens a print preview of the same
        ' document instead.
        If dlgResult = DialogResult.OK Then
            ' If the user clicks the Print button in the dialog, send the document to the printer
            printDoc.Print()
        Else
            ' Otherwise show a print preview of the document
            Dim ppvw As New PrintPreviewDialog()
            ppvw.Document = printDoc
            ppvw.ShowDialog()
        End If


    End Sub

#End Region 'Ελλείψεις και Απουσίες Εξετάσεων

End Class
