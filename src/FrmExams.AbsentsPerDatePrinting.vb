' Prints the exam absence report for the chosen dates, as a page handler that lays out one exam
' subject per page and a routine that zeroes the report counters, sets up an A4 PrintDocument and
' sends it to a printer or a preview. The page handler runs again for every page and keeps its
' place in the form-level counters LastRec (date), LastRec2 (start time), LastRec3 (subject) and
' LastRec4 (absent-student row). Each exit that sets HasMorePages moves the finished level on by
' one and zeroes the deeper counters, so the counters must start at zero for a run to begin at the
' first date. Titles and table rows are drawn by PrintPageTitle_PrintPage and
' PrintStudentsAbscentList_PrintPage.
Imports System.Data.OleDb
Imports System.Drawing.Printing


Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

#Region "Print"

    ''' <summary>
    ''' Each call rebuilds the list of wanted dates and reloads its tables, then prints only the
    ''' part named by the counters. A page therefore holds a single subject, or a block of at most
    ''' 20 of its absent students.
    ''' </summary>
    Sub PrintAbsentsPerSubjectPerSelectedDate_PrintPage(sender As Object, e As Printing.PrintPageEventArgs)


        Dim mysel As String 'SQL string
        Dim Rec As Integer

        'page margins
        Dim LeftMargin As Single = e.MarginBounds.Left
        Dim TopMargin As Single = e.MarginBounds.Top

        'Set font style and size
        Dim gr_SubTitleF_size As Integer = 16
        Dim gr_OtherInfoF_size As Integer = 10
        Dim gr_F_Type As String = "Arial"
        Dim gr_TitleF_style As FontStyle = FontStyle.Bold
        Dim gr_OtherInfoF_style As FontStyle = FontStyle.Regular
        Dim gr_SubTitleF_style As FontStyle = FontStyle.Bold Or FontStyle.Underline

        'Set font
        Dim TableTitle_Font As New Font(gr_F_Type, gr_OtherInfoF_size, gr_TitleF_style)
        Dim gr_SubTitleF As New Font(gr_F_Type, gr_OtherInfoF_size + 10, gr_SubTitleF_style)
        Dim gr_SubTitleFSmall As New Font(gr_F_Type, gr_OtherInfoF_size, gr_SubTitleF_style)
        Dim gr_SchoolYearF As New Font(gr_F_Type, gr_OtherInfoF_size - 3, gr_OtherInfoF_style)
        Dim gr_OtherInfoF As New Font(gr_F_Type, gr_OtherInfoF_size, gr_OtherInfoF_style)
        Dim b As Brush = Brushes.Black
        Dim stf As New StringFormat(StringFormatFlags.LineLimit)
        stf.LineAlignment = StringAlignment.Center
        ' The Finally block disposes the fonts and the format on every Exit Sub below as well,
        ' including the early exits for missing settings or missing dates.
        Try

        Dim SchoolSettings = From Settings In mdCopyTablesToPublicVar.Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolType = Settings("SchoolType")
        Dim AdminsCount As Integer = (From u In mdCopyTablesToPublicVar.tblUsers_ Where u("userPrivilages") = 3 Select u).Count
        ' Without settings the page ends without HasMorePages being set, so the print job stops
        ' after this blank page.
        If SchoolSettings.Count = 0 Then MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά") : Exit Sub
        stf.Alignment = StringAlignment.Near
        ' The header row is split into two halves of the margin width, 30 units above the top
        ' margin. The school name is left-aligned in the left half and the school year is
        ' right-aligned in the right half.
        Dim TitleRect As New RectangleF(LeftMargin, TopMargin - 30, e.MarginBounds.Width / 2, 22)
        Dim SchoolYearText As String
        e.Graphics.DrawString(SchoolSettings(0).SchoolName, gr_SchoolYearF, Brushes.Black, TitleRect, stf)
        LeftMargin += TitleRect.Width
        stf.Alignment = StringAlignment.Far
        TitleRect = New RectangleF(LeftMargin, TopMargin - 30, e.MarginBounds.Width / 2, 22)
        SchoolYearText = "ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolSettings(0).SchoolYear
        e.Graphics.DrawString(SchoolYearText, gr_SchoolYearF, Brushes.Black, TitleRect, stf)
        LeftMargin = e.MarginBounds.Left

        ' ExamDate stays Nothing until a date is found, and that is how the "no exams" check below
        ' detects an empty result. It grows by one element per date through ReDim Preserve.
        Dim ExamDate() As Date = Nothing

        ' With the "all" option, every distinct exam date from the calendar's start date onward is
        ' taken. Otherwise only the dates in the selected range that have at least one exam are
        ' taken.
        If chkDailyReportAll.Checked Then
            Dim objAbsents As System.Data.DataTable
            Dim gr_ExamDate2 As String
            gr_ExamDate2 = MCDailyReport.SelectionStart.ToString("yyyy/MM/dd")
            ' The date is compared as a yyyy/MM/dd string, so the stored ExamDate must sort in the
            ' same text form for >= to work.
            mysel = "SELECT DISTINCT(ExamDate) FROM tblExams_TimeTable WHERE ExamDate>='" & gr_ExamDate2 & "'  ORDER BY ExamDate"

            objAbsents = RunSqlAccessR(mysel)
            For Each R As System.Data.DataRow In objAbsents.Rows
                If IsNothing(ExamDate) Then
                    ReDim ExamDate(0)
                Else
                    ReDim Preserve ExamDate(ExamDate.Length)
                End If
                ExamDate(ExamDate.Length - 1) = R.Item("ExamDate")
            Next
        Else

            mysel = "SELECT DISTINCT ExamDate, StartTime FROM tblExams_TimeTable ORDER BY ExamDate"
            Dim objAbsents As System.Data.DataTable
            Dim dateCounter As Date
            Dim dateCounterMax As Date
            objAbsents = RunSqlAccessR(mysel)

            dateCounter = MCDailyReport.SelectionRange.Start
            dateCounterMax = MCDailyReport.SelectionRange.End

            ' The loop steps day by day from the range start through the range end, inclusive. For
            ' a selection from the 3rd to the 5th, it checks three days.
            Do Until dateCounter > dateCounterMax


                Dim LessonsStartTimes As List(Of DataRow) = (From sql In objAbsents Where sql.Item("ExamDate") = dateCounter Select sql).ToList

                ' Index 0 of the time combo means all times. Any other choice keeps only rows
                ' whose StartTime text contains the combo text.
                If cbPrintWhat_Time.SelectedIndex <> 0 Then LessonsStartTimes = (From ee In LessonsStartTimes Where ee.Item("StartTime").ToString.Contains(cbPrintWhat_Time.Text) Select ee).ToList

                If LessonsStartTimes.Count > 0 Then
                    If IsNothing(ExamDate) Then
                        ReDim ExamDate(0)
                    Else
                        ReDim Preserve ExamDate(ExamDate.Length)
                    End If
                    ExamDate(ExamDate.Length - 1) = dateCounter

                End If
                dateCounter = dateCounter.AddDays(1)
            Loop
        End If

        If IsNothing(ExamDate) Then
            MessageBox.Show("Δεν υπάρχουν εξετάσεις για τις ημερομηνίες που επιλέξατε.", "Προειδοποίηση", MessageBoxButtons.OK, MessageBoxIcon.Exclamation) : Exit Sub
        End If

        Dim allAbsents As System.Data.DataTable
        Dim allStudent As System.Data.DataTable
        If cbPrintWhat_Time.SelectedIndex = 0 Then
            ' Only the current date ExamDate(LastRec) is queried, so allAbsents holds that day's
            ' exams only. Apolisi is 1 when AM is neither null nor zero, and 0 otherwise.
            mysel = "SELECT DISTINCT tblExams_TimeTableID,tblExams_TimeTable.ExamsSubject,ExamDate,StartTime,EndTime,CASE WHEN ISNULL(AM,0)=0 THEN 0 ELSE 1 END AS Apolisi FROM tblExams_TimeTable LEFT JOIN tblExams_Students on tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject WHERE ExamDate='" & ExamDate(LastRec).ToString("yyyy/MM/dd") & "' ORDER BY StartTime"
        Else
            ' Single quotes in the combo text are doubled so that they stay inside the SQL string
            ' literal.
            mysel = "SELECT DISTINCT tblExams_TimeTableID,tblExams_TimeTable.ExamsSubject,ExamDate,StartTime,EndTime,CASE WHEN ISNULL(AM,0)=0 THEN 0 ELSE 1 END AS Apolisi FROM tblExams_TimeTable LEFT JOIN tblExams_Students on tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject WHERE ExamDate='" & ExamDate(LastRec).ToString("yyyy/MM/dd") & "' AND StartTime like '%" & Me.cbPrintWhat_Time.Text.Replace("'", "''") & "%' ORDER BY StartTime"
        End If
        allAbsents = RunSqlAccessR(mysel)
        mysel = "SELECT * FROM tblExams_AbscentStudents"
        Dim allAbsentStudents As System.Data.DataTable = RunSqlAccessR(mysel)
        mysel = "SELECT * FROM tblExams_Students"
        allStudent = RunSqlAccessR(mysel)
        ' Rec always equals LastRec here. Every path that finishes a level either exits or reaches
        ' the end of its loop, so indexing by LastRec, LastRec2 and LastRec3 picks the current
        ' item.
        For Rec = LastRec To ExamDate.Count - 1
            Dim DailyWanted As Date = ExamDate(LastRec)
            Dim ExamsThatDay As IEnumerable(Of DataRow) = (From sql In allAbsents Where sql.Item("ExamDate") = DailyWanted Select sql).Distinct
            Dim LessonsStartTimes As IEnumerable(Of Object) = (From sql In ExamsThatDay Select sql.Item("StartTime")).Distinct

            For Rec2 = LastRec2 To LessonsStartTimes.Count - 1
                Dim SelectedLessonStartTime As String = LessonsStartTimes(LastRec2)

                Dim LessonsSubject As IEnumerable(Of Object) = (From sql In ExamsThatDay Where sql.Item("StartTime") = SelectedLessonStartTime Select sql.Item("ExamsSubject")).Distinct

                For Rec3 = LastRec3 To LessonsSubject.Count - 1
                    Dim SelectedLessonSubject As String = LessonsSubject(LastRec3)

                    ' The full timetable is loaded once and cached in tblExams_TimeTable_ for
                    ' later pages.
                    If IsNothing(tblExams_TimeTable_) Then tblExams_TimeTable_ = RunSqlAccessR("SELECT * FROM tblExams_TimeTable")
                    Dim LessonEndTime As IEnumerable(Of Object) = From extt In tblExams_TimeTable_ Where extt("ExamDate") = DailyWanted And extt("StartTime") = SelectedLessonStartTime And extt("ExamsSubject") = SelectedLessonSubject Select extt("EndTime")

                    Dim selectedEndTime As String = "00:00"
                    ' When no timetable row matches the date, start time and subject, the end time
                    ' prints as 00:00.
                    If LessonEndTime.Count > 0 Then selectedEndTime = LessonEndTime(0)

                    PrintPageTitle_PrintPage(e, SelectedLessonSubject, DailyWanted, SelectedLessonStartTime, selectedEndTime, "ΑΠΟΥΣΙΕΣ ΜΑΘΗΤΩΝ", LeftMargin, TopMargin)

                    Dim myAbsentStudent As List(Of DataRow) = (From sql In allAbsentStudents Where sql.Item("ExamsSubject") = SelectedLessonSubject Select sql).ToList

                    Dim multiplyBy As Integer = 20
                    Dim pagelimit As Integer = multiplyBy
                    ' pagelimit is the absent count rounded up to a multiple of 20, with a minimum
                    ' of 20. For 25 absents, 25/20 = 1.25 > 1 gives 40, then 25/40 stops the loop.
                    ' For 0 or 20 absents it stays at 20.
                    Do While myAbsentStudent.Count / pagelimit > 1
                        pagelimit += multiplyBy
                    Loop
                    Dim allstudents As Integer = (From sql In allStudent Where sql.Item("ExamsSubject") = SelectedLessonSubject Select sql).Count
                    Dim AbsentsInTable As Integer = (From sql In allAbsentStudents Where sql.Item("ExamsSubject") = SelectedLessonSubject Select sql).Count()
                    Dim Plithos As Integer = 0
                    ' A subject with no absents still gets its header row, drawn with a Nothing
                    ' row at index 0. Plithos becomes 1 so the blank filler starts after it.
                    If myAbsentStudent.Count = 0 Then
                        Dim grp As DataRow = Nothing
                        PrintStudentsAbscentList_PrintPage(e, LeftMargin, TopMargin, True, SelectedLessonSubject, allstudents, AbsentsInTable, grp, 0)
                        Plithos += 1
                    End If
                    Dim counter As Integer = 0
                    For RR = LastRec4 To myAbsentStudent.Count - 1
                        Dim absentStudent As DataRow = myAbsentStudent.Item(RR)
                        ' Rows 0, 20, 40 and so on open a new table, matching the 20-row blocks
                        ' per page.
                        Dim firstOnPage As Boolean = RR Mod multiplyBy = 0
                        PrintStudentsAbscentList_PrintPage(e, LeftMargin, TopMargin, firstOnPage, SelectedLessonSubject, allstudents, AbsentsInTable, absentStudent, RR)
                        counter += 1
                        Plithos = RR + 1
                        ' And binds tighter than Or. A new page is asked for only while rows
                        ' remain, either when the page is full of 20 rows or when TopMargin passes
                        ' the bottom margin.
                        If RR < myAbsentStudent.Count - 1 And TopMargin > e.MarginBounds.Bottom Or RR < myAbsentStudent.Count - 1 And counter >= multiplyBy Then
                            ' The next page resumes the same subject at the following absent row.
                            ' The subject title is printed again because it is drawn before this
                            ' loop.
                            LastRec4 = RR + 1
                            e.HasMorePages = True
                            Exit Sub
                        End If
                    Next
                    ' Empty rows pad the table up to pagelimit. For 25 absents printed as 20 and
                    ' then 5, the second page adds rows 25 to 39.
                    If Plithos < pagelimit Then
                        Dim grp As DataRow = Nothing
                        For iR As Integer = Plithos To pagelimit - 1
                            PrintStudentsAbscentList_PrintPage(e, LeftMargin, TopMargin, iR = 0, SelectedLessonSubject, allstudents, AbsentsInTable, grp, iR)
                        Next iR

                    End If

                    ' Finishing a subject that is not the last at this start time sends the next
                    ' subject to a fresh page, with the row counter reset.
                    If Rec3 <> LessonsSubject.Count - 1 Then

                        LastRec3 = Rec3 + 1
                        LastRec4 = 0
                        e.HasMorePages = True
                        Exit Sub
                    End If

                Next

                ' The next start time of the same day begins on a new page, with the subject and
                ' row counters zeroed.
                If Rec2 <> LessonsStartTimes.Count - 1 Then

                    LastRec2 = Rec2 + 1
                    LastRec3 = 0
                    LastRec4 = 0
                    e.HasMorePages = True
                    Exit Sub
                End If

            Next

            ' The next date begins on a new page. Once the last date, start time and subject are
            ' done, the sub ends without HasMorePages and the job finishes.
            If Rec <> ExamDate.Count - 1 Then

                LastRec = Rec + 1
                LastRec2 = 0
                LastRec3 = 0
                LastRec4 = 0
                e.HasMorePages = True
                Exit Sub
            End If
        Next

        Finally
            TableTitle_Font.Dispose()
            gr_SubTitleF.Dispose()
            gr_SubTitleFSmall.Dispose()
            gr_SchoolYearF.Dispose()
            gr_OtherInfoF.Dispose()
            stf.Dispose()
        End Try
    End Sub

    Sub PrintAbsentsPerSelectedSubject()


        ' All the shared paging counters are zeroed so the run starts at the first date, time,
        ' subject and row.
        PageNo = 1
        LastRec = 0
        LastRec2 = 0
        LastRec3 = 0
        LastRec4 = 0
        AA2_Count = 0
        LastRoomRec = 0

        ' Declare variables and get user settings.
        Dim prtdoc As New PrintDocument
        ' The pages are drawn by PrintAbsentsPerSelectedSubject_PrintPage, not by the page handler
        ' above.
        AddHandler prtdoc.PrintPage, AddressOf Me.PrintAbsentsPerSelectedSubject_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler prtdoc.BeginPrint, AddressOf ResetReportCounters

        Dim dlgSettings As New PrintDialog

        ' Print in portrait for paralavi epitropi, else in landscape
        If ParalaviEpitropi Then
            prtdoc.DefaultPageSettings.Landscape = False
        Else
            prtdoc.DefaultPageSettings.Landscape = True
        End If

        ' A4 is selected only if the current printer lists it. Otherwise the printer's default
        ' paper size is kept.
        For iSize As Integer = 0 To prtdoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If prtdoc.DefaultPageSettings.PrinterSettings.PaperSizes(iSize).Kind = Printing.PaperKind.A4 Then
                prtdoc.DefaultPageSettings.PaperSize = prtdoc.DefaultPageSettings.PrinterSettings.PaperSizes(iSize)
                Exit For
            End If
        Next
        ' PrintDocument margins are in hundredths of an inch, so 54 is about 0.54 inch.
        prtdoc.DefaultPageSettings.Margins.Left = 54
        prtdoc.DefaultPageSettings.Margins.Right = 54
        prtdoc.DefaultPageSettings.Margins.Top = 50
        prtdoc.DefaultPageSettings.Margins.Bottom = 40

        ' Set the Document property to the PrintDocument for 
        ' which the PrintPage Event has been handled.
        dlgSettings.Document = prtdoc

        Dim result As DialogResult = dlgSettings.ShowDialog()

        ' If the result is OK then print the document.
        If (result = DialogResult.OK) Then
            ' Any result other than OK, including Cancel, opens the print preview instead of doing
            ' nothing.
            prtdoc.Print()
        Else 'print preview
            Dim dlg As PrintPreviewDialog = New PrintPreviewDialog
            dlg.Document = prtdoc
            dlg.ShowDialog()
        End If

    End Sub


#End Region
End Class
