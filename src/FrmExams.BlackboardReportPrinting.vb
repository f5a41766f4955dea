' Prints the daily blackboard report for the chosen exam dates, one page per exam. Each page has a
' school line, a title block, an instruction paragraph, a two-column grid of boxes with subject,
' code, page count, date and times, and a warning box; when the subject has no ExamType 6 row it
' also lists the exam rooms. As a PrintPage handler the main method runs once per page. On every
' call it rebuilds the date list from the calendar, the all-dates checkbox and the start-time
' combo, then uses the form fields LastRec (date index) and LastRec2 (exam index within that date)
' to skip what earlier pages already drew. The remaining handlers recolour dgvStudentParameters
' after edits or sorting and export dgvTeacherSup to Excel.
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

#Disable Warning BC42105 ' Η συνάρτηση δεν επιστρέφει όλες τις οδούς κώδικα
#Disable Warning BC42105 ' Η συνάρτηση δεν επιστρέφει όλες τις οδούς κώδικα

    ''' <summary>
    ''' Draws at most one exam per call, plus the school line that heads every page. LastRec and
    ''' LastRec2 carry the position between calls, so both must be zero when a print job starts; the
    ''' handler itself resets only LastRec2, when it moves on to a new date. Every call re-runs the
    ''' date and exam queries, so data changed while printing can shift what later pages show.
    ''' </summary>
    Sub PrintDocumentDailyBlackBoardReport_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Horizontal cursor; each box resets it to the left margin or moves it right by the width
        ' of the box just drawn.
        Dim myPrintFont_x As Single = e.MarginBounds.Left
        ' Holds the height of the next box rather than a position; it is set before each box is
        ' built.
        Dim myPrintFont_y As Integer = 20
        Dim LeftMargin2 As Integer = 10
        Dim myPrintFont_FontType = "Arial"
        Dim FontBold As FontStyle = FontStyle.Bold
        Dim FontRegular As FontStyle = FontStyle.Regular
        Dim FontBoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim FontBoldNotUnderline As FontStyle = FontStyle.Bold
        ' Vertical cursor despite its name: it starts at the top margin and grows by each row's
        ' height as boxes are stacked.
        Dim myPrintFont_x2 As Single = e.MarginBounds.Top
        Dim myPrintFont_RectF As RectangleF
        Dim TallestRectangle_Height As Single = 0
        Dim ColumnFrom_X As Single
        Dim AllocateSpace As Integer = 0
        ' Font sizes derive from LeftMargin2 (10): 10 pt here, 20 pt for qTitle, 7 pt for
        ' qSubtitle3.
        Dim qSubtitle As Font = New Font(myPrintFont_FontType, LeftMargin2, FontBold)
        Dim qTitle As Font = New Font(myPrintFont_FontType, LeftMargin2 + 10, FontBoldUnderline)
        Dim BoldText As Font = New Font(myPrintFont_FontType, LeftMargin2, FontBoldNotUnderline)
        Dim UnderlineText As Font = New Font(myPrintFont_FontType, LeftMargin2, FontBoldUnderline)
        Dim qSubtitle3 As Font = New Font(myPrintFont_FontType, LeftMargin2 - 3, FontRegular)
        Dim qSubtitle4 As Font = New Font(myPrintFont_FontType, LeftMargin2, FontRegular)
        Dim HeaderFontBold As Font = New Font(myPrintFont_FontType, 12, FontBold)
        Dim HeaderFontRegular As Font = New Font(myPrintFont_FontType, 12, FontRegular)
        Dim BoxFont As Font = New Font(myPrintFont_FontType, 13, FontBold)
        ' Gathered into one array so every exit path can dispose all nine fonts with a single
        ' Array.ForEach.
        Dim PageFonts() As Font = {qSubtitle, qTitle, BoldText, UnderlineText, qSubtitle3, qSubtitle4, HeaderFontBold, HeaderFontRegular, BoxFont}
        Dim PrintBrush As Brush = Brushes.Black
        ' LineAlignment Center centres text vertically inside each box; LineLimit drops any line
        ' that would only partly fit.
        Dim sf As New StringFormat(StringFormatFlags.LineLimit) With {.LineAlignment = StringAlignment.Center}
        Dim sql As String
        Dim dt As DataTable
        Dim Dates() As Date

        ' Only the first row of Settings_ is used; when it has none, nothing is drawn and the job
        ' ends after the message.
        Dim SchoolName_SchoolYear = From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")
        If SchoolName_SchoolYear.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." +
                   vbCrLf +
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Array.ForEach(PageFonts, Sub(f) f.Dispose())
            Exit Sub
        Else
            'Γραφή του Ονόματος του Σχολείου
            sf.Alignment = StringAlignment.Near
            ' The school name takes the left half of the margin width, 30 units above the top
            ' margin, so it sits in the top margin area.
            myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2 - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString(SchoolName_SchoolYear(0).SchoolName, qSubtitle3, Brushes.Black, myPrintFont_RectF, sf)
            myPrintFont_x = myPrintFont_x + myPrintFont_RectF.Width

            ' The school year is right-aligned in the right half, giving one header line across
            ' the page width.
            sf.Alignment = StringAlignment.Far
            myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2 - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolName_SchoolYear(0).SchoolYear, qSubtitle3, Brushes.Black, myPrintFont_RectF, sf)
            myPrintFont_x = e.MarginBounds.Left
            ' Nothing means no date found yet; both branches below grow the array one slot at a
            ' time.
            Dates = Nothing
            ' All-dates mode takes every distinct exam date from the calendar's start date onward,
            ' in ascending order, and ignores the time filter when choosing dates.
            If chkDailyReportAll.Checked Then
                Dim SelDate As String = MCDailyReport.SelectionStart.ToString("yyyy/MM/dd")
                sql = "SELECT DISTINCT(ExamDate) FROM tblExams_TimeTable WHERE ExamDate>='" + SelDate + "'  ORDER BY ExamDate"

                dt = RunSqlAccessR(sql)
                For Each dr As DataRow In dt.Rows
                    If IsNothing(Dates) Then
                        ReDim Dates(0)
                    Else
                        ' ReDim Preserve with the old length as the new upper bound adds one slot:
                        ' a length of 2 becomes 3, and index 2 is then filled.
                        ReDim Preserve Dates(Dates.Length)
                    End If
                    Dates(Dates.Length - 1) = dr("ExamDate")
                Next
            Else
                ' Range mode loads every distinct date and start time once and filters them in
                ' memory for each day.
                sql = "SELECT DISTINCT ExamDate, StartTime FROM tblExams_TimeTable ORDER BY ExamDate"
                dt = RunSqlAccessR(sql)
                Dim I As Date = MCDailyReport.SelectionRange.Start
                Dim EndDate As Date = MCDailyReport.SelectionRange.End
                ' Inclusive day walk: a selection from the 10th to the 12th checks the 10th, 11th
                ' and 12th.
                Do Until I > EndDate
                    ' Comparing formatted date strings ignores any time-of-day part stored in
                    ' ExamDate.
                    Dim ExamList = From sql_r In dt.AsEnumerable
                                   Where CDate(sql_r!ExamDate).ToString("yyyy/MM/dd") = I.ToString("yyyy/MM/dd")
                                   Select (sql_r)

                    Dim List = ExamList.ToList
                    ' Index 0 means no time filter; otherwise a day counts only if a start time's
                    ' text contains the combo text.
                    If cbPrintWhat_Time.SelectedIndex <> 0 Then
                        List = (From ee In List
                                Where ee("StartTime").ToString.Contains(cbPrintWhat_Time.Text)
                                Select ee).ToList
                    End If

                    ' A day is added once, however many exams it holds.
                    If List.Count > 0 Then
                        If IsNothing(Dates) Then
                            ReDim Dates(0)
                        Else
                            ReDim Preserve Dates(Dates.Length)
                        End If
                        Dates(Dates.Length - 1) = I
                    End If
                    I = I.AddDays(1)
                Loop
            End If
            ' No qualifying date gives a warning and ends the job without exam pages.
            If IsNothing(Dates) Then
                MessageBox.Show("Δεν υπάρχουν εξετάσεις για τις ημερομηνίες που επιλέξατε.", "Προειδοποίηση", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Array.ForEach(PageFonts, Sub(f) f.Dispose())
                Exit Sub
            End If
            Dim X As Integer = 0
            For X = 0 To Dates.Length - 1
                ' Dates before LastRec were finished on earlier pages and are skipped.
                If X >= LastRec Then
                    If cbPrintWhat_Time.SelectedIndex = 0 Then
                        ' The joins only supply Taxi, the first character of the class, for
                        ' ordering. The rows are grouped per exam and Taxi is the lowest class
                        ' level sitting it, so each exam gives one row and one page.
                        sql = "SELECT tblExams_TimeTableID, tblExams_TimeTable.ExamsSubject, ExamDate, StartTime, EndTime, MIN(LEFT(Class,1)) AS Taxi FROM tblExams_TimeTable LEFT JOIN tblExams_Students on tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject LEFT JOIN Students ON tblExams_Students.AM=Students.AM WHERE ExamDate='" + Dates(X).ToString("yyyy/MM/dd") + "' GROUP BY tblExams_TimeTableID, tblExams_TimeTable.ExamsSubject, ExamDate, StartTime, EndTime ORDER BY StartTime, MIN(LEFT(Class,1)), tblExams_TimeTable.ExamsSubject"
                    Else
                        ' Same query as above plus the start-time filter, with single quotes
                        ' doubled so the combo text stays inside the literal.
                        sql = "SELECT tblExams_TimeTableID, tblExams_TimeTable.ExamsSubject, ExamDate, StartTime, EndTime, MIN(LEFT(Class,1)) AS Taxi FROM tblExams_TimeTable LEFT JOIN tblExams_Students on tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject LEFT JOIN Students ON tblExams_Students.AM=Students.AM WHERE ExamDate='" + Dates(X).ToString("yyyy/MM/dd") + "' AND StartTime like '%" + cbPrintWhat_Time.Text.Replace("'", "''") + "%' GROUP BY tblExams_TimeTableID, tblExams_TimeTable.ExamsSubject, ExamDate, StartTime, EndTime ORDER BY StartTime, MIN(LEFT(Class,1)), tblExams_TimeTable.ExamsSubject"
                    End If
                    dt = RunSqlAccessR(sql)
                    ' XX2 is the number of exams on this date and decides when the date is
                    ' finished.
                    Dim XX2 As Integer = dt.Rows.Count
                    If XX2 > 0 Then
                        ' XX counts rows seen, so rows before LastRec2, already printed on earlier
                        ' pages, are skipped.
                        Dim XX As Integer = 0 'Use for the Max Records of RecordSet
                        For Each dr As DataRow In dt.Rows
                            If XX >= LastRec2 Then
                                Dim IsModern As Boolean = False

                                ' A subject counts as modern when any official-name row for it has
                                ' ExamType 6.
                                Dim StrSQL As String = "SELECT * FROM [tblExams_SubjectOfficialName] WHERE ExamsSubject='" & dr("ExamsSubject").ToString.Replace("'", "''") & "' AND (ExamType=6)"

                                Dim dtSU As DataTable = RunSqlAccessR(StrSQL)

                                ' That choice decides the header, the instruction text and whether
                                ' rooms are listed.
                                If dtSU.Rows.Count > 0 Then IsModern = True

                                If IsModern Then
                                    myPrintFont_y = 30
                                    sf.Alignment = StringAlignment.Center
                                    myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width, myPrintFont_y)
                                    ' Uses the current year at print time, not the school year
                                    ' from settings.
                                    e.Graphics.DrawString("ΠΑΓΚΥΠΡΙΕΣ ΕΞΕΤΑΣΕΙΣ ΠΡΟΣΒΑΣΗΣ " + Date.Now.ToString("yyyy"), HeaderFontBold, Brushes.Black, myPrintFont_RectF, sf)
                                    myPrintFont_x2 = myPrintFont_x2 + myPrintFont_RectF.Height
                                Else

                                    'Εκτύπωση του Λογοτύπου του Υπουργείου Παιδείας: 
                                    Dim imgFile As Drawing.Image = My.Resources.ResourceManager.GetObject("moec")
                                    Dim MoecLogo As New Bitmap(imgFile)
                                    'Print My Logo here
                                    Dim Logo_X As Integer = 80
                                    ' The logo is centred on the printable area width rather than
                                    ' on the margins: a width of 800 gives X = 400 − 40 = 360.
                                    myPrintFont_x = e.PageSettings.PrintableArea.Width / 2 - Logo_X / 2
                                    myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, Logo_X, Logo_X)
                                    e.Graphics.DrawImage(MoecLogo, myPrintFont_RectF)
                                    ' Both images are disposed once drawn, since a new copy is
                                    ' loaded on every page.
                                    MoecLogo.Dispose()
                                    imgFile.Dispose()
                                    myPrintFont_x2 = myPrintFont_x2 + myPrintFont_RectF.Height
                                    ' The cursor returns to the left margin because the logo moved
                                    ' it.
                                    myPrintFont_x = e.MarginBounds.Left


                                    myPrintFont_y = 30
                                    sf.Alignment = StringAlignment.Center
                                    myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width, myPrintFont_y)

                                    e.Graphics.DrawString("ΥΠΟΥΡΓΕΙΟ ΠΑΙΔΕΙΑΣ, ΑΘΛΗΤΙΣΜΟΥ ΚΑΙ ΝΕΟΛΑΙΑΣ", HeaderFontRegular, Brushes.Black, myPrintFont_RectF, sf)
                                    myPrintFont_x2 = myPrintFont_x2 + myPrintFont_RectF.Height

                                    Dim SchoolYear As String = SchoolName_SchoolYear(0).SchoolYear
                                    sf.Alignment = StringAlignment.Center
                                    myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width, myPrintFont_y)
                                    e.Graphics.DrawString("ΕΝΙΑΙΕΣ ΤΕΛΙΚΕΣ ΠΡΟΑΓΩΓΙΚΕΣ ΚΑΙ ΑΠΟΛΥΤΗΡΙΕΣ ΓΡΑΠΤΕΣ ΕΞΕΤΑΣΕΙΣ " + SchoolYear, HeaderFontBold, Brushes.Black, myPrintFont_RectF, sf)
                                    myPrintFont_x2 = myPrintFont_x2 + myPrintFont_RectF.Height
                                End If
                                myPrintFont_y = 160
                                Dim StringLeftMargin As Integer = 10
                                sf.Alignment = StringAlignment.Near
                                ' The paragraph box is inset 5 units on each side (X + 5, width −
                                ' 10) and is 160 units tall.
                                myPrintFont_RectF = New RectangleF(myPrintFont_x + StringLeftMargin / 2, myPrintFont_x2, (e.MarginBounds.Width - StringLeftMargin), myPrintFont_y)
                                If Not IsModern Then
                                    e.Graphics.DrawString("Τα πιο κάτω αναγράφονται από τον επιτηρητή στον πίνακα κάθε αίθουσας εξέτασης και η ορθότητά τους ελέγχεται από τα μέλη της Επιτροπής των Ενιαίων Τελικών Προαγωγικών και Απολυτήριων Γραπτών Εξετάσεων του Σχολείου.", BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                Else
                                    e.Graphics.DrawString("Τα πιο κάτω αναγράφονται από τον επιτηρητή στον πίνακα κάθε αίθουσας εξέτασης και η ορθότητά τους ελέγχεται από τα μέλη της Επιτροπής του Εξεταστικού Κέντρου.", BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                End If
                                myPrintFont_x2 = myPrintFont_x2 + myPrintFont_RectF.Height

                                myPrintFont_y = 90
                                sf.Alignment = StringAlignment.Center
                                ' The grid is six rows of two half-width, 90-unit boxes, label on
                                ' the left and value on the right; the vertical cursor moves down
                                ' only after the right-hand box.
                                myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width / 2, myPrintFont_y)
                                e.Graphics.DrawRectangle(Pens.Black, myPrintFont_RectF.Left, myPrintFont_RectF.Top, myPrintFont_RectF.Width, myPrintFont_RectF.Height)
                                e.Graphics.DrawString("ΕΞΕΤΑΖΟΜΕΝΟ ΜΑΘΗΜΑ", BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                myPrintFont_x = myPrintFont_x + myPrintFont_RectF.Width

                                Dim ExamTypeField As String = ""

                                ' When getFixedExamSubject returns text that differs from the
                                ' stored subject, that text is split into a code and a subject
                                ' name.
                                Dim ExamsSubjectWCode As String = getFixedExamSubject(dr("ExamsSubject"))
                                If dr("ExamsSubject") <> ExamsSubjectWCode Then
                                    ' Takes the text between the first character and the first
                                    ' ")": for "(ABC) Math", InStr gives 5 and Mid(s, 2, 3) gives
                                    ' "ABC". This needs a ")" in the text.
                                    ExamTypeField = Mid(ExamsSubjectWCode, 2, InStr(ExamsSubjectWCode, ")") - 2)
                                    ' Skips the ")" and the one character after it, so "(ABC)
                                    ' Math" yields "Math"; a length past the end just returns the
                                    ' rest.
                                    ExamsSubjectWCode = Mid(ExamsSubjectWCode, InStr(ExamsSubjectWCode, ")") + 2, ExamsSubjectWCode.Length)
                                End If

                                sql = "SELECT [ExamType] FROM [tblExams_SubjectOfficialName] WHERE [ExamsSubject]='" & dr("ExamsSubject").ToString.Replace("'", "''") & "'"

                                myPrintFont_y = 90
                                myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width / 2, myPrintFont_y)
                                e.Graphics.DrawRectangle(Pens.Black, myPrintFont_RectF.Left, myPrintFont_RectF.Top, myPrintFont_RectF.Width, myPrintFont_RectF.Height)
                                e.Graphics.DrawString(ExamsSubjectWCode, BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                myPrintFont_x2 = myPrintFont_x2 + myPrintFont_RectF.Height

                                myPrintFont_y = 90
                                myPrintFont_x = e.MarginBounds.Left
                                myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width / 2, myPrintFont_y)
                                e.Graphics.DrawRectangle(Pens.Black, myPrintFont_RectF.Left, myPrintFont_RectF.Top, myPrintFont_RectF.Width, myPrintFont_RectF.Height)
                                e.Graphics.DrawString("ΚΩΔΙΚΟΣ ΜΑΘΗΜΑΤΟΣ", BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                myPrintFont_x = myPrintFont_x + myPrintFont_RectF.Width

                                myPrintFont_y = 90
                                myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width / 2, myPrintFont_y)
                                e.Graphics.DrawRectangle(Pens.Black, myPrintFont_RectF.Left, myPrintFont_RectF.Top, myPrintFont_RectF.Width, myPrintFont_RectF.Height)
                                ' Empty when the subject did not need splitting, so only the frame
                                ' is printed.
                                e.Graphics.DrawString(ExamTypeField, BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                myPrintFont_x2 = myPrintFont_x2 + myPrintFont_RectF.Height

                                myPrintFont_y = 90
                                myPrintFont_x = e.MarginBounds.Left
                                myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width / 2, myPrintFont_y)
                                e.Graphics.DrawRectangle(Pens.Black, myPrintFont_RectF.Left, myPrintFont_RectF.Top, myPrintFont_RectF.Width, myPrintFont_RectF.Height)
                                e.Graphics.DrawString("ΑΡΙΘΜΟΣ ΔΑΚΤΥΛΟΓΡΑΦΗΜΕΝΩΝ ΣΕΛΙΔΩΝ ΕΞΕΤΑΣΤΙΚΟΥ ΔΟΚΙΜΙΟΥ", BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                myPrintFont_x = myPrintFont_x + myPrintFont_RectF.Width

                                myPrintFont_y = 90
                                myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width / 2, myPrintFont_y)
                                e.Graphics.DrawRectangle(Pens.Black, myPrintFont_RectF.Left, myPrintFont_RectF.Top, myPrintFont_RectF.Width, myPrintFont_RectF.Height)
                                ' An empty string draws only the frame, leaving the page-count box
                                ' blank.
                                e.Graphics.DrawString("", BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                myPrintFont_x2 = myPrintFont_x2 + myPrintFont_RectF.Height

                                myPrintFont_y = 90
                                myPrintFont_x = e.MarginBounds.Left
                                myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width / 2, myPrintFont_y)
                                e.Graphics.DrawRectangle(Pens.Black, myPrintFont_RectF.Left, myPrintFont_RectF.Top, myPrintFont_RectF.Width, myPrintFont_RectF.Height)
                                e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ ΕΞΕΤΑΣΗΣ", BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                myPrintFont_x = myPrintFont_x + myPrintFont_RectF.Width

                                myPrintFont_y = 90
                                myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width / 2, myPrintFont_y)
                                e.Graphics.DrawRectangle(Pens.Black, myPrintFont_RectF.Left, myPrintFont_RectF.Top, myPrintFont_RectF.Width, myPrintFont_RectF.Height)
                                ' Shown as day/month/year, while the queries use year/month/day.
                                e.Graphics.DrawString(CDate(dr("ExamDate")).ToString("dd/MM/yyyy"), BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                myPrintFont_x2 = myPrintFont_x2 + myPrintFont_RectF.Height

                                myPrintFont_y = 90
                                myPrintFont_x = e.MarginBounds.Left
                                myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width / 2, myPrintFont_y)
                                e.Graphics.DrawRectangle(Pens.Black, myPrintFont_RectF.Left, myPrintFont_RectF.Top, myPrintFont_RectF.Width, myPrintFont_RectF.Height)
                                e.Graphics.DrawString("ΩΡΑ ΕΝΑΡΞΗΣ ΕΞΕΤΑΣΗΣ", BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                myPrintFont_x = myPrintFont_x + myPrintFont_RectF.Width

                                myPrintFont_y = 90
                                myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width / 2, myPrintFont_y)
                                e.Graphics.DrawRectangle(Pens.Black, myPrintFont_RectF.Left, myPrintFont_RectF.Top, myPrintFont_RectF.Width, myPrintFont_RectF.Height)
                                ' StartTime and EndTime are read as dates and printed as 24-hour
                                ' HH:mm.
                                e.Graphics.DrawString(CDate(dr("StartTime")).ToString("HH:mm"), BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                myPrintFont_x2 = myPrintFont_x2 + myPrintFont_RectF.Height

                                myPrintFont_y = 90
                                myPrintFont_x = e.MarginBounds.Left
                                myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width / 2, myPrintFont_y)
                                e.Graphics.DrawRectangle(Pens.Black, myPrintFont_RectF.Left, myPrintFont_RectF.Top, myPrintFont_RectF.Width, myPrintFont_RectF.Height)
                                e.Graphics.DrawString("ΩΡΑ ΛΗΞΗΣ ΕΞΕΤΑΣΗΣ", BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                myPrintFont_x = myPrintFont_x + myPrintFont_RectF.Width

                                myPrintFont_y = 90
                                myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width / 2, myPrintFont_y)
                                e.Graphics.DrawRectangle(Pens.Black, myPrintFont_RectF.Left, myPrintFont_RectF.Top, myPrintFont_RectF.Width, myPrintFont_RectF.Height)
                                e.Graphics.DrawString(CDate(dr("EndTime")).ToString("HH:mm"), BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                myPrintFont_x2 = myPrintFont_x2 + myPrintFont_RectF.Height

                                myPrintFont_y = 120
                                sf.Alignment = StringAlignment.Near
                                myPrintFont_x = e.MarginBounds.Left
                                ' The warning box spans the full margin width and is 120 units
                                ' tall; its text is left-aligned.
                                myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width, myPrintFont_y)
                                e.Graphics.DrawRectangle(Pens.Black, myPrintFont_RectF.Left, myPrintFont_RectF.Top, myPrintFont_RectF.Width, myPrintFont_RectF.Height)
                                e.Graphics.DrawString("ΚΑΤΟΧΗ / ΧΡΗΣΗ ΚΙΝΗΤΟΥ ΤΗΛΕΦΩΝΟΥ Ή ΑΛΛΗΣ ΗΛΕΚΤΡΟΝΙΚΗΣ ΣΥΣΚΕΥΗΣ ΣΤΗΝ ΟΠΟΙΑ ΑΠΟΘΗΚΕΥΟΝΤΑΙ ΠΛΗΡΟΦΟΡΙΕΣ (π.χ. ΗΛΕΚΤΡΟΝΙΚΟ ΡΟΛΟΪ ΧΕΙΡΟΣ) = ΑΠΟΠΕΙΡΑ ΔΟΛΙΕΥΣΗΣ", BoxFont, Brushes.Black, myPrintFont_RectF, sf)
                                myPrintFont_x = myPrintFont_x + myPrintFont_RectF.Width



                                ' Modern subjects end after the warning box; only other subjects
                                ' get the room list.
                                If Not IsModern Then

                                    sql = "SELECT DISTINCT ExamRoom FROM tblExams_Students WHERE tblExams_Students.ExamsSubject='" & dr("ExamsSubject").ToString.Replace("'", "''") & "'"

                                    ' UNION merges rooms from student assignments with extra rooms
                                    ' whose Comment is neither excluded value, and removes
                                    ' duplicates.
                                    sql = "SELECT DISTINCT ExamRoom FROM tblExams_Students WHERE tblExams_Students.ExamsSubject='" & dr("ExamsSubject").ToString.Replace("'", "''") & "'
                            union
                            SELECT DISTINCT ExamRoom FROM tblExams_ExtraRooms  WHERE Comment NOT IN ('Αναπλήρωση', 'Διάδρομος') AND ExamsSubject='" & dr("ExamsSubject").ToString.Replace("'", "''") & "'"

                                    Dim dt2 As DataTable = RunSqlAccessR(sql)
                                    ' Sorts by Val of the room name, so a name starting with a
                                    ' number sorts by that number and any other name sorts as 0:
                                    ' "12", "3", "Lab" become "Lab", "3", "12".
                                    Dim List = From sql_r In dt2.AsEnumerable
                                               Order By Val(sql_r!ExamRoom)
                                               Select sql_r("ExamRoom")

                                    myPrintFont_x = e.MarginBounds.Left
                                    ' The rooms are placed from the bottom margin, or right after
                                    ' the boxes above when those reach lower. The non-modern boxes end 960 units below
                                    ' MarginBounds.Top (80 + 30 + 30 + 160 + 6 × 90 + 120).
                                    myPrintFont_x2 = Math.Max(e.MarginBounds.Top + e.MarginBounds.Height - 66, myPrintFont_RectF.Bottom)
                                    ' Two 22-unit lines follow: the room count, then the rooms
                                    ' joined by commas.
                                    myPrintFont_y = 22
                                    myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width, myPrintFont_y)
                                    ' The count is the number of distinct rooms left after the
                                    ' UNION.
                                    e.Graphics.DrawString("Το μάθημα εξετάζεται σε " + CStr(dt2.Rows.Count) + " αίθουσες:", BoldText, Brushes.Black, myPrintFont_RectF, sf)
                                    myPrintFont_x2 = myPrintFont_x2 + myPrintFont_RectF.Height

                                    Dim AllRooms As String = ""
                                    For Each dgv As String In List
                                        AllRooms += dgv + ", "
                                    Next
                                    ' Removes the trailing ", "; with no rooms the string stays
                                    ' empty.
                                    If AllRooms.Length > 2 Then
                                        AllRooms = Strings.Left(AllRooms, AllRooms.Length - 2)
                                    End If
                                    myPrintFont_RectF = New RectangleF(myPrintFont_x, myPrintFont_x2, e.MarginBounds.Width, myPrintFont_y)
                                    e.Graphics.DrawString(AllRooms, BoldText, Brushes.Black, myPrintFont_RectF, sf)
                                    myPrintFont_x2 = myPrintFont_x2 + myPrintFont_RectF.Height
                                End If
                                XX += 1
                                ' LastRec2 records how many exams of this date are printed, for
                                ' the next call.
                                LastRec2 += 1
                                ' With three exams on a date, calls leave LastRec2 at 1 and 2 and
                                ' request more pages; at 3 it reaches XX2 and control falls
                                ' through to the next date.
                                If LastRec2 >= XX2 Or LastRec2 = 0 Then
                                Else
                                    e.HasMorePages = True
                                    ' Leaves right after one exam so each exam gets its own page.
                                    Array.ForEach(PageFonts, Sub(f) f.Dispose())
                                    Exit Sub
                                End If
                            Else
                                XX += 1
                            End If
                        Next

                    End If
                    ' This date is finished; LastRec moves on to the next one.
                    LastRec += 1
                    ' More dates mean another page; after the last date HasMorePages stays False
                    ' and the job ends.
                    If LastRec >= Dates.Length Or LastRec = 0 Then
                    Else
                        e.HasMorePages = True
                        ' The next date's exams must start from their first row.
                        LastRec2 = 0 ' Reset Secondary MaxRcords Varable
                        Array.ForEach(PageFonts, Sub(f) f.Dispose())
                        Exit Sub
                    End If
                End If

            Next

            ' Normal end of the final page: the fonts are released here as on every other exit.
            Array.ForEach(PageFonts, Sub(f) f.Dispose())
        End If
    End Sub
#Enable Warning BC42105 ' Η συνάρτηση δεν επιστρέφει όλες τις οδούς κώδικα
#Enable Warning BC42105 ' Η συνάρτηση δεν επιστρέφει όλες τις οδούς κώδικα
    Private Sub dgvStudentParameters_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStudentParameters.CellValueChanged
        ' Recolours the row whose cell value changed.
        AddColorToFacilities_StudentParameters(e.RowIndex)
    End Sub

    Private Sub dgvStudentParameters_Sorted(sender As Object, e As EventArgs) Handles dgvStudentParameters.Sorted
        ' Passes −1 instead of a row index after a sort, since row positions have all changed.
        AddColorToFacilities_StudentParameters(-1)
    End Sub

    Private Sub btnExportdgvTeacherSup2Excel_Click(sender As Object, e As EventArgs) Handles btnExportdgvTeacherSup2Excel.Click
        Cursor = Cursors.WaitCursor
        ' The grid is reloaded with True before export and with False afterwards, so the export
        ' reads the True load while the form keeps the False load.
        LoaddgnTeacherSup(True)
        ExportExcel.ExportDGVtoExcel(dgvTeacherSup)
        LoaddgnTeacherSup(False)

        Cursor = Cursors.Default
    End Sub

End Class
