' Prints absentee lists for the exam subjects selected in dgvExetazomena, acting as the PrintPage
' handler of a print document. On every call it collects and sorts the selected subjects and
' checks that at least one of them has a timetable date. It then reloads the absentee, student and
' schedule tables and draws the page for subject LastRec: the school header, then the title block
' from PrintPageTitle_PrintPage, then one row per absentee from
' PrintStudentsAbscentList_PrintPage. Both helpers take x and y by reference, so each drawing step
' continues below the previous one. Paging state lives in the form fields LastRec (current
' subject) and LastRec4 (next absentee index), which persist between calls; every subject starts
' on a new page, and e.HasMorePages requests the next call.
Imports System.Drawing.Printing
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page and rebuilds everything from the grid selection and the database
    ''' each time. Only LastRec and LastRec4 carry the position forward, so a selection change
    ''' during printing changes which subjects later pages see.
    ''' </summary>
    Public Sub PrintAbsentsPerSelectedSubject_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)

        Dim x As Single = e.MarginBounds.Left
        Dim StudentStartRow, TextFontSize As Integer, SubjectCol As Integer
        Dim TitleFontSize As Integer = 16
        Dim PageNumFontSize As Integer = 10
        Dim PageFont As String = "Arial"
        Dim TitleFontStyle As FontStyle = FontStyle.Bold 'Το στυλ που θέλω να έχει ο τίτλος
        Dim TextFontStyle As FontStyle = 0                   'Το στυλ του κειμένου
        Dim TitleUnderlineStyle As FontStyle = FontStyle.Bold Or FontStyle.Underline
        ' y starts at the top margin; the school header is drawn 30 units above it, inside the
        ' margin, so drawing it does not move y.
        Dim y As Single = e.MarginBounds.Top
        Dim layoutRectangle As New RectangleF
        Dim PrintGap As Single = 0
        Dim PageNum As Integer = 0

        'TITLES-----------------------

        Dim TitleFont As New Font(PageFont, PageNumFontSize, TitleFontStyle)
        ' All fonts here are sized from PageNumFontSize (10): the underlined title font is 20
        ' point and the school header font is 7 point.
        Dim TitleUnderlineFont As New Font(PageFont, PageNumFontSize + 10, TitleUnderlineStyle)
        Dim SubjectFont As New Font(PageFont, PageNumFontSize, TitleUnderlineStyle)
        Dim SchoolNameYearFont As New Font(PageFont, PageNumFontSize - 3, TextFontStyle)
        Dim TextFont As New Font(PageFont, PageNumFontSize, TextFontStyle)
        Dim TextBrush As Brush = Brushes.Black

        Dim format As New StringFormat(StringFormatFlags.LineLimit) With {
            .LineAlignment = StringAlignment.Center
        }
        ' The Finally block disposes the fonts and the format on every exit, including the early
        ' Exit Sub paths and the Return that breaks a page.
        Try

        ' Only the first settings row is read. An empty settings table stops printing with a
        ' message before anything is drawn.
        Dim SchoolNameYear = From Settings In Settings_
            Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolType = Settings("SchoolType")

        Dim eleGeneralCount = Aggregate u In tblUsers_
            Where u("userPrivilages") = 3
            Select u Into Count()

        If SchoolNameYear.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." + Chr(13) + Chr(10) +
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε",
                      MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        'Γραμμές Σχολείου και Σχολικής Χρονιάς---------------------------------------------------------------------------------------
        format.Alignment = StringAlignment.Near
        ' The header splits the margin width into two halves 22 high: the school name left-aligned
        ' in the first and the school year right-aligned in the second. x is then reset to the
        ' left margin.
        layoutRectangle = New RectangleF(x, y - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString(SchoolNameYear(0).SchoolName, SchoolNameYearFont, Brushes.Black, layoutRectangle, format)
        x += layoutRectangle.Width
        format.Alignment = StringAlignment.Far
        layoutRectangle = New RectangleF(x, y - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolNameYear(0).SchoolYear, SchoolNameYearFont, Brushes.Black, layoutRectangle, format)
        x = e.MarginBounds.Left

        Dim ExamDate() As Date = Nothing
        Dim ThisWeek() As String = Nothing
        ' The array grows by one slot per selected row. With no selection ThisWeek stays Nothing
        ' and becomes an empty array, which leaves ExamDate empty and ends in the warning below.
        For Each row As DataGridViewRow In dgvExetazomena.SelectedRows
            If IsNothing(ThisWeek) Then
                ReDim ThisWeek(0)
            Else
                ReDim Preserve ThisWeek(ThisWeek.Length)
            End If
            ThisWeek(ThisWeek.Length - 1) = row.Cells("Μάθημα").Value
        Next
        If IsNothing(ThisWeek) Then ThisWeek = New String() {}

        ' Exchange sort, ascending by string comparison. Example: {Math, Art, Bio} becomes {Art,
        ' Math, Bio} at i=0, then {Art, Bio, Math} at i=1.
        For i As Integer = 0 To ThisWeek.Length - 2
            For j As Integer = i To ThisWeek.Length - 1
                If ThisWeek(i) > ThisWeek(j) Then
                    Dim temp As String = ThisWeek(i)
                    ThisWeek(i) = ThisWeek(j)
                    ThisWeek(j) = temp
                End If
            Next
        Next

        ' The timetable is loaded once and kept in tblExams_TimeTable_ for later page calls.
        If IsNothing(tblExams_TimeTable_) Then
            tblExams_TimeTable_ = RunSqlAccessR("SELECT * FROM tblExams_TimeTable", -10, 0)
        End If

        ' Builds the distinct exam dates of the selected subjects. Dayr(0) requires each selected
        ' subject to have at least one timetable row. Here the dates only decide whether anything
        ' is scheduled.
        For Each Subject In ThisWeek
            Dim Day = From tet In tblExams_TimeTable_
                          Where tet("ExamsSubject") = Subject
                          Select tet

            Dim Dayr = Day.ToList


            If IsNothing(ExamDate) Then
                ReDim ExamDate(0)
                ExamDate(ExamDate.Length - 1) = Dayr(0)("ExamDate")
            Else
                If Not ExamDate.Contains(Dayr(0)("ExamDate")) Then
                    ReDim Preserve ExamDate(ExamDate.Length)
                    ExamDate(ExamDate.Length - 1) = Dayr(0)("ExamDate")
                End If
            End If
        Next

        If IsNothing(ExamDate) Then
            MessageBox.Show("Δεν υπάρχουν εξετάσεις για τις ημερομηνίες που επιλέξατε.", "Προειδοποίηση", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' The absentee and student tables are fetched whole on each page call and filtered per
        ' subject in memory.
        Dim AbscentStudentsQuery As String = "SELECT * FROM tblExams_AbscentStudents"
        Dim tblExams_AbscentStudents_ As DataTable = RunSqlAccessR(AbscentStudentsQuery, -10, 0)
        Dim StudentQuery As String = "SELECT * FROM tblExams_Students"
        Dim tblExams_Students_ As DataTable = RunSqlAccessR(StudentQuery, -10, 0)
        ' Each row carries a timetable entry with Apolisi set to 1 when a joined student row has a
        ' non-zero AM. Below, only ExamDate, StartTime and EndTime are read, and only from the
        ' first row for the subject.
        Dim SqlQuery As String = "SELECT DISTINCT tblExams_TimeTableID,tblExams_TimeTable.ExamsSubject,ExamDate,StartTime,EndTime," +
                              "CASE WHEN ISNULL(AM,0)=0 THEN 0 ELSE 1 END AS Apolisi " +
                              "FROM tblExams_TimeTable LEFT JOIN tblExams_Students on " +
                              "tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject"
        Dim tblExams_ExamScheduleFinal_ As DataTable = RunSqlAccessR(SqlQuery, -10, 0)

        ' Resumes at subject LastRec. Each call finishes at most one subject, because the loop
        ' exits after any subject that is not the last.
        For j As Integer = LastRec To ThisWeek.Count - 1 Step 1
            Dim Subject = ThisWeek(j)
            Dim SubjectSchedule = From sql In tblExams_ExamScheduleFinal_
                           Where sql("ExamsSubject") = Subject
                           Select sql Distinct

            ' A subject with no schedule row still takes a page call, producing a page with only
            ' the school header.
            If SubjectSchedule.Count > 0 Then
                Dim PrintDate As Date = SubjectSchedule(0)("ExamDate")
                Dim PrintStartTime As String = SubjectSchedule(0)("StartTime")
                Dim PrintEndTime As String = SubjectSchedule(0)("EndTime")

                Dim thisPageTitle As String = "ΑΠΟΥΣΙΕΣ ΜΑΘΗΤΩΝ"
                PrintPageTitle_PrintPage(e, Subject, PrintDate, PrintStartTime, PrintEndTime, thisPageTitle, x, y)

                Dim NewStudents = From sql In tblExams_AbscentStudents_
                                     Where sql("ExamsSubject") = Subject
                                     Select sql

                Dim NewsList = NewStudents.ToList

                ' NumberOfPages ends up as the row total to pad to: the smallest multiple of 20
                ' that holds every absentee, never below 20. For example, 0 or 20 absentees give
                ' 20, 21 give 40, and 45 give 60.
                Dim students_per_page As Integer = 20
                Dim NumberOfPages As Integer = students_per_page
                Do While (NewsList.Count / NumberOfPages) > 1
                    NumberOfPages += students_per_page
                Loop

                Dim TheseStudents = From sql In tblExams_Students_
                                    Where sql("ExamsSubject") = Subject
                                    Select sql
                ' TheseStudentsCount counts the subject's registered students. WritingOnNoteCount
                ' uses the same filter as NewStudents, so it equals NewsList.Count.
                Dim TheseStudentsCount = TheseStudents.Count

                Dim WritingOnNote = From sql In tblExams_AbscentStudents_
                                    Where sql("ExamsSubject") = Subject
                                    Select sql
                Dim WritingOnNoteCount = WritingOnNote.Count

                Dim CountedStudentsOnPage = 0
                ' With no absentees, one row with title fields and no data row is printed. The
                ' counter becomes 1 so the padding below starts after that row.
                If NewsList.Count = 0 Then
                    PrintStudentsAbscentList_PrintPage(e, x, y, True, Subject, TheseStudentsCount, WritingOnNoteCount, Nothing, 0)
                    CountedStudentsOnPage += 1
                End If

                Dim StudentsPerPage As Integer = 0
                ' Starts at LastRec4, which is 0 on a subject's first page and the saved index on
                ' a continued page.
                For StudentIndex As Integer = LastRec4 To NewsList.Count - 1
                    Dim sql As DataRow = NewsList(StudentIndex)
                    ' Header fields go with indexes 0, 20, 40 and so on, matching the 20-row page
                    ' break.
                    Dim PrintTitleFields As Boolean = (StudentIndex Mod students_per_page = 0)

                    PrintStudentsAbscentList_PrintPage(e, x, y, PrintTitleFields, Subject, TheseStudentsCount, WritingOnNoteCount, sql, StudentIndex)

                    StudentsPerPage += 1
                    CountedStudentsOnPage = StudentIndex + 1
                    ' Break the page only while more absentees remain, and when y has passed the
                    ' bottom margin or 20 rows are already printed. LastRec4 records where the
                    ' next PrintPage call resumes within this subject.
                    If (StudentIndex < NewsList.Count - 1 And y > e.MarginBounds.Bottom) Or
                        (StudentIndex < NewsList.Count - 1 And StudentsPerPage >= students_per_page) Then
                        LastRec4 = StudentIndex + 1
                        e.HasMorePages = True
                        Return
                    End If
                Next
                ' Pads with empty rows from the last printed index up to NumberOfPages, only on
                ' the page where the list ends. For example, 23 absentees leave rows 23 to 39
                ' blank.
                If CountedStudentsOnPage < NumberOfPages Then
                    For k = CountedStudentsOnPage To NumberOfPages - 1
                        PrintStudentsAbscentList_PrintPage(e, x, y, k = 0, Subject, TheseStudentsCount, WritingOnNoteCount, Nothing, k)
                    Next
                End If
            End If

            ' After any subject but the last, this stores the next subject index and resets the
            ' per-subject cursors, so the next call starts that subject at its first absentee on a
            ' fresh page.
            If j <> ThisWeek.Count - 1 Then
                LastRec = j + 1
                LastRec2 = 0
                LastRec3 = 0
                LastRec4 = 0
                e.HasMorePages = True
                Exit For
            End If
        Next

        Finally
            TitleFont.Dispose()
            TitleUnderlineFont.Dispose()
            SubjectFont.Dispose()
            SchoolNameYearFont.Dispose()
            TextFont.Dispose()
            format.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Draws three centred caption lines, then label/value rows for subject, date, time and
    ''' duration, each 22 high. y ends 164 below its start (seven rows plus a 10 gap) and x returns
    ''' to the left margin. The caller passes Single values to these ByRef Integer parameters, so VB
    ''' copies the converted whole numbers back.
    ''' </summary>
    Public Sub PrintPageTitle_PrintPage(e As System.Drawing.Printing.PrintPageEventArgs, Subject As String, PrintDate As Date,
                                        PrintStartTime As String, PrintEndTime As String, thisPageTitle As String, ByRef x As Integer, ByRef y As Integer)

        Dim SubjectFontSize As Integer = 10
        Dim PageFont As String = "Arial"
        Dim TitleFontStyle As FontStyle = FontStyle.Bold 'Το στυλ που θέλω να έχει ο τίτλος
        Dim TextFontStyle As FontStyle = 0                   'Το στυλ του κειμένου
        Dim TitleUnderlineStyle As FontStyle = FontStyle.Bold Or FontStyle.Underline

        Dim layoutRectangle As New RectangleF

        Dim TitleFont As New Font(PageFont, SubjectFontSize, TitleFontStyle)
        Dim TitleUnderlineFont As New Font(PageFont, SubjectFontSize, TitleUnderlineStyle)
        Dim SubjectFont As New Font(PageFont, SubjectFontSize, TextFontStyle)

        Dim format As New StringFormat(StringFormatFlags.LineLimit) With {
             .LineAlignment = StringAlignment.Center
         }

        Dim SchoolNameYear = From Settings In Settings_
                              Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolType = Settings("SchoolType")

        ' GetTitles supplies the classroom-list captions for this subject, which are read by the
        ' two keys below.
        Dim subjectTitles = GetTitles(0, Subject, "")

        Dim aithousa_title As String = subjectTitles("KatalogosAithousas_Title")
        Dim aithousa_stoixeio As String = subjectTitles("KatalogosAithousas_Class")
        ' SchoolYear must contain a hyphen. The text after it is taken, or the text before it when
        ' the exam falls in December.
        Dim ExamSchoolYear As String = Trim(Split(SchoolNameYear(0).SchoolYear, "-")(1))
        If PrintDate.Month = 12 Then
            ExamSchoolYear = Trim(Split(SchoolNameYear(0).SchoolYear, "-")(0))
        End If

        'TITLES-----------------------
        format.Alignment = StringAlignment.Center
        layoutRectangle = New RectangleF(x, y, e.MarginBounds.Width, 22)
        e.Graphics.DrawString(aithousa_title, TitleUnderlineFont, Brushes.Black, layoutRectangle, format)
        y += layoutRectangle.Height

        layoutRectangle = New RectangleF(x, y, e.MarginBounds.Width, 22)
        e.Graphics.DrawString(aithousa_stoixeio, TitleUnderlineFont, Brushes.Black, layoutRectangle, format)
        y += layoutRectangle.Height

        layoutRectangle = New RectangleF(x, y, e.MarginBounds.Width, 22)
        e.Graphics.DrawString(thisPageTitle, TitleUnderlineFont, Brushes.Black, layoutRectangle, format)
        y += layoutRectangle.Height

        'Subject
        Dim LabelWidth As Integer = 110
        ' Each label/value row puts a right-aligned label in a 110-wide cell and the value
        ' left-aligned in the remaining width, then resets x to the margin.
        format.Alignment = StringAlignment.Far
        layoutRectangle = New RectangleF(x, y, LabelWidth, 22)
        e.Graphics.DrawString("Μάθημα: ", SubjectFont, Brushes.Black, layoutRectangle, format)
        x += layoutRectangle.Width
        format.Alignment = StringAlignment.Near
        layoutRectangle = New RectangleF(x, y, e.MarginBounds.Width - LabelWidth, 22)
        e.Graphics.DrawString(getFixedExamSubject(Subject), TitleFont, Brushes.Black, layoutRectangle, format)
        x = e.MarginBounds.Left
        y += layoutRectangle.Height

        'print date
        format.Alignment = StringAlignment.Far
        layoutRectangle = New RectangleF(x, y, LabelWidth, 22)
        e.Graphics.DrawString("Ημερομηνία: ", SubjectFont, Brushes.Black, layoutRectangle, format)
        x += layoutRectangle.Width
        format.Alignment = StringAlignment.Near
        layoutRectangle = New RectangleF(x, y, e.MarginBounds.Width - LabelWidth, 22)
        ' Day and month names come from the current culture.
        e.Graphics.DrawString(PrintDate.ToString("dddd, dd MMMM yyyy"),
                               TitleFont, Brushes.Black, layoutRectangle, format)
        x = e.MarginBounds.Left
        y += layoutRectangle.Height

        'print time
        format.Alignment = StringAlignment.Far
        layoutRectangle = New RectangleF(x, y, LabelWidth, 22)
        e.Graphics.DrawString("Ώρα: ", SubjectFont, Brushes.Black, layoutRectangle, format)
        x += layoutRectangle.Width
        format.Alignment = StringAlignment.Near
        layoutRectangle = New RectangleF(x, y, e.MarginBounds.Width - LabelWidth, 22)
        ' An end time of 00:00 is treated as no end time: only the start is printed, and the
        ' duration row below stays empty.
        If CDate(PrintEndTime).ToString("HH:mm") = "00:00" Then
            e.Graphics.DrawString(CDate(PrintStartTime).ToString("HH:mm"), TitleFont, Brushes.Black, layoutRectangle, format)
        Else
            e.Graphics.DrawString(CDate(PrintStartTime).ToString("HH:mm") + " - " +
                                       CDate(PrintEndTime).ToString("HH:mm"), TitleFont, Brushes.Black, layoutRectangle, format)
        End If
        x = e.MarginBounds.Left
        y += layoutRectangle.Height

        'Print Course duration
        format.Alignment = StringAlignment.Far
        layoutRectangle = New RectangleF(x, y, LabelWidth, 22)
        ' When the duration is skipped, layoutRectangle still holds the 22-high label cell, so y
        ' still advances one row.
        If CDate(PrintEndTime).ToString("HH:mm") = "00:00" Then
        Else
            e.Graphics.DrawString("Διάρκεια: ", SubjectFont, Brushes.Black, layoutRectangle, format)
            x += layoutRectangle.Width

            ' Example: start 09:00 and end 11:30 give 150 minutes, so 2 hours and 30 minutes,
            ' printed with the plural hour word and the minutes clause. Exactly 60 minutes uses
            ' the singular word with no minutes clause.
            Dim duration_in_minutes As Long = DateDiff(DateInterval.Minute, CDate(PrintStartTime), CDate(PrintEndTime))
            Dim SumHour As Integer = Math.Abs(duration_in_minutes) \ 60
            Dim SumMin As Integer = Math.Abs(duration_in_minutes) Mod 60
            Dim Duration As String = SumHour & " "
            If SumHour = 1 Then
                Duration += "Ώρα "
            Else
                Duration += "Ώρες "
            End If
            If SumMin > 0 Then Duration += "και " + CStr(SumMin) + " λεπτά."

            format.Alignment = StringAlignment.Near
            layoutRectangle = New RectangleF(x, y, e.MarginBounds.Width - LabelWidth, 22)
            e.Graphics.DrawString(Duration,
                                   TitleFont, Brushes.Black, layoutRectangle, format)
        End If
        x = e.MarginBounds.Left
        y += layoutRectangle.Height

        layoutRectangle = New RectangleF(x, y, e.MarginBounds.Width, 22)
        ' The 10-unit gap separates the title block from the student rows drawn next by
        ' PrintStudentsAbscentList_PrintPage.
        y += 10

        TitleFont.Dispose()
        TitleUnderlineFont.Dispose()
        SubjectFont.Dispose()
        format.Dispose()
    End Sub

End Class
