' Renders a month-by-month exam timetable onto printed pages and sets up the print job for it.
' PrintDocumentExamTimeTable_PrintPage2 runs once per page and finds where to resume through the
' form-level counter LastRec, which holds how many subject rows earlier pages already drew. It
' queries the timetable, groups rows by exam date and draws a header row per date and one row per
' subject. GetSubjectClassAndCategory runs two more queries per subject to get the category text.
' PrintReceiveReturn resets the shared counters before showing the print dialog, so a job must
' start there for paging to begin at the first record.
Imports System.Drawing.Printing
Imports System.Globalization

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one page and sets e.HasMorePages when it stops early. It stops when a new month begins
    ''' after a month was already drawn on this page, or when the next date block will not fit. Each
    ''' page therefore holds one month, and each page opens with that month's header.
    ''' </summary>
    Public Sub PrintDocumentExamTimeTable_PrintPage2(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        Dim startx As Single = e.MarginBounds.Left
        Dim fontsize As Integer = 12
        Dim fontname As String = "Arial"
        Dim subtitlefontstyle As FontStyle = FontStyle.Bold
        Dim nonfettfontstyle As FontStyle = FontStyle.Regular
        Dim subtitleunderlinefontstyle As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim starty As Single = e.MarginBounds.Top
        Dim bounds As System.Drawing.RectangleF
        Dim depth As Single = 0
        Dim FontTitle As Font = New Font(fontname, fontsize, subtitlefontstyle)
        Dim FontTitleUnderline As Font = New Font(fontname, fontsize + 10, subtitleunderlinefontstyle)
        Dim FontNonFetUnderline As Font = New Font(fontname, fontsize, subtitleunderlinefontstyle)
        Dim FontNonFetSmall As Font = New Font(fontname, fontsize - 3, nonfettfontstyle)
        Dim FontNonFetMedium As Font = New Font(fontname, fontsize, nonfettfontstyle)
        ' A Return inside this block still runs the Finally below, so the fonts are disposed on
        ' every exit.
        Try
        Dim FontBrush As Brush = System.Drawing.Brushes.Black
        Dim DrawFormat As StringFormat = New StringFormat(StringFormatFlags.LineLimit) With {.LineAlignment = StringAlignment.Center}

        Dim SchoolInfo = mdCopyTablesToPublicVar.Settings_.AsEnumerable().Select(Function(Settings) _
                                  New With {
                                            Key .SchoolName = Settings.Item("SchoolName"),
                                            Key .SchoolYear = Settings.Item("SchoolYear"),
                                            Key .SchoolType = Settings.Item("SchoolType")})

        Dim i As Integer
        i = mdCopyTablesToPublicVar.tblUsers_.AsEnumerable().Where(Function(u) u.Item("userPrivilages") = 3).Select(Function(u) u).Count

        Dim scn As String
        Dim cnt As String
        Dim ds As DataTable
        Dim idx As Integer
        Dim salutation As String

        ' With no settings row the page is left with only this message and HasMorePages unset, so
        ' printing ends.
        If SchoolInfo.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine &
                    "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Return
        Else
            ' School name fills the left half and the school year the right half of a strip 30
            ' units above the top margin.
            DrawFormat.Alignment = StringAlignment.Near : bounds = New System.Drawing.RectangleF(startx, starty - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString(CStr(SchoolInfo.ElementAtOrDefault(0).SchoolName), FontNonFetSmall, System.Drawing.Brushes.Black, bounds, DrawFormat)
            startx = startx + bounds.Width
            DrawFormat.Alignment = StringAlignment.Far : bounds = New System.Drawing.RectangleF(startx, starty - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString(CStr("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolInfo.ElementAtOrDefault(0).SchoolYear), FontNonFetSmall, System.Drawing.Brushes.Black, bounds, DrawFormat)

            startx = e.MarginBounds.Left
            ' The part of SchoolYear after the first '-'. Without one, Split returns a single element
            ' and scn is empty.
            scn = Trim(Split(CStr(SchoolInfo.ElementAtOrDefault(0).SchoolYear), "-").ElementAtOrDefault(1))

            DrawFormat.Alignment = StringAlignment.Center : bounds = New System.Drawing.RectangleF(startx, starty, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("ΠΡΟΓΡΑΜΜΑ ΕΞΕΤΑΣΕΩΝ", FontNonFetUnderline, System.Drawing.Brushes.Black, bounds, DrawFormat)
            starty += bounds.Height
            DrawFormat.Alignment = StringAlignment.Center
            startx = e.MarginBounds.Left
            bounds = New System.Drawing.RectangleF(startx, starty, e.MarginBounds.Width, 22)

            ''++++++++++++++++++++++++++++++++++++ DISPLAY RECORDS +++++++++++++++++++++++++++
            Dim DateChosen As String = MCDailyReport.SelectionStart.ToString("yyyy/MM/dd")

            ' When checked, only exams on or after the day picked in MCDailyReport are listed.
            ' DateChosen is compared to ExamDate as a yyyy/MM/dd text literal.
            If chkDailyReportAll.Checked = True Then
                ' DISTINCT together with LEFT(Class,1) yields a row per subject, date, time and
                ' grade. The LEFT JOINs keep subjects that have no enrolled students, with a null
                ' Taxi.
                cnt = "SELECT DISTINCT tblExams_TimeTable.ExamsSubject, ExamDate, StartTime, EndTime, LEFT(Class,1) AS Taxi FROM tblExams_TimeTable " &
                     "LEFT JOIN tblExams_Students on tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject " &
                     "LEFT JOIN Students ON tblExams_Students.AM=Students.AM " &
                     "WHERE ExamDate>='" & DateChosen & "' ORDER BY ExamDate, StartTime, Taxi, ExamsSubject"
            Else
                cnt = "SELECT DISTINCT tblExams_TimeTable.ExamsSubject, ExamDate, StartTime, EndTime, LEFT(Class,1) AS Taxi FROM tblExams_TimeTable " &
                     "LEFT JOIN tblExams_Students on tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject " &
                     "LEFT JOIN Students ON tblExams_Students.AM=Students.AM " &
                     "ORDER BY ExamDate, StartTime, Taxi, ExamsSubject"
            End If

            ds = RunSqlAccessR(cnt, -10, 0)

            Dim dtFrom = CDate(ds.AsEnumerable().Select(Function(sr) sr("ExamDate")).Min())
            Dim fMonth = dtFrom.Month
            Dim dtTo = CDate(ds.AsEnumerable().Select(Function(sr) sr("ExamDate")).Max())
            Dim tMonth = dtFrom.Month

            ' idx counts subject rows passed in this call, whether drawn or skipped, and is
            ' compared to LastRec to find the resume point.
            idx = 0

            If ds.Rows.Count > 0 Then
                ' Each exam date appears once, in ascending order, and drives one date block.
                Dim groupedSortedRec = (From sr In ds Order By sr("ExamDate") Select CDate(sr.Item("ExamDate"))).Distinct()
                Dim SRow1 = 0
                ' StartRec keeps LastRec as it was on entry, so the fit check below only breaks
                ' once at least one subject has been drawn on this page. A first block taller than
                ' the page still prints instead of producing endless empty pages.
                Dim StartRec = LastRec
                For Each dt In groupedSortedRec
                    ' Dates whose subjects were all drawn on earlier pages fall to the Else branch
                    ' and only advance idx.
                    If idx >= LastRec Then
                        ' Entered for the first date on the page (SRow1 is 0) or when the month
                        ' differs from the previous date's month.
                        If SRow1 = 0 Or SRow1 <> dt.Month Then
                            If SRow1 <> dt.Month Then
                                ' A month change after a month was already drawn on this page ends
                                ' the page. The next call starts from LastRec and prints the new
                                ' month's header at its top.
                                If SRow1 <> 0 Then
                                    e.HasMorePages = True
                                    Return
                                End If

                                ' The month name is formatted with the Greek culture, independent
                                ' of the machine's culture.
                                salutation = dt.ToString("MMMM", CultureInfo.CreateSpecificCulture("el"))

                                startx = e.MarginBounds.Left
                                starty += 22
                                bounds = New System.Drawing.RectangleF(startx, starty, e.MarginBounds.Width, 22)
                                e.Graphics.DrawRectangle(Pens.Black, bounds.Left, bounds.Top, bounds.Width, bounds.Height)

                                e.Graphics.DrawString(salutation & " " & dt.Year, FontNonFetUnderline, System.Drawing.Brushes.Black, bounds, DrawFormat)
                                starty += bounds.Height

                                starty += bounds.Height

                            End If
                            SRow1 = dt.Month
                        End If

                        ' These are the subjects on this date. Their count must match the one
                        ' taken in the skip branch so that idx stays aligned with LastRec.
                        Dim ExamSubject = (From sr In ds Where sr("ExamDate") = dt Select sr.Item("ExamsSubject")).Distinct()

                        '++++++++++++++++++++++++++++++ TITLOS ANA MHNA +++++++++++++++++++++++++++++++++++++
                        If LastRec > StartRec AndAlso (ExamSubject.Count + 2) * 22 + starty > e.MarginBounds.Bottom Then
                            e.HasMorePages = True
                            Return
                        End If
                        DrawFormat.Alignment = StringAlignment.Near
                        startx = e.MarginBounds.Left
                        bounds = New System.Drawing.RectangleF(startx, starty, e.MarginBounds.Width, 22)
                        e.Graphics.DrawRectangle(Pens.Black, bounds.Left, bounds.Top, bounds.Width, bounds.Height)
                        e.Graphics.DrawString(dt.ToString("dddd, dd MMMM yyyy"), FontNonFetSmall, System.Drawing.Brushes.Black, bounds, DrawFormat)
                        starty += bounds.Height

                        Dim stClass As String
                        Dim stCat As String

                        stCat = ""
                        stClass = ""
                        Dim SubjWidth As Integer
                        SubjWidth = 350
                        Dim SubjTime As Integer
                        SubjTime = 150
                        Dim SubjName As Integer
                        ' The third column takes whatever width is left after the 50 indent and
                        ' the two fixed columns. For a margin width of 1061 that leaves
                        ' 1061-50-350-150 = 511.
                        SubjName = e.MarginBounds.Width - 50 - SubjWidth - SubjTime

                        '++++++++++++++++++++++++++++++ TITLOS ANA MHNA +++++++++++++++++++++++++++++++++++++

                        '++++++++++++++++++++++++++++++++++++++++++ MATHISH +++++++++++++++++++++++++++++++++
                        For Each fpr As String In ExamSubject
                            GetSubjectClassAndCategory(fpr, stClass, stCat)

                            ' StartTime and EndTime are each the minimum across every row for the
                            ' subject, on any date.
                            Dim StartTime As DateTime = CDate(ds.AsEnumerable().Where(Function(sr) sr("ExamsSubject") = fpr).Select(Function(sr) sr("StartTime")).Min())
                            Dim EndTime As DateTime = CDate(ds.AsEnumerable().Where(Function(sr) sr("ExamsSubject") = fpr).Select(Function(sr) sr("EndTime")).Min())
                            ' Each subject row is indented 50 from the left margin under its date
                            ' header. A full-width box is drawn first, then three columns of text
                            ' inside it.
                            startx = e.MarginBounds.Left + 50
                            bounds = New System.Drawing.RectangleF(startx, starty, e.MarginBounds.Width - 50, 22)
                            e.Graphics.DrawRectangle(Pens.Black, bounds.Left, bounds.Top, bounds.Width, bounds.Height)

                            bounds = New System.Drawing.RectangleF(startx, starty, SubjWidth, 22)
                            e.Graphics.DrawString(getFixedExamSubject(fpr), FontNonFetSmall, System.Drawing.Brushes.Black, bounds, DrawFormat)
                            startx += bounds.Width
                            bounds = New System.Drawing.RectangleF(startx, starty, SubjTime, 22)
                            e.Graphics.DrawString(StartTime.ToString("HH:mm") & " - " & EndTime.ToString("HH:mm"), FontNonFetSmall, System.Drawing.Brushes.Black, bounds, DrawFormat)
                            startx += bounds.Width
                            bounds = New System.Drawing.RectangleF(startx, starty, SubjName, 22)
                            e.Graphics.DrawString(stCat, FontNonFetSmall, System.Drawing.Brushes.Black, bounds, DrawFormat)
                            starty += bounds.Height
                            ' LastRec advances per subject drawn. A page break can only happen
                            ' between date blocks, so the count always ends on a date boundary.
                            LastRec += 1
                        Next
                        '++++++++++++++++++++++++++++++++++++++++++ MATHISH +++++++++++++++++++++++++++++++++
                        starty += bounds.Height
                        ' idx catches up with LastRec, so later dates on this page are drawn
                        ' rather than skipped.
                        idx = LastRec
                    Else
                        ' The same distinct subject count as above is added, so skipped dates move
                        ' idx by exactly the number of rows drawn for them before.
                        Dim SkippedSubjects = (From sr In ds Where sr("ExamDate") = dt Order By sr("ExamsSubject") Select sr.Item("ExamsSubject")).Distinct()
                        idx += SkippedSubjects.Count
                    End If
                Next
            End If

            starty += 22
            startx = e.MarginBounds.Left
            DrawFormat.Alignment = StringAlignment.Far : bounds = New System.Drawing.RectangleF(startx, starty, e.MarginBounds.Width, 30)
            ' The print date comes from the database server's clock and is right-aligned below the
            ' last drawn row.
            e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & GetDateTimeFromSQLServer().ToString("dddd, dd MMMM yyy"), FontNonFetSmall, System.Drawing.Brushes.Black, bounds, DrawFormat)
        End If
        Finally
            FontTitle.Dispose()
            FontTitleUnderline.Dispose()
            FontNonFetUnderline.Dispose()
            FontNonFetSmall.Dispose()
            FontNonFetMedium.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Fills stCat, and sometimes stClass, for one subject. A subject with no rows in
    ''' tblExams_Students gets a fixed category label and an empty class. Otherwise the class is
    ''' built from the students' grades and the category comes from examType.
    ''' </summary>
    Private Sub GetSubjectClassAndCategory(Subj As String, ByRef stClass As String, ByRef stCat As String)
        Dim SchoolInfo = mdCopyTablesToPublicVar.Settings_.AsEnumerable().Select(Function(Settings) _
                                  New With {
                                            Key .SchoolName = Settings.Item("SchoolName"),
                                            Key .SchoolYear = Settings.Item("SchoolYear"),
                                            Key .SchoolType = Settings.Item("SchoolType")})
        Dim st As String
        Dim i As Integer

        i = mdCopyTablesToPublicVar.tblUsers_.AsEnumerable().Where(Function(u) u.Item("userPrivilages") = 3).Select(Function(u) u).Count

        ' Single quotes in the subject are doubled so the name stays inside the SQL string
        ' literal.
        st = "SELECT COUNT(*) AS cnt FROM tblExams_Students WHERE ExamsSubject='" & Replace(Subj, "'", "''") & "'"
        Dim dsCnt As DataTable = RunSqlAccessR(st, -10, 0)
        If dsCnt.Rows(0)("cnt") = 0 Then
            stCat = "Παγκύπριες"
            stClass = ""
        Else
            st = "SELECT DISTINCT LEFT(Class,1) AS Taxi FROM tblExams_Students JOIN Students ON tblExams_Students.AM=Students.AM WHERE ExamsSubject='" & Replace(Subj, "'", "''") & "'"
            Dim ds1 As DataTable = RunSqlAccessR(st, -10, 0)
            ' With one grade, stClass is that grade's first character. With several, each is
            ' appended to the value passed in with ", ", and the trailing two characters are cut.
            ' Example: starting from an empty stClass, grades A and B give "A, B, " and then "A,
            ' B".
            If ds1.Rows.Count = 1 Then
                stClass = ds1.Rows(0)("Taxi")
            ElseIf ds1.Rows.Count > 1 Then
                For Each rowAsTaxi As DataRow In ds1.Rows
                    stClass += rowAsTaxi("Taxi") & ", "
                Next
                stClass = Strings.Left(stClass, stClass.Length - 2)
            End If
            stCat = examType(Subj)
        End If

    End Sub


    ''' <summary>
    ''' Starts a new print job with every shared paging counter at zero, so the first page handler
    ''' call draws from the first record.
    ''' </summary>
    Public Sub PrintReceiveReturn()
        PageNo = 1
        LastRec = 0
        LastRec2 = 0
        LastRec3 = 0
        LastRec4 = 0
        AA2_Count = 0
        LastRoomRec = 0

        Dim pd As New PrintDocument
        AddHandler pd.PrintPage, AddressOf Me.PrintReceiveReturn_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler pd.BeginPrint, AddressOf ResetReportCounters
        Dim dlg As New System.Windows.Forms.PrintDialog
        ' The job is landscape on A4 when the printer lists that size. Otherwise the printer's
        ' default paper is kept.
        pd.DefaultPageSettings.Landscape = True
        Dim dr As DialogResult
        For i As Integer = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pd.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch, so 54 is about 0.54 inch at each side.
        pd.DefaultPageSettings.Margins.Left = 54
        pd.DefaultPageSettings.Margins.Right = 54
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 40

        dlg.Document = pd
        dr = dlg.ShowDialog()
        ' OK sends the job to the printer. Any other dialog result opens a preview of the same
        ' document instead.
        If dr = System.Windows.Forms.DialogResult.OK Then
            pd.Print()
        Else
            Dim x As New System.Windows.Forms.PrintPreviewDialog() With {.Document = pd}
            x.ShowDialog()
        End If

    End Sub

End Class
