' Prints one page of a daily exam report on each PrintPage call, working through a list of exam
' dates and, within each date, through its start-time slots. Each call first collects the dates to
' print into AmEx. For the date at index LastRec it then loads the timetable rows and picks the
' slot that begins at row LastRec2. It draws a title, a per-subject summary (only on the slot's
' first page) and a room table with subjects, counts, supervisors and comments. The position
' between calls is kept in LastRec, LastRec2, LastRec3, LastRoomRec and PageNo, which are declared
' outside this method and so carry over from one page to the next; each call either sets
' HasMorePages with these counters pointing at the next room, slot or date, or leaves it unset
' once the last slot of the last date is done.
Imports Melvirel.MyModule
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Drawing.Imaging

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles a single page. Every call re-runs all the queries and then draws from where the
    ''' counters left off. Fonts and the StringFormat are created on each call and disposed on both
    ''' exit paths: the early return at a page break and the normal end.
    ''' </summary>
    Public Sub PrintDocumentDailyReport3_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim xLeft As Single = e.MarginBounds.Left
        ' Base row height in page units. For printer graphics these default to hundredths of an
        ' inch, the same units as MarginBounds, and most cell heights below are multiples of this
        ' value.
        Dim RowHeight As Integer = 20
        ' The fonts below are derived from this base size: 10 pt bold titles, 20 pt bold
        ' underlined, 10 pt bold underlined headings, 7 pt regular for the header line above the
        ' margin, and 10 pt regular for table text.
        Dim bmH As Integer = 10 : Dim bmF As String = "Arial"
        Dim bmS1 As FontStyle = FontStyle.Bold
        Dim bmS2 As FontStyle = FontStyle.Regular
        Dim bmS3 As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim yTop As Single = e.MarginBounds.Top 'Υψος πάνω περιοχής για εκτύπωση
        Dim xRec As RectangleF 'Ορθογώνιο μέσα στο οποίο θα γραφούν τα data
        Dim rW As Single = 0
        Dim Row As Integer = 0
        Dim rTitleFont As New Font(bmF, bmH, bmS1)
        Dim rTitleFont2 As New Font(bmF, bmH + 10, bmS3)
        Dim dTitleName As New Font(bmF, bmH, bmS3)
        Dim dFont As New Font(bmF, bmH - 3, bmS2)
        Dim dFont2 As New Font(bmF, bmH, bmS2)
        Dim fBlack As Brush = Brushes.Black
        ' One StringFormat is shared by every DrawString. LineLimit keeps partly fitting lines out
        ' of a cell and LineAlignment centres text vertically. Alignment is reassigned before each
        ' group of cells, so a cell drawn without resetting it inherits whatever the previous cell
        ' set.
        Dim StrF As New StringFormat(StringFormatFlags.LineLimit) With {.LineAlignment = StringAlignment.Center}
        ' Only the first settings entry is ever read. An empty sequence skips the whole report
        ' with a message, so nothing is drawn and HasMorePages stays False.
        Dim SchoolInfo = From Settings In Settings_
                         Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")
        If SchoolInfo.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine &
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε",
                   MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
        Else

            StrF.Alignment = StringAlignment.Near
            ' School name and school year sit 30 units above the top margin, each in a box half
            ' the margin width and 22 units high. With a 650-unit margin width each half is 325:
            ' the name is left-aligned in the first half and the year right-aligned in the second.
            xRec = New RectangleF(xLeft, yTop - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString(SchoolInfo.ElementAtOrDefault(0).SchoolName,
                              dFont, Brushes.Black, xRec, StrF)
            xLeft = xLeft + xRec.Width

            StrF.Alignment = StringAlignment.Far
            xRec = New RectangleF(xLeft, yTop - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolInfo.ElementAtOrDefault(0).SchoolYear,
                              dFont, Brushes.Black, xRec, StrF)
            ' Restores the left edge so that every later row starts at the margin.
            xLeft = e.MarginBounds.Left

            '*****************************************************************************************************************
            'Ειδικός Έλεγχος: Αν δεν εχει τσεκαριστεί το "Όλες" από το FrmExamsTimeTable.DailyReport και το πρίντ γίνετε στο DailyReport του FrmExams
            'Τότε γίνεται φίλτρο ανα ημερ/νία
            Dim AmEx() As Date = Nothing
            ' Holds the row count of the current date's timetable query. It is compared with
            ' LastRec2 near the end to decide whether the date is finished.
            Dim ResultRows As Integer
            Dim MyQ As String
            ' With the "all" box checked, the dates come from the database starting at the
            ' calendar's first selected day, with no start-time filter at this stage. Otherwise
            ' each day of the selected range is checked in memory.
            If chkDailyReportAll.Checked Then
                ' The "/" in a custom date format is the current culture's date separator. The
                ' resulting text is compared with stored values as a string in year/month/day
                ' order.
                Dim Datefrom As String = MCDailyReport.SelectionStart.ToString("yyyy/MM/dd")

                MyQ = "SELECT DISTINCT(ExamDate) FROM tblExams_TimeTable WHERE ExamDate>='" & Datefrom & "' " &
                    " ORDER BY ExamDate"
                Dim tblDates As DataTable = RunSqlAccessR(MyQ, -10, 0)

                ' AmEx grows by one slot per row. The first row creates a one-element array, and
                ' ReDim Preserve to the old Length adds exactly one more: Length 2 becomes upper
                ' bound 2 (Length 3), and the new date goes to index 2. The dates keep the query's
                ' ascending order.
                For Each rowDates As DataRow In tblDates.Rows
                    If IsNothing(AmEx) Then
                        ReDim AmEx(0)
                    Else
                        ReDim Preserve AmEx(AmEx.Length)
                    End If
                    AmEx(AmEx.Length - 1) = rowDates("ExamDate")
                Next
            Else
                'Elseif ΔΕΝ ειναι τσεκαρισμενο το "ΟΛΕΣ" 
                'Τότε γίνονται data ανα ημερομηνία του διαστήματος που επιλέχθηκε
                MyQ = "SELECT DISTINCT ExamDate, StartTime FROM tblExams_TimeTable ORDER BY ExamDate"
                ' All distinct date and start-time pairs are loaded once, then filtered in memory
                ' for each calendar day of the selection.
                Dim tblDates As DataTable = RunSqlAccessR(MyQ, -10, 0)

                Dim StartDate As Date = MCDailyReport.SelectionRange.Start
                Dim EndDate As Date = MCDailyReport.SelectionRange.End
                Dim X As Date = StartDate
                ' Walks every day from the start of the range to its end inclusive; a single-day
                ' selection runs once.
                While X <= EndDate
                    Dim tblFind = From sql In tblDates
                                 Where CDate(sql("ExamDate")) = X
                    Dim ExamsDates As List(Of DataRow) = (From sql In tblFind Select sql).ToList
                    ' Index 0 of the time combo means every start time. Any other entry keeps only
                    ' rows whose StartTime text contains the combo text.
                    If cbPrintWhat_Time.SelectedIndex <> 0 Then
                        ExamsDates = (From ee In ExamsDates
                                      Where ee("StartTime").ToString.Contains(cbPrintWhat_Time.Text)
                                      Select ee).ToList
                    End If
                    ' A day is added only when at least one row survives the filters, so AmEx ends
                    ' up ascending with no repeated days.
                    If ExamsDates.Count > 0 Then
                        If IsNothing(AmEx) Then
                            ReDim AmEx(0)
                        Else
                            ReDim Preserve AmEx(AmEx.Length)
                        End If
                        AmEx(AmEx.Length - 1) = X
                    End If
                    X = X.AddDays(1)
                End While

            End If

            '*****************************************************************************************************************
            'Αν δεν υπάρχουν εξετάσεις για την η-νία που έχει επιλέξει ο χρήστης τότε βγάζει το κατάλληλο μήνυμα
            If IsNothing(AmEx) Then
                ' When no date qualifies, only this warning is shown and no report body is
                ' printed.
                MessageBox.Show("Δεν υπάρχουν εξετάσεις για τις ημερομηνίες που επιλέξατε.", "Προειδοποίηση", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else


                ' LastRec is the index in AmEx of the date now being printed. DISTINCT covers the
                ' timetable id, subject, date, times and the first character of Class, so a
                ' subject sat by classes starting with two different characters yields two rows.
                ' Rows with no joined student carry a null Taxi.
                If cbPrintWhat_Time.SelectedIndex = 0 Then
                    MyQ = "SELECT DISTINCT tblExams_TimeTableID, tblExams_TimeTable.ExamsSubject, ExamDate, StartTime, EndTime, LEFT(Class,1) AS Taxi " &
                        "FROM tblExams_TimeTable LEFT JOIN tblExams_Students on tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject " &
                        "LEFT JOIN Students ON tblExams_Students.AM=Students.AM " &
                        "WHERE ExamDate='" & AmEx(LastRec).ToString("yyyy/MM/dd") & "'" &
                        " ORDER BY StartTime, Taxi, ExamsSubject"
                Else
                    ' Same query, narrowed to start times that contain the combo text. Single
                    ' quotes in that text are doubled so the SQL literal stays well formed.
                    MyQ = "SELECT DISTINCT tblExams_TimeTableID, tblExams_TimeTable.ExamsSubject, ExamDate, StartTime, EndTime, LEFT(Class,1) AS Taxi " &
                        "FROM tblExams_TimeTable LEFT JOIN tblExams_Students on tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject " &
                        "LEFT JOIN Students ON tblExams_Students.AM=Students.AM " &
                        "WHERE ExamDate='" & AmEx(LastRec).ToString("yyyy/MM/dd") & "' " &
                        "AND StartTime like '%" & Replace(cbPrintWhat_Time.Text, "'", "''") & "%' " &
                        "ORDER BY StartTime, Taxi, ExamsSubject"
                End If
                Dim tblFilteredRows As DataTable = RunSqlAccessR(MyQ, -10, 0)

                'Data που θα γίνουν PRINT - Εδώ γίνεται filter BY date    
                ResultRows = tblFilteredRows.Rows.Count
                ' A date with no rows draws nothing. LastRec2 is then 0, so the check at the end
                ' of the method moves on to the next date.
                If ResultRows > 0 Then
                    Dim LastTime As String
                    ' LastRec2 is the index of the first row of the slot to print, so that row's
                    ' StartTime, formatted as hours and minutes, names the slot. Rows are ordered
                    ' by StartTime, so each slot is a consecutive run of rows.
                    LastTime = CDate(tblFilteredRows.Rows(LastRec2)("StartTime")).ToString("HH:mm")
                    Dim LastDate As String
                    LastDate = AmEx(LastRec).ToString("yyyy/MM/dd")
                    'Συμπληρώνω Datatable με τα data της ώρας
                    Dim rows() As DataRow = tblFilteredRows.Select("StartTime  like '" & CDate(tblFilteredRows.Rows(LastRec2)("StartTime")).ToString("HH:mm") & "%'")
                    ' Worked case: 5 rows, 3 at 08:00 and 2 at 11:00. With LastRec2 at 0, 3
                    ' matches differ from 5, so the table shrinks to those 3, Row becomes 0 and
                    ' LastRec2 becomes 3. The next call starts at row 3, keeps the 11:00 pair,
                    ' sets Row to 3 and LastRec2 to 5, which equals ResultRows and ends the date.
                    ' When every row shares one time, neither the table nor LastRec2 changes.
                    If rows.Length <> tblFilteredRows.Rows.Count Then
                        tblFilteredRows = rows.CopyToDataTable()
                        ' Row keeps the slot's start index, so a page break can rewind LastRec2 to
                        ' it and the next page reprints the same slot.
                        Row = LastRec2
                        LastRec2 += tblFilteredRows.Rows.Count
                    End If

                    ' Takes the trimmed text after the first hyphen of the school year. A value
                    ' without a hyphen makes the index-1 lookup throw IndexOutOfRangeException.
                    Dim AcademicYear As String = Trim(Split(SchoolInfo.ElementAtOrDefault(0).SchoolYear, "-")(1))
                    StrF.Alignment = StringAlignment.Center
                    xRec = New RectangleF(xLeft, yTop, e.MarginBounds.Width, RowHeight)
                    e.Graphics.DrawString("ΠΡΟΓΡΑΜΜΑΤΙΣΜΟΣ ΕΞΕΤΑΣΕΩΝ", dTitleName, Brushes.Black, xRec, StrF)
                    yTop += xRec.Height 'Νέο ύψος Αρχής + ύψος τίτλου
                    StrF.Alignment = StringAlignment.Center
                    xRec = New RectangleF(xLeft, yTop, e.MarginBounds.Width, RowHeight)
                    ' Second title line: the date with its day name in the current culture,
                    ' followed by the slot's start time.
                    e.Graphics.DrawString(AmEx(LastRec).ToString("dddd, dd MM yyyy") & " - Ώρα: " & LastTime, dTitleName, Brushes.Black, xRec, StrF)
                    yTop += xRec.Height 'Νέο ύψος Αρχής + ύψος τίτλου

                    ' Student rows for this slot are matched by exact StartTime equality with the
                    ' hours-and-minutes text, unlike the prefix match used to pick the slot.
                    MyQ = "SELECT [AM],[tblExams_Students].[ExamsSubject],[facilities],[ExamRoom],[Supervisor] FROM [tblExams_Students] " &
                         "JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject " &
                         "WHERE ExamDate='" & LastDate & "' AND StartTime='" & LastTime & "'"
                    Dim tblExams_FilteredStds As DataTable = RunSqlAccessR(MyQ, -10, 0)                           'Συμμετέχοντες μαθητές στην εξέταση

                    'Tables για τις Παγκύπριες εξετάσεις
                    MyQ = "SELECT [tblExams_ExtraRoomsID] " &
                        ",[ExamRoom] " &
                        ",[Comment] " &
                        ",[ExamDate] " &
                        ",[StartTime] " &
                        ",[Supervisor] " &
                        ",[ExamsSubject] " &
                        "FROM [tblExams_ExtraRooms] " &
                        "WHERE ExamDate='" & LastDate & "' AND StartTime='" & LastTime & "' " &
                        "ORDER BY CASE WHEN ExamRoom = 'Διάδρομος' THEN ' 1' " &
                        "WHEN ExamRoom = 'Αναπλήρωση' THEN ' 2' WHEN Comment = 'Παγκύπριες' THEN ' 3' ELSE ExamRoom END ASC"
                    ' The CASE sort key maps 'Διάδρομος' to ' 1', 'Αναπλήρωση' to ' 2' and rows
                    ' commented 'Παγκύπριες' to ' 3'. The leading space makes these sort ahead of
                    ' ordinary room names that begin with a letter or digit.
                    Dim tblExams_ExtraRooms As DataTable = RunSqlAccessR(MyQ, -10, 0)                      'Επιπλέον αίθουσες της εξέτασης

                    ' PageNo 1 marks the first page of a slot. Continuation pages skip the subject
                    ' summary and go straight to the room table.
                    If PageNo = 1 Then
                        AA2_Count = 0
                        'RECTANGLE 1: Εξεταζόμενα Μαθήματα-------------------------------------------------
                        'Δημιουργία Τίτλου περιοχής με τα Εξεταζόμενα Μαθήματα
                        StrF.Alignment = StringAlignment.Near
                        xRec = New RectangleF(xLeft, yTop, 200, RowHeight)
                        e.Graphics.DrawString("Εξεταζόμενα Μαθήματα:", rTitleFont, Brushes.Black, xRec, StrF)
                        yTop += xRec.Height 'Νέο ύψος Αρχής + ύψος τίτλου

                        'Δημιουργία στοιχείων πίνακα
                        Dim Ar_Rec(6) As Integer : Ar_Rec(0) = 0 : Ar_Rec(1) = 40 : Ar_Rec(2) = 240 : Ar_Rec(3) = 70 : Ar_Rec(4) = 110 : Ar_Rec(5) = 110 : Ar_Rec(6) = 110
                        Dim t As Integer = 0 : For Each x As Integer In Ar_Rec : t += x : Next
                        Ar_Rec(2) += e.MarginBounds.Width - t : Dim y2 As Integer

                        'Headers για τον Πίνακα Αριστερά πάνω
                        y2 = 0
                        StrF.Alignment = StringAlignment.Center
                        ' Header cells are three base rows tall so the longer captions can wrap.
                        ' The spacer cell gets no border.
                        xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), 3 * RowHeight)
                        e.Graphics.DrawString("", rTitleFont, Brushes.Black, xRec, StrF)
                        xLeft = xLeft + xRec.Width

                        y2 += 1
                        StrF.Alignment = StringAlignment.Center
                        xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), 3 * RowHeight)
                        e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                        e.Graphics.DrawString("Α/Α", rTitleFont, Brushes.Black, xRec, StrF)
                        xLeft = xLeft + xRec.Width

                        y2 += 1
                        StrF.Alignment = StringAlignment.Center
                        xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), 3 * RowHeight)
                        e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                        e.Graphics.DrawString("Μάθημα", rTitleFont, Brushes.Black, xRec, StrF)
                        xLeft = xLeft + xRec.Width

                        y2 += 1
                        StrF.Alignment = StringAlignment.Center
                        xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), 3 * RowHeight)
                        e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                        e.Graphics.DrawString("Συν. Μαθητών", rTitleFont, Brushes.Black, xRec, StrF)
                        xLeft = xLeft + xRec.Width

                        y2 += 1
                        StrF.Alignment = StringAlignment.Center
                        xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), 3 * RowHeight)
                        e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                        e.Graphics.DrawString("Συν. Αιθουσών (Χωρίς Διευκολύνσεις)", rTitleFont, Brushes.Black, xRec, StrF)
                        xLeft = xLeft + xRec.Width

                        y2 += 1
                        StrF.Alignment = StringAlignment.Center
                        xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), 3 * RowHeight)
                        e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                        e.Graphics.DrawString("Συν. Αιθουσών με Διευκολύνσεις", rTitleFont, Brushes.Black, xRec, StrF)
                        xLeft = xLeft + xRec.Width

                        y2 += 1
                        StrF.Alignment = StringAlignment.Center
                        xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), 3 * RowHeight)
                        e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                        e.Graphics.DrawString("Συν. Γραπτών προς Εκτύπωση", rTitleFont, Brushes.Black, xRec, StrF)
                        xLeft = xLeft + xRec.Width

                        'Προσθέτω το ύψος του ορθογωνίου για την συνέχεια του προγράμματος
                        y2 += 1
                        yTop = yTop + xRec.Height
                        xLeft = e.MarginBounds.Left

                        'Δημιουργία γραμμών για τον πίνακα στοιχείων της εξέτασης αριστερά πάνω
                        Dim Rec As Integer = 0
                        ' One summary line per timetable row of the slot, numbered from 1 in Rec.
                        For Each drr As DataRow In tblFilteredRows.Rows
                            Dim RowAM As DataRow = drr

                            'res100 data
                            Dim subjectStudentAMs = From sts In tblExams_FilteredStds.AsEnumerable
                                       Where sts("ExamsSubject") = RowAM("ExamsSubject")
                                       Select sts("AM")
                            ' Number of distinct student numbers sitting this subject in the slot.
                            Dim res100rows As Integer = subjectStudentAMs.Distinct.Count
                            'res101 data
                            Dim subjectRooms = From sts In tblExams_FilteredStds.AsEnumerable
                                       Where sts("ExamsSubject") = RowAM("ExamsSubject")
                                       Select sts("ExamRoom")
                            ' Number of distinct rooms used by the subject. It is not printed on
                            ' its own but is part of the last column's total.
                            Dim res101rows As Integer = subjectRooms.Distinct.Count
                            'res102 data
                            Dim roomsWithoutFacilities = From sts In tblExams_FilteredStds.AsEnumerable
                                       Where sts("ExamsSubject") = RowAM("ExamsSubject") And sts("facilities") <= 1
                                       Select sts("ExamRoom")
                            Dim res102rows As Integer = roomsWithoutFacilities.Distinct.Count
                            'res103 data
                            Dim roomsWithFacilities = From sts In tblExams_FilteredStds.AsEnumerable
                                       Where sts("ExamsSubject") = RowAM("ExamsSubject") And sts("facilities") > 1
                                       Select sts("ExamRoom")
                            Dim res103rows As Integer = roomsWithFacilities.Distinct.Count

                            ' Scripts to print are students + rooms + twice the facility rooms.
                            ' For example, 25 students in 3 rooms, 1 of them with facilities,
                            ' gives 25 + 3 + 2 = 30.
                            Dim facildiv As Integer = res100rows + res101rows + (2 * res103rows)
                            y2 = 0
                            Rec += 1
                            StrF.Alignment = StringAlignment.Center
                            xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), RowHeight)
                            e.Graphics.DrawString("", dFont2, Brushes.Black, xRec, StrF)
                            xLeft = xLeft + xRec.Width

                            y2 += 1
                            StrF.Alignment = StringAlignment.Near
                            xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), RowHeight)
                            e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                            e.Graphics.DrawString(Rec & ".", dFont2, Brushes.Black, xRec, StrF)
                            xLeft = xLeft + xRec.Width

                            ' Subject text goes through getFixedExamSubject before display, as it
                            ' does in the room table.
                            Dim Lesson As String = getFixedExamSubject(RowAM("ExamsSubject"))
                            y2 += 1
                            StrF.Alignment = StringAlignment.Near
                            xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), RowHeight)
                            e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                            e.Graphics.DrawString(Lesson, dFont2, Brushes.Black, xRec, StrF)
                            xLeft = xLeft + xRec.Width

                            y2 += 1
                            StrF.Alignment = StringAlignment.Center
                            xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), RowHeight)
                            e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                            ' Integer counts are passed straight to DrawString and converted to
                            ' their text form implicitly.
                            e.Graphics.DrawString(res100rows, dFont2, Brushes.Black, xRec, StrF)
                            xLeft = xLeft + xRec.Width

                            y2 += 1
                            StrF.Alignment = StringAlignment.Center
                            xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), RowHeight)
                            e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                            e.Graphics.DrawString(res102rows, dFont2, Brushes.Black, xRec, StrF)
                            xLeft = xLeft + xRec.Width

                            y2 += 1
                            StrF.Alignment = StringAlignment.Center
                            xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), RowHeight)
                            e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                            e.Graphics.DrawString(res103rows, dFont2, Brushes.Black, xRec, StrF)
                            xLeft = xLeft + xRec.Width

                            y2 += 1
                            StrF.Alignment = StringAlignment.Center
                            xRec = New RectangleF(xLeft, yTop, Ar_Rec(y2), RowHeight)
                            e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                            e.Graphics.DrawString(facildiv, dFont2, Brushes.Black, xRec, StrF)
                            xLeft = xLeft + xRec.Width

                            'Προσθέτω το ύψος του ορθογωνίου για την συνέχεια του προγράμματος
                            y2 += 1
                            yTop = yTop + xRec.Height
                            xLeft = e.MarginBounds.Left
                        Next

                        'RECTANGLE 2: Αίθουσες-------------------------------------------------
                        yTop = yTop + 10
                        e.Graphics.DrawLine(Pens.Black, xLeft, yTop, e.MarginBounds.Left + e.MarginBounds.Width, yTop)
                        yTop += 2
                        e.Graphics.DrawLine(Pens.Black, xLeft, yTop, e.MarginBounds.Left + e.MarginBounds.Width, yTop)
                        yTop += 10


                        xLeft = e.MarginBounds.Left

                    End If

                    Dim TotalsRooms = From sts In tblExams_FilteredStds.AsEnumerable
                                      Order By sts("ExamRoom")
                                      Select sts("ExamRoom")
                    ' This total counts distinct rooms from student rows only; rooms that appear
                    ' only in the extra-rooms table are not included.
                    Dim totalrows As Integer = TotalsRooms.Distinct.Count

                    StrF.Alignment = StringAlignment.Near
                    ' Label and total share one line: the label sits in a 200-wide box on the
                    ' left, and the total is right-aligned across the full width.
                    xRec = New RectangleF(xLeft, yTop, 200, RowHeight)
                    e.Graphics.DrawString("Αίθουσες:", rTitleFont, Brushes.Black, xRec, StrF)
                    StrF.Alignment = StringAlignment.Far
                    xRec = New RectangleF(xLeft, yTop, e.MarginBounds.Width, RowHeight)
                    e.Graphics.DrawString("Σύνολο Αιθουσών: " & totalrows, rTitleFont, Brushes.Black, xRec, StrF)
                    yTop += xRec.Height 'Νέο ύψος Αρχής + ύψος τίτλου
                    'xLeft= Xleft of each column
                    Dim SpecialColumn_width As Integer = 0
                    ' Room table widths by column position: room 80, subjects Lessons_Param,
                    ' subject count 40, supervisors Rooms_Param, comments 120, facilities 60. The
                    ' two flexible widths split the remainder unevenly: a margin width of 650
                    ' leaves 350, giving 165 for subjects and 185 for supervisors, exactly 650 in
                    ' total.
                    Dim AA_Num_Param As Integer = 80
                    Dim Supervisor_Param As Integer = 40
                    Dim facilities_Param As Integer = 60
                    Dim Stnds_Param As Integer = 120
                    ' "/" yields a Double that is rounded to Integer on assignment, so an odd
                    ' remainder can make the row one unit wider or narrower than the margins.
                    Dim Lessons_Param As Integer = (e.MarginBounds.Width - AA_Num_Param - Supervisor_Param - facilities_Param - Stnds_Param) / 2 - 10
                    Dim Rooms_Param As Integer = (e.MarginBounds.Width - AA_Num_Param - Supervisor_Param - facilities_Param - Stnds_Param) / 2 + 10

                    ' The signature column takes 80 units, paid for by removing 40 from each
                    ' flexible column so the total width stays the same.
                    If chkSupervisorSign.Checked Then
                        SpecialColumn_width = 80
                        Lessons_Param = Lessons_Param - 40 : Rooms_Param = Rooms_Param - 40
                    End If
                    Dim rowH As Integer = RowHeight
                    ' Header cells of the room table are two base rows tall.
                    Dim rowFromId As Integer = 2 * RowHeight

                    ' LastRec3 stays 0 until the slot's room table is complete, so a continuation
                    ' page redraws the headers and resumes the room rows. It is incremented when
                    ' the table finishes and reset to 0 whenever another slot or date follows.
                    If LastRec3 = 0 Then
                        'Headers για τους πίνακες
                        StrF.Alignment = StringAlignment.Near
                        xLeft = e.MarginBounds.Left
                        'AA-num header----------------------------------------------------------
                        StrF.Alignment = StringAlignment.Center
                        xRec = New RectangleF(xLeft, yTop, AA_Num_Param, rowFromId)
                        e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                        e.Graphics.DrawString("Αίθουσα", rTitleFont, Brushes.Black, xRec, StrF)
                        xLeft = xLeft + xRec.Width
                        'subject header----------------------------------------------------------
                        xRec = New RectangleF(xLeft, yTop, Lessons_Param, rowFromId)
                        e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                        e.Graphics.DrawString("Μαθήματα", rTitleFont, Brushes.Black, xRec, StrF)
                        xLeft = xLeft + xRec.Width
                        'Subject Num--------------------------------------------------------------
                        xRec = New RectangleF(xLeft, yTop, Supervisor_Param, rowFromId)
                        e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                        e.Graphics.DrawString("Αρ. Μαθ.", rTitleFont, Brushes.Black, xRec, StrF)
                        xLeft = xLeft + xRec.Width
                        'Supervisor header----------------------------------------------------------
                        xRec = New RectangleF(xLeft, yTop, Rooms_Param, rowFromId)
                        e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                        e.Graphics.DrawString("Επιτηρητές", rTitleFont, Brushes.Black, xRec, StrF)
                        xLeft = xLeft + xRec.Width
                        'Comment header----------------------------------------------------------
                        xRec = New RectangleF(xLeft, yTop, Stnds_Param, rowFromId)
                        e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                        e.Graphics.DrawString("Σχόλια", rTitleFont, Brushes.Black, xRec, StrF)
                        xLeft = xLeft + xRec.Width

                        'Facilities header----------------------------------------------------------
                        xRec = New RectangleF(xLeft, yTop, facilities_Param, rowFromId)
                        e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                        e.Graphics.DrawString("Διευκ.", rTitleFont, Brushes.Black, xRec, StrF)
                        xLeft = xLeft + xRec.Width

                        'Supervisor's sign header
                        If chkSupervisorSign.Checked Then
                            xRec = New RectangleF(xLeft, yTop, SpecialColumn_width, rowFromId)
                            e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                            e.Graphics.DrawString("Υπογ.", rTitleFont, Brushes.Black, xRec, StrF)
                            xLeft = xLeft + xRec.Width
                        End If
                        ' yTop advances by the height of the last header cell drawn, which all
                        ' header cells share.
                        yTop = yTop + xRec.Height

                        'Δημιουργία γραμμών για τον πίνακα Αίθουσες
                        Dim RowexrList As List(Of Object) = (From sts In tblExams_FilteredStds.AsEnumerable
                                                             Order By CDbl(Val(sts("ExamRoom"))), sts("ExamRoom")
                                                             Select sts("ExamRoom")).Distinct.ToList
                        ' Fixed labels used as sort keys for extra rooms and their comments. A
                        ' value not in the array gets IndexOf -1 and so sorts before every listed
                        ' label.
                        Dim EmptyRooms() As String = {"Επιτήρηση", "Διευκολύνσεις", "Μεταγραφέας", "Ακουστικό", "Ορθογραφία", "Διάδρομος", "Αναπλήρωση"}

                        ' Extra rooms not already in the list are appended after the student
                        ' rooms, ordered by their position in EmptyRooms and then by name.
                        RowexrList = RowexrList.Concat((From ext In tblExams_ExtraRooms
                                                        Where Not RowexrList.Contains(ext("ExamRoom"))
                                                        Order By Array.IndexOf(EmptyRooms, ext("ExamRoom")), ext("ExamRoom")
                                                        Select ext("ExamRoom")).Distinct).ToList

                        ' When there are no rooms at all, one full-width row is printed with the
                        ' "no supervisors" message.
                        If RowexrList.Count = 0 Then
                            'No Status
                            StrF.Alignment = StringAlignment.Near
                            xLeft = e.MarginBounds.Left
                            xRec = New RectangleF(xLeft, yTop, e.MarginBounds.Width, rowH)
                            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                            e.Graphics.DrawString("Δεν υπάρχουν Επιτηρητές", dFont2, Brushes.Black, xRec, StrF)
                            xLeft = xLeft + xRec.Width
                            yTop += xRec.Height
                        Else
                            ' key is the 1-based position of the room in RowexrList. LastRoomRec
                            ' counts the rooms already printed on earlier pages of this slot, so
                            ' rooms with a key up to LastRoomRec are skipped. After a break at key
                            ' 7, LastRoomRec is 6 and the next page resumes with the seventh room.
                            Dim key As Integer = 0
                            For Each RoomName As String In RowexrList
                                key += 1
                                'Έλεγχος αν πρόκειται για αίθουσα που δεν τυπώθηκε σε προηγούμενη σελίδα
                                If LastRoomRec < key Then

                                    'Filtering data
                                    Dim ParticrsList As List(Of Object) = (From sts In tblExams_FilteredStds.AsEnumerable
                                                                           Order By sts("ExamsSubject")
                                                                           Where sts("ExamRoom") = RoomName
                                                                           Select sts("ExamsSubject")).Distinct.ToList

                                    ' Subjects for the room come from student rows first, then
                                    ' from the extra-rooms table for any subject not already
                                    ' present. Each part is sorted by subject and de-duplicated.
                                    ParticrsList = ParticrsList.Concat((From sts In tblExams_ExtraRooms.AsEnumerable
                                                                        Order By sts("ExamsSubject")
                                                                        Where sts("ExamRoom") = RoomName AndAlso Not ParticrsList.Contains(sts("ExamsSubject"))
                                                                        Select sts("ExamsSubject")).Distinct).ToList

                                    ' Supervisors from student rows, sorted by their text. A null
                                    ' supervisor is kept as a DBNull entry.
                                    Dim SupervisorsList As List(Of Object) = (From sts In tblExams_FilteredStds.AsEnumerable
                                                                              Order By sts("Supervisor").ToString
                                                                              Where sts("ExamRoom") = RoomName
                                                                              Select sts("Supervisor")).Distinct.ToList

                                    ' Extra supervisors keep their comment and are not
                                    ' de-duplicated. They are sorted by the comment's position in
                                    ' EmptyRooms, then by name.
                                    Dim ExtraSupervisors = (From sts In tblExams_ExtraRooms.AsEnumerable
                                                            Order By Array.IndexOf(EmptyRooms, sts("Comment")), sts("Supervisor")
                                                            Where sts("ExamRoom") = RoomName
                                                            Select Supervisor = sts("Supervisor"), Comment = sts("Comment")).ToList

                                    Dim TotalSupervisors As Integer = SupervisorsList.Count + ExtraSupervisors.Count
                                    rowH = RowHeight

                                    'Παίρνω το μεγαλύτερο όνομα των μαθημάτων για να ρυθμίσω το ύψος (rowH) του κελίου
                                    If Not SupervisorsList.Count > 1 Then
                                        Dim MaxChars As Integer = 30
                                        Dim MaxLines As Integer = 1
                                        Dim SubjectLines As Integer = 1
                                        For Each Subject As String In ParticrsList
                                            SubjectLines = Subject.Length \ MaxChars + 1
                                            MaxLines = Math.Max(SubjectLines, MaxLines)
                                        Next
                                        rowH = MaxLines * RowHeight
                                    End If

                                    Dim roomStudentCount As Integer = (From sts In tblExams_FilteredStds.AsEnumerable
                                                                   Where sts("ExamRoom") = RoomName
                                                                   Select sts("AM")).Distinct.Count

                                    ' Yields, for each student row of the room, its subject paired
                                    ' with the number of student rows for that subject in the
                                    ' room. The count column below reads only the first match for
                                    ' each subject.
                                    Dim SubjectCounts = (From sts In tblExams_FilteredStds.AsEnumerable
                                                         Where sts("ExamRoom") = RoomName
                                                         Group By ExamsSubject = sts("ExamsSubject") Into Group
                                                         From g In Group
                                                         Select ExamsSubject = g("ExamsSubject"), Count = Group.Count).Distinct

                                    ' The room is marked as having facilities when any of its
                                    ' student rows has facilities equal to True under late-bound
                                    ' comparison. This flag drives the grey fill and the yes/no
                                    ' column.
                                    Dim ExamRoomsBool As Boolean = (From sts In tblExams_FilteredStds.AsEnumerable
                                                                    Where sts("ExamRoom") = RoomName And sts("facilities") = True
                                                                    Select sts("ExamRoom")).Distinct.Count > 0

                                    ' The room block is Max_Rows rows of rowH each. Max_Rows is
                                    ' the larger of the subject count and the total number of
                                    ' supervisors; for example, 2 subjects with 1 student
                                    ' supervisor and 2 extra ones give 3.
                                    Dim Max_Rows As Integer = Math.Max(ParticrsList.Count, SupervisorsList.Count)
                                    Max_Rows = Math.Max(Max_Rows, TotalSupervisors)
                                    ' The room name is measured wrapped to the 80-unit room
                                    ' column, and rowH rises in steps of 20 until the block is at
                                    ' least as tall as the name.
                                    Dim size As SizeF = e.Graphics.MeasureString(RoomName, dFont2, AA_Num_Param)

                                    While size.Height > rowH * Max_Rows
                                        rowH += 20
                                    End While

                                    ' A supervisor name equal to 'Παγκύπριες', or an extra entry
                                    ' with that comment, forces at least two base rows: rowH 20
                                    ' becomes 40, and any larger value is kept. Student
                                    ' supervisors arrive as String; extra ones arrive as anonymous
                                    ' objects read by late binding.
                                    For Each Sup In SupervisorsList.Concat(ExtraSupervisors.Cast(Of Object))
                                        If TypeOf Sup Is String Then
                                            If Sup = "Παγκύπριες" Then
                                                If rowH = 20 Then rowH += 20
                                            End If
                                        ElseIf Not IsDBNull(Sup) Then
                                            If Sup.Comment = "Παγκύπριες" Then
                                                If rowH = 20 Then rowH += 20
                                            End If
                                        End If
                                    Next

                                    'Αν η αίθουσα δεν χωράει ούτε σε νέα σελίδα, μειώνω το ύψος της γραμμής (rowH)
                                    If yTop <= 200 And yTop + (rowH * Max_Rows) > e.MarginBounds.Bottom Then
                                        While yTop + (rowH * Max_Rows) > e.MarginBounds.Bottom And Max_Rows > 1
                                            rowH -= 5
                                        End While
                                    End If

                                    'Έλεγχος αν το ύψος της γραμμής που προστίθεται δεν ξεπερνάει το όριο της σελίδας
                                    If yTop + (rowH * Max_Rows) > e.MarginBounds.Bottom Then

                                        StrF.Alignment = StringAlignment.Near
                                        xLeft = e.MarginBounds.Left
                                        xRec = New RectangleF(xLeft, yTop, e.MarginBounds.Width, rowH)
                                        e.Graphics.DrawString("Συνέχεια στην επόμενη σελίδα...", dFont2, Brushes.Black, xRec, StrF)
                                        xLeft = xLeft + xRec.Width

                                        LastRec2 = Row
                                        LastRoomRec = key - 1
                                        'Δώσε μου επόμενη σελίδα
                                        PageNo += 1
                                        e.HasMorePages = True
                                        rTitleFont.Dispose() : rTitleFont2.Dispose() : dTitleName.Dispose() : dFont.Dispose() : dFont2.Dispose() : StrF.Dispose()
                                        Exit Sub
                                    End If

                                    'Βάψε γκρι τις αίθουσες με διευκολύνσεις
                                    If ExamRoomsBool = True Then
                                        xLeft = e.MarginBounds.Left
                                        xRec = New RectangleF(xLeft, yTop, AA_Num_Param + Lessons_Param + Supervisor_Param + Rooms_Param + facilities_Param + Stnds_Param, rowH * Max_Rows)
                                        e.Graphics.FillRectangle(Brushes.LightGray, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                                    End If

                                    ' Inner borders are light gray, or white on grey rows. The
                                    ' black outline is drawn once around the whole block at the
                                    ' end.
                                    Dim sPen As Pen = Pens.LightGray
                                    If ExamRoomsBool = True Then
                                        sPen = Pens.White
                                    End If
                                    'AA-num Αίθουσα----------------------------------------------------------
                                    StrF.Alignment = StringAlignment.Center
                                    xLeft = e.MarginBounds.Left
                                    xRec = New RectangleF(xLeft, yTop, AA_Num_Param, rowH * Max_Rows)
                                    e.Graphics.DrawRectangle(sPen, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                                    e.Graphics.DrawString(RoomName, dFont2, Brushes.Black, xRec, StrF)
                                    xLeft = xLeft + xRec.Width

                                    'subject header----------------------------------------------------------
                                    StrF.Alignment = StringAlignment.Near
                                    xRec = New RectangleF(xLeft, yTop, Lessons_Param, rowH * Max_Rows)
                                    e.Graphics.DrawRectangle(sPen, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                                    ' Each subject gets an equal share of the block height; for
                                    ' example, rowH 40 with Max_Rows 3 and 2 subjects gives 60
                                    ' each. yTop steps down once per subject and is then moved
                                    ' back to the top of the block.
                                    For Each rowpart In ParticrsList
                                        xRec = New RectangleF(xLeft, yTop, Lessons_Param, ((rowH * Max_Rows) / ParticrsList.Count))
                                        e.Graphics.DrawString(getFixedExamSubject(rowpart), dFont2, Brushes.Black, xRec, StrF)
                                        yTop += xRec.Height
                                    Next
                                    yTop = yTop - (xRec.Height * (ParticrsList.Count))
                                    xLeft = xLeft + xRec.Width

                                    'Subject Num----------------------------------------------------------
                                    xRec = New RectangleF(xLeft, yTop, Supervisor_Param, rowH * Max_Rows)
                                    e.Graphics.DrawRectangle(sPen, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                                    For Each rowpart In ParticrsList
                                        Dim countsForSubject = From stc In SubjectCounts Where stc.ExamsSubject = rowpart
                                                    Select stc.Count
                                        StrF.Alignment = StringAlignment.Center
                                        xRec = New RectangleF(xLeft, yTop, Supervisor_Param, ((rowH * Max_Rows) / ParticrsList.Count))
                                        ' Indexing a query result in VB uses ElementAtOrDefault,
                                        ' so a subject with no student rows in this room, such as
                                        ' one taken only from the extra-rooms table, prints 0.
                                        e.Graphics.DrawString(countsForSubject(0), dFont2, Brushes.Black, xRec, StrF)
                                        yTop += xRec.Height
                                    Next
                                    yTop = yTop - (xRec.Height * (ParticrsList.Count))
                                    xLeft = xLeft + xRec.Width

                                    'Supervisor header
                                    StrF.Alignment = StringAlignment.Near
                                    xRec = New RectangleF(xLeft, yTop, Rooms_Param, rowH * Max_Rows)
                                    e.Graphics.DrawRectangle(sPen, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                                    ' xposition remembers where the supervisor column starts, so
                                    ' each supervisor line begins there.
                                    Dim xposition As Integer = xLeft
                                    xLeft = xLeft + xRec.Width

                                    'Comment header
                                    StrF.Alignment = StringAlignment.Near
                                    xRec = New RectangleF(xLeft, yTop, Stnds_Param, rowH * Max_Rows)
                                    ' This outline covers the whole comment column of the block;
                                    ' the individual comment cells are drawn by the loops below.
                                    e.Graphics.DrawRectangle(sPen, xRec.Left, xRec.Top, xRec.Width, xRec.Height)

                                    xLeft = xposition
                                    Dim xxxxy As Integer = 0
                                    Dim rowSuperSub As Integer = rowH

                                    '_______________________________________________________________________________________________________________


                                    'Αν οι επιτηρητές είναι λιγότεροι από τις γραμμές, μοιράζεται το ύψος των μαθημάτων σε αυτούς
                                    If SupervisorsList.Count + ExtraSupervisors.Count < Max_Rows Then
                                        rowSuperSub = rowH * ParticrsList.Count / (SupervisorsList.Count + ExtraSupervisors.Count)
                                    End If

                                    ' Student supervisors are Strings or DBNull. A DBNull entry
                                    ' prints a blank name with the default 'Επιτήρηση' comment.
                                    For Each rowgroup In SupervisorsList
                                        xLeft = xposition
                                        Dim Supervisor As String = ""
                                        Dim Comment As String = "Επιτήρηση"
                                        If TypeOf rowgroup Is String Then
                                            Supervisor = rowgroup
                                        ElseIf Not IsDBNull(rowgroup) Then
                                            Supervisor = rowgroup.Supervisor
                                            Comment = rowgroup.Comment
                                        End If

                                        'Supervisor
                                        xRec = New RectangleF(xLeft, yTop, Rooms_Param, rowSuperSub)
                                        e.Graphics.DrawRectangle(sPen, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                                        e.Graphics.DrawString(Supervisor, dFont2, Brushes.Black, xRec, StrF)
                                        xLeft = xLeft + xRec.Width

                                        'Comment 
                                        xRec = New RectangleF(xLeft, yTop, Stnds_Param, rowSuperSub)
                                        e.Graphics.DrawRectangle(sPen, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                                        e.Graphics.DrawString(Comment, dFont2, Brushes.Black, xRec, StrF)
                                        ' yTop moves down one line per supervisor; the total is
                                        ' undone after both loops.
                                        yTop += xRec.Height
                                    Next

                                    'Επιτηρητές από τις επιπλέον αίθουσες
                                    For Each rowgroup In ExtraSupervisors
                                        xLeft = xposition
                                        Dim Supervisor As String = rowgroup.Supervisor
                                        Dim Comment As String = rowgroup.Comment

                                        'Supervisor
                                        xRec = New RectangleF(xLeft, yTop, Rooms_Param, rowSuperSub)
                                        e.Graphics.DrawRectangle(sPen, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                                        e.Graphics.DrawString(Supervisor, dFont2, Brushes.Black, xRec, StrF)
                                        xLeft = xLeft + xRec.Width

                                        'Comment 
                                        xRec = New RectangleF(xLeft, yTop, Stnds_Param, rowSuperSub)
                                        e.Graphics.DrawRectangle(sPen, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                                        e.Graphics.DrawString(Comment, dFont2, Brushes.Black, xRec, StrF)
                                        yTop += xRec.Height
                                    Next
                                    '_________________________________________________________________________________________________________________

                                    yTop -= rowH * Max_Rows

                                    ' After the loops, xLeft sits at the comment column and xRec
                                    ' is a comment cell, so this lands on the facilities column.
                                    xLeft = xLeft + xRec.Width
                                    'facilities header
                                    StrF.Alignment = StringAlignment.Center
                                    xRec = New RectangleF(xLeft, yTop, facilities_Param, rowH * Max_Rows)
                                    e.Graphics.DrawRectangle(sPen, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                                    ' Prints 'ΝΑΙ' or 'ΟΧΙ' according to ExamRoomsBool.
                                    e.Graphics.DrawString(If(ExamRoomsBool, "ΝΑΙ", "ΟΧΙ"), dFont2, Brushes.Black, xRec, StrF)
                                    xLeft = xLeft + xRec.Width

                                    'Supervisor's sign header
                                    If chkSupervisorSign.Checked Then
                                        xRec = New RectangleF(xLeft, yTop, SpecialColumn_width, rowH * Max_Rows)
                                        e.Graphics.DrawRectangle(sPen, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                                        ' The signature cell is drawn empty.
                                        e.Graphics.DrawString("", rTitleFont, Brushes.Black, xRec, StrF)
                                        xLeft = xLeft + xRec.Width
                                    End If
                                    ' yTop moves to the bottom of the room block, ready for the
                                    ' next room.
                                    yTop = yTop + xRec.Height
                                    'Πλαίσιο γύρω από τη γραμμή της αίθουσας
                                    Dim frameWidth As Integer = AA_Num_Param + Lessons_Param + Supervisor_Param + facilities_Param + Rooms_Param + Stnds_Param
                                    If chkSupervisorSign.Checked Then
                                        frameWidth = frameWidth + SpecialColumn_width
                                    End If
                                    ' Black outline around the full room row, including the
                                    ' signature column when it is shown, drawn over the lighter
                                    ' inner borders.
                                    xRec = New RectangleF(e.MarginBounds.Left, yTop - (rowH * Max_Rows), frameWidth, rowH * Max_Rows)
                                    e.Graphics.DrawRectangle(Pens.Black, xRec.Left, xRec.Top, xRec.Width, xRec.Height)
                                    '_______________________________________________________________________________________________________________
                                End If
                            Next
                        End If
                        ' One base row of space follows the table, and LastRec3 records that the
                        ' slot's room table is finished.
                        yTop = yTop + rowH
                        LastRec3 += 1
                    End If
                End If

                ' The date is finished when LastRec2 has passed its last row, or when LastRec2 is
                ' 0, which happens when the date's only slot covered every row or the date
                ' returned no rows. LastRec then moves to the next date and the slot index
                ' restarts at 0.
                If LastRec2 >= ResultRows Or LastRec2 = 0 Then
                    LastRec += 1
                    LastRec2 = 0
                End If

                ' While dates remain, or more slots of the same date remain, another page is
                ' requested and per-slot state is reset, so the next page starts with titles,
                ' summary and the first room. After the last slot of the last date, LastRec equals
                ' the date count and HasMorePages is left unset.
                If LastRec < AmEx.Count Then
                    e.HasMorePages = True
                    LastRec3 = 0
                    LastRec4 = 0
                    LastRoomRec = 0
                    PageNo = 1
                End If

            End If

        End If
        ' The normal exit disposes the fonts and the StringFormat. The stock Brushes and Pens are
        ' shared objects and are not disposed.
        rTitleFont.Dispose() : rTitleFont2.Dispose() : dTitleName.Dispose() : dFont.Dispose() : dFont2.Dispose() : StrF.Dispose()
    End Sub

End Class
