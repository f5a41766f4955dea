''' <summary>
''' Grade overview for the current teacher: the classes and subjects from the timetable, and for the
''' selected one a student-by-test grid with means and standard deviations. It also prints one page
''' per selected class, and more for a class whose rows do not fit on one.
''' </summary>
Public Class frmEditTests_AddGrades_Overview
    ''' <summary>
    ''' Index, in the list of selected class and subject pairs, of the pair that the next PrintPage
    ''' call starts from; PrintPage sets it back to the same index when a class needs another page.
    ''' </summary>
    Private PageNo As Integer = 1
    Private LastRec As Integer = 0
    ''' <summary>
    ''' Rows of the current class's grade table that earlier pages already printed, kept while the
    ''' table goes on to the next page.
    ''' </summary>
    Private LastRow As Integer = 0

    ''' <summary>
    ''' The two date pickers set the period for the grade grid. Each handler is removed while its
    ''' picker is set, so Dtp_ValueChanged does not reload the grid before LoadClassesITeach has
    ''' filled the class list.
    ''' </summary>
    Private Sub frmEditTests_AddGrades_Overview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The two dates are compared as day strings in yyyy/MM/dd form, so only a different
        ' calendar day moves the end date to the server's date; the time of day is ignored.
        If dtpTo.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            RemoveHandler dtpTo.ValueChanged, AddressOf Dtp_ValueChanged
            dtpTo.Value = GetDateTimeFromSQLServer()
            AddHandler dtpTo.ValueChanged, AddressOf Dtp_ValueChanged
        End If

        ' Every distinct graded test that this teacher declared, with its date, used only to find
        ' where the period should start.
        Dim strSQL = "SELECT DISTINCT [tblDeclareTest_Grades].[DeclareTestID],tstTestDate FROM tblDeclareTest_Grades JOIN tblDeclareTest ON tblDeclareTest_Grades.DeclareTestID = tblDeclareTest.DeclareTestID WHERE tstTeacher='" & Replace(TeacherName, "'", "''") & "'"
        Dim dt As DataTable = CType(RunSqlAccessR(strSQL, -10, 0), DataTable)
        ' On an empty table the Min of these object values gives Nothing, so a teacher with no
        ' graded tests gets a period that starts on the server's date.
        Dim AddmMinDate = dt.AsEnumerable().Select(Function(sql) sql("tstTestDate")).Min
        RemoveHandler dtpFrom.ValueChanged, AddressOf Dtp_ValueChanged
        dtpFrom.Value = If(IsNothing(AddmMinDate), GetDateTimeFromSQLServer(), AddmMinDate)
        AddHandler dtpFrom.ValueChanged, AddressOf Dtp_ValueChanged

        ' Runs only after both pickers are set, because it loads the grade grid through
        ' dgvClassesITeach_SelectionChanged, which reads both dates.
        LoadClassesITeach()
    End Sub

    Private Sub LoadClassesITeach()
        Me.Cursor = Cursors.WaitCursor
        ' Takes this teacher's timetable rows that have a subject and groups them by
        ' Τμήμα/Συνδιδασκαλία and subject. The groups are then flattened back and made Distinct,
        ' so each pair appears once, ordered by class and then subject.
        Dim dt = From TimeTable In TimeTable_ Where TimeTable.Item("Subject") <> "" And TimeTable.Item("TeacherName") = TeacherName Group By TmSynd = TimeTable.Item("TmSynd"), Subject = TimeTable.Item("Subject"), TeacherName = TimeTable.Item("TeacherName") Into Group Order By TmSynd, Subject From TimeTableRow In Group Select ΤμήμαΣυνδιδασκαλία = TmSynd, Μάθημα = Subject Distinct
        Dim dtt As New DataTable
        dtt.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
        dtt.Columns.Add("Μάθημα", Type.GetType("System.String"))
        For Each Grade In dt
            Dim row = dtt.NewRow()
            row("Τμήμα/Συνδιδασκαλία") = Grade.ΤμήμαΣυνδιδασκαλία
            row("Μάθημα") = Grade.Μάθημα
            dtt.Rows.Add(row)
        Next
        ' Binding a new data source can fire SelectionChanged. With the handler detached, the
        ' grade grid is loaded once, by the explicit call below, instead of once per binding
        ' event.
        RemoveHandler dgvClassesITeach.SelectionChanged, AddressOf dgvClassesITeach_SelectionChanged
        dgvClassesITeach.DataSource = dtt
        ' Header clicks cannot reorder the class list, so its rows stay in timetable order.
        For Each col As DataGridViewColumn In dgvClassesITeach.Columns
            col.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        AddHandler dgvClassesITeach.SelectionChanged, AddressOf dgvClassesITeach_SelectionChanged
        dgvClassesITeach.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ' Loads the grades for whichever row the grid made current after binding. With an empty
        ' list, CurrentRow is Nothing and the grade grid keeps its old contents.
        dgvClassesITeach_SelectionChanged(dgvClassesITeach, Nothing)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub dgvClassesITeach_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvClassesITeach.SelectionChanged
        If Not IsNothing(dgvClassesITeach.CurrentRow) Then
            Dim TmSynd As String = dgvClassesITeach.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value
            Dim Subject As String = dgvClassesITeach.CurrentRow.Cells("Μάθημα").Value
            Dim dt As DataTable = getdgvGrades_DataSource(TmSynd, Subject)
            ' Clearing the data source first makes the grid rebuild its columns, because each
            ' class and period can produce a different set of test columns.
            dgvGrades.DataSource = Nothing
            dgvGrades.DataSource = dt
            ' StudentID stays in the table, where it matches grades to students, but is hidden
            ' from the user.
            dgvGrades.Columns("StudentID").Visible = False
            dgvGrades.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            ' The last two columns are Μ.Ο. and Τ.Α., and the last two rows are the per-test
            ' summaries that getdgvGrades_DataSource always appends, so these indexes are valid
            ' even when no student has a grade.
            dgvGrades.Columns(dgvGrades.ColumnCount - 2).DefaultCellStyle.BackColor = Color.LightGray
            dgvGrades.Columns(dgvGrades.ColumnCount - 1).DefaultCellStyle.BackColor = Color.LightGray
            dgvGrades.Rows(dgvGrades.RowCount - 2).DefaultCellStyle.BackColor = Color.LightGray
            dgvGrades.Rows(dgvGrades.RowCount - 1).DefaultCellStyle.BackColor = Color.LightGray
        End If
    End Sub
    ''' <summary>
    ''' Builds the grid for one class and subject in the current period: one row per student and one
    ''' text column per test, holding the grade or 0 when there is none. Each student also gets a
    ''' mean and standard deviation, and two extra rows at the end give the same two values for each
    ''' test.
    ''' </summary>
    Private Function getdgvGrades_DataSource(ByVal tstTmSynd As String, ByVal tstSubject As String) As DataTable
        Me.Cursor = Cursors.WaitCursor
        ' Fetches every grade for the class and subject whose test date lies within both picker
        ' dates, inclusive. Each row comes with the test date and the student's AM, names and
        ' class.
        Dim strSQL = "SELECT [tblDeclareTest_GradesID]
      ,[tblDeclareTest_Grades].[DeclareTestID]
      ,[tblDeclareTest_Grades].[StudentID]
      ,[Grade]
	  ,tstTestDate
	  ,[AM]
      ,[LastName]
      ,[FirstName]
      ,[Class]
  FROM [tblDeclareTest_Grades]
  JOIN [tblDeclareTest] ON tblDeclareTest_Grades.DeclareTestID=tblDeclareTest.DeclareTestID
  JOIN [Students] ON tblDeclareTest_Grades.StudentID=Students.StudentID
  WHERE tstTmSynd='" & Replace(tstTmSynd, "'", "''") & "' AND tstSubject='" & Replace(tstSubject, "'", "''") & "' AND tstTestDate>='" & dtpFrom.Value.ToString("yyyy/MM/dd") & "' AND tstTestDate<='" & dtpTo.Value.ToString("yyyy/MM/dd") & "'
  ORDER BY tstTestDate, LastName, FirstName, AM"
        ' Each grade yields one row, so a student with three graded tests appears three times
        ' here.
        Dim sqldt As DataTable = CType(RunSqlAccessR(strSQL, -10, 0), DataTable)
        ' Distinct collapses each student's grade rows into one entry. The list is ordered by last
        ' name, first name, class and AM, which becomes the row order of the grid and of the
        ' printout.
        Dim list = (From sql In sqldt.AsEnumerable() Order By sql.Item("LastName"), sql.Item("FirstName"), sql.Item("Class"), sql.Item("AM") Select StudentID = sql.Item("StudentID"), AM = sql.Item("AM"), LastName = sql.Item("LastName"), FirstName = sql.Item("FirstName"), [Class] = sql.Item("Class")).Distinct.ToList()

        'Δημιουργώ DataTable με τα παιδιά
        Dim newdt As New DataTable
        newdt.Columns.Add("StudentID", Type.GetType("System.Int32"))
        newdt.Columns.Add("AM", Type.GetType("System.String"))
        newdt.Columns.Add("Επώνυμο", Type.GetType("System.String"))
        newdt.Columns.Add("Όνομα", Type.GetType("System.String"))
        newdt.Columns.Add("Τμήμα", Type.GetType("System.String"))

        ' Only students with at least one grade in the period get a row; a student with none is
        ' absent rather than shown with zeros.
        For Each Student In list
            Dim row = newdt.NewRow
            row("StudentID") = Student.StudentID
            row("AM") = Student.AM
            row("Επώνυμο") = Student.LastName
            row("Όνομα") = Student.FirstName
            row("Τμήμα") = Student.Class
            newdt.Rows.Add(row)
        Next

        ' τώρα διατρέχω τα παιδιά
        Dim tstList = (From sql In sqldt.AsEnumerable() Order By sql.Item("tstTestDate") Select DeclareTestID = sql.Item("DeclareTestID"), tstTestDate = sql.Item("tstTestDate")).Distinct.ToList()
        For Each test In tstList
            ' Test columns are named by day and month. A test on a day and month that an earlier
            ' test already holds (another school year) is named with the year too, so that each
            ' test keeps a column of its own.
            Dim dtTestDate = CDate(test.tstTestDate).ToString("dd/MM")
            If newdt.Columns.Contains(dtTestDate) Then dtTestDate = CDate(test.tstTestDate).ToString("dd/MM/yy")
            Dim testID As Integer = test.DeclareTestID
            ' The check stops Columns.Add from failing on a name that already exists.
            If Not newdt.Columns.Contains(dtTestDate) Then newdt.Columns.Add(dtTestDate, Type.GetType("System.String"))
            For Each row As DataRow In newdt.Rows
                Dim studentID As Integer = row("StudentID")
                ' Finds this student's grade in this test. When there are several, the first one
                ' is used.
                Dim all = sqldt.AsEnumerable().Where(Function(sql) sql("DeclareTestID") = testID And sql("StudentID") = studentID)
                Dim Result = From sql In all Select Grade = sql.Item("Grade")
                If Result.Count > 0 Then
                    row(dtTestDate) = Result(0)
                Else
                    ' A 0 marks a missing grade, and the means below skip 0 values. As a result, a
                    ' real grade of 0 is treated as missing too.
                    row(dtTestDate) = 0
                End If
            Next
        Next

        ' Να βρω Μ.Ο. και Τ.Α.
        Dim TakeOutColumns As New List(Of String)
        ' Names of the columns that are not tests. Both summary loops skip them, so only test
        ' columns feed the means.
        TakeOutColumns.Add("StudentID")
        TakeOutColumns.Add("AM")
        TakeOutColumns.Add("Επώνυμο")
        TakeOutColumns.Add("Όνομα")
        TakeOutColumns.Add("Τμήμα")
        TakeOutColumns.Add("Μ.Ο.")
        TakeOutColumns.Add("Τ.Α.")

        ' Added before the per-student loop, so that loop must skip them through TakeOutColumns
        ' while they are still empty.
        newdt.Columns.Add("Μ.Ο.", Type.GetType("System.String"))
        newdt.Columns.Add("Τ.Α.", Type.GetType("System.String"))

        For Each row As DataRow In newdt.Rows
            Dim dataList As New List(Of Double)
            For Each cell As DataColumn In row.Table.Columns
                If Not TakeOutColumns.Contains(cell.ColumnName) Then
                    ' The cells hold text. The late-bound comparison with 0 and the Add to a
                    ' List(Of Double) convert them to numbers.
                    If row(cell) <> 0 Then dataList.Add(row(cell))
                End If
            Next
            Dim MO As String = ""
            Dim TA As String = ""
            MO_StandardDeviation(dataList, MO, TA)
            row("Μ.Ο.") = MO
            row("Τ.Α.") = TA
        Next

        ' Two blank rows to take the per-test mean and standard deviation. The column loop below
        ' finds them at Count - 2 and Count - 1.
        newdt.Rows.Add()
        newdt.Rows.Add()
        For Each column As DataColumn In newdt.Columns
            Dim dataList As New List(Of Double)
            If Not TakeOutColumns.Contains(column.ColumnName) Then
                ' βρίσκω τις τιμές
                For Each row As DataRow In column.Table.Rows
                    ' While a column is summed, the two blank rows are still DBNull in it, so the
                    ' IsDBNull test keeps them out of the values.
                    If (Not IsDBNull(row(column))) AndAlso (row(column) <> 0) Then dataList.Add(row(column))
                Next
                Dim MO As String = ""
                Dim TA As String = ""
                MO_StandardDeviation(dataList, MO, TA)
                newdt.Rows(newdt.Rows.Count - 2)(column) = MO
                newdt.Rows(newdt.Rows.Count - 1)(column) = TA
            Else
                ' Of the columns that are not tests, only Τμήμα gets a label in the summary rows.
                ' In the Μ.Ο. and Τ.Α. columns those rows stay empty.
                If column.ColumnName = "Τμήμα" Then
                    newdt.Rows(newdt.Rows.Count - 2)(column) = "Μ.Ο."
                    newdt.Rows(newdt.Rows.Count - 1)(column) = "Τ.Α."
                End If
            End If
        Next
        Me.Cursor = Cursors.Default
        Return newdt
    End Function
    ''' <summary>
    ''' Writes the mean and the population standard deviation of the values as text, both rounded to
    ''' two decimals. Example: 10 and 14 give mean 12, squared deviations 4 + 4 = 8, 8 / 2 = 4, so
    ''' the deviation is 2. An empty list gives "0" for both.
    ''' </summary>
    Private Sub MO_StandardDeviation(ByVal data As List(Of Double), ByRef MO As String, ByRef StDev As String)
        Dim avg As Double = 0.0
        Dim sum As Double = 0.0
        Dim n As Integer = data.Count
        ' find the mean
        If data.Count > 0 Then
            For i As Integer = 0 To n - 1
                avg += data(i)
            Next

            avg /= n
            ' find the variance
            For i As Integer = 0 To n - 1
                sum += (data(i) - avg) * (data(i) - avg)
            Next
            MO = Math.Round(avg, 2).ToString
            ' find and display the standard deviation
            Dim std As Double = Math.Sqrt(sum / n)
            StDev = Math.Round(std, 2).ToString
        Else
            MO = 0
            StDev = 0
        End If
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        ' The ColumnCount includes the hidden StudentID, so 15 columns means 5 student columns, 2
        ' summary columns and at most 8 tests. This checks only the class shown in the grid;
        ' PrintPage checks the width again for every selected class.
        If dgvGrades.ColumnCount > 15 Then
            MessageBox.Show("Δεν μπορούν να τυπωθούν όλα τα διαγωνίσματα." & vbCrLf & "Επιλέξτε μικρότερο διάστημα εκτύπωσης και δοκιμάστε ξανά", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Else
            Dim ClassesITeachStudents As New List(Of KeyValuePair(Of String, String))
            ClassesITeachStudents = GetSelectedClassesITeach()
            ' An empty selection prints nothing and shows an information message instead.
            If ClassesITeachStudents.Count > 0 Then
                PrintStudentProgram()
            Else
                MessageBox.Show("Δεν έχετε επιλέξει κανένα μαθητή ή οι μαθητές που έχετε επιλέξει δεν έχουν κανένα εξεταζόμενο μάθημα.", "Ακύρωση Εκτύπωσης", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' One pair of Τμήμα/Συνδιδασκαλία and subject per selected row, so a class the teacher has
    ''' two subjects in is listed once for each.
    ''' </summary>
    Private Function GetSelectedClassesITeach() As List(Of KeyValuePair(Of String, String))
        ' Key holds Τμήμα/Συνδιδασκαλία and Value holds the subject. PrintPage reads the list
        ' again on every page and takes the pair at index LastRec.
        Dim StudentIDs As New Generic.List(Of KeyValuePair(Of String, String))
        Dim selectedRowCollection As DataGridViewSelectedRowCollection = dgvClassesITeach.SelectedRows
        For Each row As DataGridViewRow In selectedRowCollection
            Dim TmSynd As String = row.Cells("Τμήμα/Συνδιδασκαλία").Value
            Dim Subject As String = row.Cells("Μάθημα").Value
            StudentIDs.Add(New KeyValuePair(Of String, String)(TmSynd, Subject))
        Next
        Return StudentIDs
    End Function
    ''' <summary>
    ''' Sets up a landscape document with A4 paper when the printer lists it. If the print dialog
    ''' returns OK, the document prints; any other result opens it in a preview instead.
    ''' </summary>
    Public Sub PrintStudentProgram()

        ' The paging state lives in the form's fields and PrintPage advances it, so every new
        ' document must start from the first selected class.
        PageNo = 1
        LastRec = 0
        LastRow = 0
        ' Το PrintDocument που θα εκτυπωθεί
        Dim doctoprint As New System.Drawing.Printing.PrintDocument()
        AddHandler doctoprint.PrintPage, AddressOf PrintDocument2_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts with the
        ' first selected class.
        AddHandler doctoprint.BeginPrint, Sub(s, ev)
                                              PageNo = 1
                                              LastRec = 0
                                              LastRow = 0
                                          End Sub
        ' Εντοπίζω τους εκτυπωτές
        Dim printDlg As New PrintDialog()
        doctoprint.DefaultPageSettings.Landscape = True
        ' If the printer lists no A4 size, the document keeps the printer's default paper.
        For i = 0 To doctoprint.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If doctoprint.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                doctoprint.DefaultPageSettings.PaperSize = doctoprint.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        ' Margins are in hundredths of an inch. On A4 landscape (1169 by 827) this leaves the
        ' table a usable width from 54 to 1115 and a bottom margin at 747.
        doctoprint.DefaultPageSettings.Margins.Left = 54
        doctoprint.DefaultPageSettings.Margins.Right = 54
        doctoprint.DefaultPageSettings.Margins.Top = 50
        doctoprint.DefaultPageSettings.Margins.Bottom = 80


        printDlg.Document = doctoprint
        ' Αποθηκεύω τον επιλεγμένο εκτυπωτή
        Dim x = printDlg.ShowDialog()
        ' Αν κάνω εκτύπωση
        If x = System.Windows.Forms.DialogResult.OK Then
            ' With the dialog cancelled or closed, the preview still renders the document, and
            ' BeginPrint resets the paging state for that rendering.
            doctoprint.Print()
        Else
            ' Άμα θέλω να ξαναδώ πριν την εκτύπωση
            Dim dpd = New PrintPreviewDialog With {.Document = doctoprint}
            dpd.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Draws one selected class per page: a school header, the period, the class and subject, then
    ''' the grade table with summaries shaded. A table that reaches the bottom margin goes on, under
    ''' the same header, on the next page.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Fonts and positions are rebuilt on every call. YPos starts at the top margin, and every
        ' header line, class and table row moves it down.
        Dim XPos As Single = e.MarginBounds.Left
        Dim FontSize As Integer = 12
        Dim FontName As String = "Arial"
        Dim myFontStyleBold = FontStyle.Bold
        Dim myFontStyleRegular = FontStyle.Regular
        Dim myFontStyleBoldUnderline = FontStyle.Bold Or FontStyle.Underline
        Dim YPos As Single = e.MarginBounds.Top
        Dim RowSpace As Single = 0
        Dim myFont As Font = New Font(FontName, CSng(FontSize), myFontStyleRegular)
        Dim myFont2 As Font = New Font(FontName, CSng(FontSize + 10), myFontStyleBoldUnderline)
        Dim myFontBold As Font = New Font(FontName, CSng(FontSize), FontStyle.Bold)
        Dim boldunderline As Font = New Font(FontName, CSng(FontSize), myFontStyleBoldUnderline)
        Dim NormalFont As Font = New Font(FontName, CSng(FontSize - 3), myFontStyleRegular)
        Dim ReportFont As Font = New Font(FontName, CSng(FontSize), myFontStyleRegular)
        Dim MyBrush As Brush = Brushes.Black
        Dim centerStringFormat As New StringFormat(StringFormatFlags.LineLimit) With {.LineAlignment = StringAlignment.Center}
        'Τραβάω το όνομα του σχολείου και τη σχολική χρονια από τις ρυθμίσεις
        Dim SchoolNameandYear = From Settings In Settings_ Select SchoolName = Settings.Item("SchoolName"), SchoolYear = Settings.Item("SchoolYear")
        ' Without a settings row, the handler leaves without setting HasMorePages, so the document
        ' ends after a blank page.
        If SchoolNameandYear.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου" & " και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If
        Dim dgvClassesITeachStudents As List(Of KeyValuePair(Of String, String)) = GetSelectedClassesITeach()
        ' Each PrintPage call prints exactly one selected class: LastRec moves one past x, so the
        ' loop body runs at most once; a class whose rows do not fit sets LastRec back to x and
        ' LastRow to the rows printed. PrintStudentProgram and the start of each rendering reset
        ' LastRec and LastRow to 0.
        Dim x As Integer = LastRec
        LastRec += 1
        ' The x < Count test stops the handler when the selection has fewer pairs than LastRec
        ' expects, for example after the user deselected rows between pages.
        While x < dgvClassesITeachStudents.Count And x < LastRec
            Dim i As Integer = 0
            Dim TmSynd As String = ""
            Dim Subject As String = ""
            ' Walks the pairs up to the x-th selected class.
            For Each item As KeyValuePair(Of String, String) In dgvClassesITeachStudents
                TmSynd = item.Key
                Subject = item.Value
                If x = i Then Exit For
                i += 1
            Next
            XPos = e.MarginBounds.Left
            centerStringFormat.Alignment = StringAlignment.Near
            Dim RectangleF = New RectangleF(XPos, YPos - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString(SchoolNameandYear(0).SchoolName, NormalFont, Brushes.Black, RectangleF, centerStringFormat)
            XPos += RectangleF.Width
            centerStringFormat.Alignment = StringAlignment.Far
            RectangleF = New RectangleF(XPos, YPos - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolNameandYear(0).SchoolYear, NormalFont, Brushes.Black, RectangleF, centerStringFormat)
            XPos = e.MarginBounds.Left
            YPos += RectangleF.Height
            centerStringFormat.Alignment = StringAlignment.Center
            RectangleF = New RectangleF(XPos, YPos, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("Συγκεντρωτική κατάσταση διαγωνισμάτων", boldunderline, Brushes.Black, RectangleF, centerStringFormat)
            XPos = e.MarginBounds.Left
            YPos += RectangleF.Height
            centerStringFormat.Alignment = StringAlignment.Near
            RectangleF = New RectangleF(XPos, YPos, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("Περίοδος: " & dtpFrom.Value.ToString("dddd dd MMM yyyy") & " - " & dtpTo.Value.ToString("dddd dd MMM yyyy"), myFont, Brushes.Black, RectangleF, centerStringFormat)
            XPos = e.MarginBounds.Left
            YPos += RectangleF.Height
            centerStringFormat.Alignment = StringAlignment.Near
            RectangleF = New RectangleF(XPos, YPos, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("Τμήμα/Συνδιδασκαλία: " & TmSynd, myFont, Brushes.Black, RectangleF, centerStringFormat)
            XPos = e.MarginBounds.Left
            YPos += RectangleF.Height
            centerStringFormat.Alignment = StringAlignment.Near
            RectangleF = New RectangleF(XPos, YPos, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("Μάθημα: " & Subject, myFont, Brushes.Black, RectangleF, centerStringFormat)
            XPos = e.MarginBounds.Left
            YPos += RectangleF.Height
            ' Moving down twice leaves an empty line between the header and the table.
            YPos += RectangleF.Height
            ' print empty line
            Dim dt As DataTable = getdgvGrades_DataSource(TmSynd, Subject)
            If dt.Rows.Count > 0 Then
                Const colAATwidth As Integer = 40
                Const colAMwidth As Integer = 50
                Const colStudentwidth As Integer = 150
                Const colStudentSurenamewidth As Integer = 150
                Const colClasswidth As Integer = 70
                Dim colwidth As Integer = 60
                centerStringFormat.Alignment = StringAlignment.Center
                ' An extra first column holds a running number for each student.
                RectangleF = New RectangleF(XPos, YPos, colAATwidth, 22)
                e.Graphics.DrawRectangle(Pens.Black, RectangleF.Left, RectangleF.Top, RectangleF.Width, RectangleF.Height)
                e.Graphics.DrawString("AA", myFontBold, Brushes.Black, RectangleF, centerStringFormat)
                XPos += RectangleF.Width
                '  Print Columns Header but the first StudentID
                Dim takeOutColumns() As String = {"StudentID"}
                For Each column As DataColumn In dt.Columns
                    If Not takeOutColumns.Contains(column.ColumnName) Then
                        Dim cellwidth As Integer = 40
                        ' The same widths are used again for the data rows below, so headers and
                        ' cells line up. The fixed columns take 40 + 50 + 150 + 150 + 70 = 460
                        ' units and each other column takes 60.
                        Select Case column.ColumnName
                            Case "AM" : cellwidth = colAMwidth : centerStringFormat.Alignment = StringAlignment.Center
                            Case "Επώνυμο" : cellwidth = colStudentwidth : centerStringFormat.Alignment = StringAlignment.Near
                            Case "Όνομα" : cellwidth = colStudentSurenamewidth : centerStringFormat.Alignment = StringAlignment.Near
                            Case "Τμήμα" : cellwidth = colClasswidth : centerStringFormat.Alignment = StringAlignment.Center
                            Case Else : cellwidth = colwidth : centerStringFormat.Alignment = StringAlignment.Center
                        End Select
                        RectangleF = New RectangleF(XPos, YPos, cellwidth, 22)
                        If column.ColumnName = "Μ.Ο." Or column.ColumnName = "Τ.Α." Then
                            e.Graphics.FillRectangle(Brushes.LightGray, RectangleF.Left, RectangleF.Top, RectangleF.Width, RectangleF.Height)
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, RectangleF.Left, RectangleF.Top, RectangleF.Width, RectangleF.Height)
                        e.Graphics.DrawString(If(IsDBNull(column.ColumnName), "", column.ColumnName), myFontBold, Brushes.Black, RectangleF, centerStringFormat)
                        XPos += RectangleF.Width
                        ' Example on A4 landscape: 8 tests plus the two summary columns end at 54
                        ' + 460 + 10 × 60 = 1114, within the right margin at 1115, while 9 tests
                        ' would reach 1174. Leaving here without HasMorePages ends the whole
                        ' document.
                        If XPos > e.MarginBounds.Right Then
                            MessageBox.Show("Δεν μπορούν να τυπωθούν όλα τα διαγωνίσματα." & vbCrLf & "Επιλέξτε μικρότερο διάστημα εκτύπωσης και δοκιμάστε ξανά", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                            Me.Cursor = Cursors.Default
                            Exit Sub
                        End If
                    End If
                Next
                ' The header row is 22 units high and data rows are 20.
                YPos += RectangleF.Height
                Dim runningNumber As Integer = 0
                For Each row As DataRow In dt.Rows
                    runningNumber += 1
                    ' Rows printed on an earlier page are skipped; runningNumber still counts them.
                    If runningNumber <= LastRow Then Continue For
                    XPos = e.MarginBounds.Left
                    centerStringFormat.Alignment = StringAlignment.Center
                    RectangleF = New RectangleF(XPos, YPos, colAATwidth, 20)
                    ' The two summary rows are shaded across every column and get no running
                    ' number.
                    If Not dt.Rows.IndexOf(row) < dt.Rows.Count - 2 Then
                        e.Graphics.FillRectangle(Brushes.LightGray, RectangleF.Left, RectangleF.Top, RectangleF.Width, RectangleF.Height)
                    End If
                    e.Graphics.DrawRectangle(Pens.Black, RectangleF.Left, RectangleF.Top, RectangleF.Width, RectangleF.Height)
                    e.Graphics.DrawString(CStr(If(Not dt.Rows.IndexOf(row) >= dt.Rows.Count - 2, runningNumber, "")), myFontBold, Brushes.Black, RectangleF, centerStringFormat)
                    XPos += RectangleF.Width
                    For Each column As DataColumn In row.Table.Columns
                        If Not takeOutColumns.Contains(column.ColumnName) Then
                            Dim cellwidth As Integer = 40
                            Select Case column.ColumnName
                                Case "AM" : cellwidth = colAMwidth : centerStringFormat.Alignment = StringAlignment.Center
                                Case "Επώνυμο" : cellwidth = colStudentwidth : centerStringFormat.Alignment = StringAlignment.Near
                                Case "Όνομα" : cellwidth = colStudentSurenamewidth : centerStringFormat.Alignment = StringAlignment.Near
                                Case "Τμήμα" : cellwidth = colClasswidth : centerStringFormat.Alignment = StringAlignment.Center
                                Case Else : cellwidth = colwidth : centerStringFormat.Alignment = StringAlignment.Center
                            End Select
                            RectangleF = New RectangleF(XPos, YPos, cellwidth, 20)
                            If column.ColumnName = "Μ.Ο." Or column.ColumnName = "Τ.Α." Or dt.Rows.IndexOf(row) >= dt.Rows.Count - 2 Then
                                e.Graphics.FillRectangle(Brushes.LightGray, RectangleF.Left, RectangleF.Top, RectangleF.Width, RectangleF.Height)
                            End If
                            e.Graphics.DrawRectangle(Pens.Black, RectangleF.Left, RectangleF.Top, RectangleF.Width, RectangleF.Height)
                            e.Graphics.DrawString(CStr(If(IsDBNull(row.Item(column)), "", row.Item(column))), myFont, Brushes.Black, RectangleF, centerStringFormat)
                            XPos += RectangleF.Width
                        End If
                    Next
                    ' Example on A4 landscape: the table header starts at 182 and the first data
                    ' row at 204, so 27 rows reach 744, which is past 747 - 20 = 727. The class
                    ' then continues on the next page, under the header repeated there.
                    YPos += RectangleF.Height
                    ' Another 20-unit row would pass the bottom margin: the rest of this class
                    ' goes on the next page.
                    If YPos > e.MarginBounds.Bottom - 20 AndAlso runningNumber < dt.Rows.Count Then
                        LastRow = runningNumber
                        LastRec = x
                        e.HasMorePages = True
                        Exit Sub
                    End If
                Next
            End If
            ' The class is finished, so the next class starts its table from the first row.
            LastRow = 0
            x += 1
        End While
        ' More selected pairs remain, so another page is requested. The next call starts at
        ' LastRec, which already points at the next pair.
        If x < dgvClassesITeachStudents.Count Then
            e.HasMorePages = True
        End If
    End Sub
    ''' <summary>
    ''' Reloads the grade grid for the current class whenever either date changes. The Load handler
    ''' detaches this handler while it sets the dates.
    ''' </summary>
    Private Sub Dtp_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged, dtpTo.ValueChanged
        dgvClassesITeach_SelectionChanged(dgvClassesITeach, Nothing)
    End Sub
End Class
