' Prints a facilities list for exam rooms. For each selected room, date, time and subject slot it
' draws a heading and then a table of the students in that slot whose facilities value is above 1,
' with their facility codes, remarks and a computed finishing time. A legend explaining every code
' used in the slot follows the table. The single PrintPage handler is called once per page and
' keeps its place in form-level state: LastRec indexes the slot being printed, LastRec2 counts
' that slot's rows already printed, and listofdiefkolynseistoprint gathers the legend codes. Each
' slot starts on a new page and fills at most 25 rows per page. Both counters are read on entry,
' so a print job needs them at 0 before its first page.
Imports System.Drawing.Printing

Partial Public Class FrmExams
    Inherits Form

    ''' <summary>
    ''' Draws one page. It returns early with a message box, leaving HasMorePages False and so
    ''' ending the job, when no school settings row exists or the special-needs table is empty.
    ''' </summary>
    Public Sub PrintDocumentRoomDateDiefkolinseis_PrintPage(sender As Object,
                                                            e As PrintPageEventArgs)

        'Printing Arial Text 12
        Dim x As Single = e.MarginBounds.Left
        ' All fonts below derive from this base size: 9-point for the school line and print date,
        ' and 12-point for headings, labels and cells.
        Dim FontSizeNormal As Integer = 12
        Dim FontName As String = "Arial"
        Dim fontstyleBold As FontStyle = FontStyle.Bold
        Dim fontstyleRegular As FontStyle = FontStyle.Regular
        Dim fontstyleBoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim y As Single = e.MarginBounds.Top
        Dim rect As RectangleF
        Dim LeftWidth As Single = 0
        Dim fontHeaderBold As Font = New Font(FontName, FontSizeNormal, fontstyleBold)
        Dim fontTitle As Font = New Font(FontName, FontSizeNormal + 10, fontstyleBoldUnderline)
        Dim fonttitleSmall As Font = New Font(FontName, FontSizeNormal, fontstyleBoldUnderline)
        Dim fontStudents As Font = New Font(FontName, FontSizeNormal - 3, fontstyleRegular)
        Dim fontcontent As Font = New Font(FontName, FontSizeNormal, fontstyleRegular)
        Dim brush As Brush = Brushes.Black
        ' LineLimit keeps partly visible lines out of each 22-unit cell. Vertical centering stays
        ' fixed, while the horizontal alignment is reset before nearly every DrawString.
        Dim format As New StringFormat(StringFormatFlags.LineLimit) With {
          .LineAlignment = StringAlignment.Center
      }


        ' Only the first settings row is used below, for the school name and the school year.
        Dim SchoolTitle = From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolType = Settings("SchoolType")
        Dim AdminUsersCount = (From u In tblUsers_ Where u("userPrivilages") = 3 Select u).Count
        ' With no settings row there is no name or year to print, so the user is told to set both
        ' in the administrator settings and the page is abandoned.
        If SchoolTitle.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." + vbCrLf +
            "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε",
            vbOKOnly + vbInformation,
            "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If
        Dim ExamRoom() As String = Nothing
        Dim ExamDate() As Date = Nothing
        Dim ExamTime() As Date = Nothing
        Dim ExamSubject() As String = Nothing

        ' Fills four parallel arrays in which index i describes one exam slot (room, date, start
        ' time, subject); the print loop walks these indexes across pages.
        GetSelectedRoomsDatesTimes(ExamRoom, ExamDate, ExamTime, ExamSubject, True, False)

        Dim sql = "SELECT * FROM tblSpecialNeedsStudents"
        ' The whole special-needs table is read on every page and then searched per student by AM.
        ' When it has no rows the job stops, since no student could show facilities.
        Dim SpecialNeedsStudents As DataTable = RunSqlAccessR(sql, -10, 0)

        If SpecialNeedsStudents.Rows.Count = 0 Then
            MsgBox("Δεν βρέθηκαν καταχωρήσεις που να αφορούν την ειδική αγωγή." + vbCrLf +
            "Η εκτύπωση δεν μπορεί να συνεχίσει",
            vbOKOnly + vbInformation,
            "Διευκολύνσεις")
            Exit Sub
        End If

        ' i is the slot for this page. Raising LastRec by one limits the loop below to this single
        ' slot, so each slot begins on its own page; a page break inside the slot undoes the
        ' raise.
        Dim i As Integer = LastRec : LastRec += 1
        x = e.MarginBounds.Left
        format.Alignment = StringAlignment.Near
        ' The school name (left half) and the school year (right half) are drawn 30 units above
        ' the top margin on every page.
        rect = New RectangleF(x, y - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString(SchoolTitle(0).SchoolName, fontStudents, Brushes.Black, rect, format)
        x += rect.Width
        format.Alignment = StringAlignment.Far
        rect = New RectangleF(x, y - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolTitle(0).SchoolYear, fontStudents, Brushes.Black, rect, format)
        x = e.MarginBounds.Left
        Dim k As Integer = 0
        ' This loop runs at most once per call, because LastRec is i + 1 here. And evaluates both
        ' tests, which only compare integers.
        Do While i < ExamRoom.Count And i < LastRec
            ' The legend list is rebuilt when a room starts, so it holds the codes of every
            ' student of that room, including those whose rows are drawn on earlier pages.
            If LastRec2 = 0 Then listofdiefkolynseistoprint = New List(Of String)
            Dim ExamRomAction = ExamRoom(i)
            Dim examdateAction = ExamDate(i).ToString("yyyy/MM/dd")
            ' Converting the "HH:mm" text back to a Date keeps only the slot's hours and minutes,
            ' for both the SQL match and the time arithmetic.
            Dim examtimeAction As Date = ExamTime(i).ToString("HH:mm")
            Dim examsubjectAction = ExamSubject(i)

            ' Room and subject have single quotes doubled for the SQL literals. The start time is
            ' matched by prefix with Like, so any trailing part of the stored time still matches,
            ' and only students with facilities above 1 are listed.
            sql = "SELECT DISTINCT tblExams_Students.AM AS AM, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα, tblExams_Students.ExamsSubject AS Μάθημα, tblExams_Subjects.EndTime, facilities AS Διευκολύνσεις" & vbCrLf &
                  "FROM [tblExams_Students]" & vbCrLf &
                  "  JOIN Students ON Students.AM=tblExams_Students.AM" & vbCrLf &
                  "  JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject" & vbCrLf &
                  "  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject" & vbCrLf &
                  "  WHERE ExamRoom='" + Replace(ExamRomAction, "'", "''") + "' AND tblExams_Subjects.StartTime Like '" & examtimeAction.ToString("HH:mm") & "%' AND " &
                            "ExamDate='" + examdateAction + "' AND " &
                            "tblExams_Students.ExamsSubject='" & Replace(examsubjectAction, "'", "''") & "' " &
                            " AND facilities>1" & vbCrLf &
                  "  ORDER BY Class, LastName, FirstName, AM"

            Dim DataTableStud As DataTable = RunSqlAccessR(sql, -10, 0)
            ' Rows are printed in the order the table holds after Sort_Students, and k counts
            ' positions in that order across pages. That order must therefore come out the same on
            ' every call for the skipping of already printed rows to work.
            Sort_Students(DataTableStud)

            ' Column widths are in page units; only the name column adapts to the page.
            Dim w_AA As Integer = 40
            Dim w_AM As Integer = 100
            If chkdoNOTPrintAM.Checked Then w_AM = 0
            Dim w_Tmhma As Integer = 100
            Dim w_paratiriseis As Integer = 200
            Dim w_Diefkolynseis As Integer = 150
            Dim w_Lexh As Integer = 60
            ' The name column takes the width that remains. Example: with a margin width of 800,
            ' the fixed columns use 100+100+40+200+150+60 = 650, leaving 150; with AM hidden, AM's
            ' 100 is freed and the name column gets 250.
            Dim w_Onomateponymo As Integer = e.MarginBounds.Width - w_Tmhma - w_AM - w_AA - w_paratiriseis - w_Diefkolynseis - w_Lexh
            ' The heading and column headers are redrawn on every page of a slot, because this
            ' block does not depend on LastRec2. A slot with no matching students draws none of it
            ' but still uses a page for the rule, the legend area and the footer.
            If DataTableStud.Rows.Count > 0 Then
                Dim dicTitles = GetTitles(0, examsubjectAction, "")
                Dim strtitleKatalogosAithousas = dicTitles.Item("KatalogosAithousas_Title")
                Dim strClassKatalogosAithousas = dicTitles.Item("KatalogosAithousas_Class")
                ' SchoolYear is split on "-" and needs at least one dash, otherwise index (1)
                ' throws. The part after the dash is taken, or the part before it for an exam in
                ' December.
                Dim strSchoolYearKatalogosAithousas As String = Trim(Split(SchoolTitle(0).SchoolYear, "-")(1))
                If ExamDate(i).Month = 12 Then strSchoolYearKatalogosAithousas = Trim(Split(SchoolTitle(0).SchoolYear, "-")(0))
                format.Alignment = StringAlignment.Center
                rect = New RectangleF(x, y, e.MarginBounds.Width, 22)
                e.Graphics.DrawString(strtitleKatalogosAithousas, fonttitleSmall, Brushes.Black, rect, format)
                y += rect.Height
                rect = New RectangleF(x, y, e.MarginBounds.Width, 22)
                e.Graphics.DrawString(strClassKatalogosAithousas, fonttitleSmall, Brushes.Black, rect, format)
                y += rect.Height
                rect = New RectangleF(x, y, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("Κατάλογος διευκολύνσεων μαθητών (ανά αίθουσα)", fonttitleSmall, Brushes.Black, rect, format)
                y += rect.Height
                Dim w As Integer = 110
                format.Alignment = StringAlignment.Far
                rect = New RectangleF(x, y, w, 22)
                e.Graphics.DrawString("Μάθημα: ", fontcontent, Brushes.Black, rect, format)
                x += rect.Width
                format.Alignment = StringAlignment.Near
                rect = New RectangleF(x, y, e.MarginBounds.Width - w, 22)
                ' Subject, date, time, duration and room each appear as a label right-aligned in a
                ' 110-unit column, followed by a bold value in the rest of the width.
                e.Graphics.DrawString(getFixedExamSubject(DataTableStud.Rows.Item(0).Item("Μάθημα")), fontHeaderBold, Brushes.Black, rect, format)
                x = e.MarginBounds.Left
                y += rect.Height

                format.Alignment = StringAlignment.Far
                rect = New RectangleF(x, y, w, 22)
                e.Graphics.DrawString("Ημερομηνία: ", fontcontent, Brushes.Black, rect, format)
                x += rect.Width
                format.Alignment = StringAlignment.Near
                rect = New RectangleF(x, y, e.MarginBounds.Width - w, 22)
                e.Graphics.DrawString(ExamDate(i).ToString("dddd, dd MMMM yyyy"), fontHeaderBold, Brushes.Black, rect, format)
                x = e.MarginBounds.Left
                y += rect.Height

                format.Alignment = StringAlignment.Far
                rect = New RectangleF(x, y, w, 22)
                e.Graphics.DrawString("Ώρα: ", fontcontent, Brushes.Black, rect, format)
                x += rect.Width
                format.Alignment = StringAlignment.Near
                rect = New RectangleF(x, y, e.MarginBounds.Width - w, 22)
                ' EndTime comes from the first row, which is the slot's end time because the WHERE
                ' clause fixes the subject for all rows. An end time of 00:00 prints the start
                ' time alone.
                Dim StartEndTime As Date = DataTableStud.Rows.Item(0).Item("EndTime")
                If StartEndTime.ToString("HH:mm") = "00:00" Then
                    e.Graphics.DrawString(examtimeAction.ToString("HH:mm"), fontHeaderBold, Brushes.Black, rect, format)
                Else
                    e.Graphics.DrawString(examtimeAction.ToString("HH:mm") & " - " & StartEndTime.ToString("HH:mm"), fontHeaderBold, Brushes.Black, rect, format)
                End If
                x = e.MarginBounds.Left
                y += rect.Height

                format.Alignment = StringAlignment.Far
                rect = New RectangleF(x, y, w, 22)
                ' With an end time of 00:00 no duration is drawn, but y still advances by 22 at
                ' the end of this block, leaving a blank line.
                Dim StartEndTime2 As Date = DataTableStud.Rows.Item(0).Item("EndTime")
                If StartEndTime2.ToString("HH:mm") = "00:00" Then
                    'Do Nothing
                Else
                    e.Graphics.DrawString("Διάρκεια: ", fontcontent, Brushes.Black, rect, format)
                    x += rect.Width
                    ' The minute difference is split into whole hours and leftover minutes.
                    ' Example, when both values carry the same date part: 09:00 to 11:30 gives 150
                    ' minutes, printed "2 Ώρες και 30 λεπτά."; exactly one hour uses the singular
                    ' Ώρα, and zero leftover minutes adds no minutes part.
                    Dim diff = DateDiff(DateInterval.Minute, examtimeAction, DataTableStud.Rows.Item(0).Item("EndTime"))
                    Dim HoursDiff As Integer = Math.Abs(diff) \ 60
                    Dim MinutesDiff As Integer = Math.Abs(diff) Mod 60
                    Dim strDiarkia As String = HoursDiff & " "
                    If HoursDiff = 1 Then strDiarkia = strDiarkia & "Ώρα " Else strDiarkia = strDiarkia & "Ώρες "
                    If MinutesDiff > 0 Then strDiarkia = strDiarkia & "και " & MinutesDiff & " λεπτά."
                    format.Alignment = StringAlignment.Near
                    rect = New RectangleF(x, y, e.MarginBounds.Width - w, 22)
                    e.Graphics.DrawString(strDiarkia, fontHeaderBold, Brushes.Black, rect, format)
                End If
                x = e.MarginBounds.Left
                y += rect.Height

                rect = New RectangleF(x, y, e.MarginBounds.Width, 22)
                format.Alignment = StringAlignment.Far
                rect = New RectangleF(x, y, w, 22)
                e.Graphics.DrawString("Αίθουσα: ", fontcontent, Brushes.Black, rect, format)
                x += rect.Width
                format.Alignment = StringAlignment.Near
                rect = New RectangleF(x, y, e.MarginBounds.Width - w, 22)
                e.Graphics.DrawString(ExamRomAction, fontHeaderBold, Brushes.Black, rect, format)
                x = e.MarginBounds.Left
                y = y + rect.Height


                ' A 10-unit gap separates the heading from the column headers.
                y += 10
                x = e.MarginBounds.Left
                format.Alignment = StringAlignment.Center
                rect = New RectangleF(x, y, w_AA, 22)
                e.Graphics.DrawString("AA", fontHeaderBold, Brushes.Black, rect, format)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                x += rect.Width

                ' Hiding AM drops both this header cell and the matching cell in each row; its
                ' width has already gone to the name column.
                If Not chkdoNOTPrintAM.Checked Then
                    format.Alignment = StringAlignment.Center
                    rect = New RectangleF(x, y, w_AM, 22)
                    e.Graphics.DrawString("ΑΡ. Μ.", fontHeaderBold, Brushes.Black, rect, format)
                    e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                    x += rect.Width
                End If

                format.Alignment = StringAlignment.Center
                rect = New RectangleF(x, y, w_Onomateponymo, 22)
                e.Graphics.DrawString("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", fontHeaderBold, Brushes.Black, rect, format)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                x += rect.Width
                format.Alignment = StringAlignment.Center
                rect = New RectangleF(x, y, w_Tmhma, 22)
                e.Graphics.DrawString("ΤΜΗΜΑ", fontHeaderBold, Brushes.Black, rect, format)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                x += rect.Width
                format.Alignment = StringAlignment.Center
                ' The column of width w_paratiriseis is headed ΔΙΕΥΚΟΛΥΝΣΕΙΣ and holds each
                ' student's facility codes. The next column, of width w_Diefkolynseis, is headed
                ' ΠΑΡΑΤΗΡΗΣΕΙΣ and holds the magnify text.
                rect = New RectangleF(x, y, w_paratiriseis, 22)
                e.Graphics.DrawString("ΔΙΕΥΚΟΛΥΝΣΕΙΣ", fontHeaderBold, Brushes.Black, rect, format)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                x += rect.Width
                format.Alignment = StringAlignment.Center
                rect = New RectangleF(x, y, w_Diefkolynseis, 22)
                e.Graphics.DrawString("ΠΑΡΑΤΗΡΗΣΕΙΣ", fontHeaderBold, Brushes.Black, rect, format)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                x += rect.Width
                format.Alignment = StringAlignment.Center
                rect = New RectangleF(x, y, w_Lexh, 22)
                e.Graphics.DrawString("ΛΗΞΗ", fontHeaderBold, Brushes.Black, rect, format)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

                x += rect.Width
                y = y + rect.Height + 2
            End If

            Dim rowNo As Integer = 1

            Dim TimeTableDataTable As DataTable = Nothing

            Dim sqlstr As String = "SELECT * FROM " & TimeTable2Use

            TimeTableDataTable = RunSqlAccessR(sqlstr, -10, 0)
            ' k numbers every row of the slot from 1. Rows with k up to LastRec2 were printed on
            ' earlier pages and are skipped here.
            For Each row As DataRow In DataTableStud.Rows
                k = k + 1
                If k > LastRec2 Then
                    x = e.MarginBounds.Left
                    format.Alignment = StringAlignment.Far
                    rect = New RectangleF(x, y, w_AA, 22)
                    ' The printed row number is k, so numbering continues across pages: a slot's
                    ' second page starts at LastRec2 + 1.
                    e.Graphics.DrawString(k & ".", fontcontent, Brushes.Black, rect, format)
                    e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                    x += rect.Width
                    If Not chkdoNOTPrintAM.Checked Then
                        format.Alignment = StringAlignment.Center
                        rect = New RectangleF(x, y, w_AM, 22)
                        e.Graphics.DrawString(row("AM"), fontcontent, Brushes.Black, rect, format)
                        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                        x += rect.Width
                    End If

                    format.Alignment = StringAlignment.Near
                    rect = New RectangleF(x, y, w_Onomateponymo, 22)
                    e.Graphics.DrawString(row("Επίθετο") & " " & row("Όνομα"), fontcontent, Brushes.Black, rect, format)
                    e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                    x += rect.Width
                    format.Alignment = StringAlignment.Center
                    rect = New RectangleF(x, y, w_Tmhma, 22)
                    e.Graphics.DrawString(row("Τμήμα"), fontcontent, Brushes.Black, rect, format)
                    e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                    x += rect.Width
                    ' The special-needs row is the student's, by AM; only the first match is used.
                    Dim studsql = (From sqld In SpecialNeedsStudents Where sqld.Item("AM") = row("AM") Select sqld).ToList
                    '------------------------------------
                    Dim stud As Object = Nothing
                    ' A student without a special-needs row gets empty facilities and remarks
                    ' cells and an empty end time.
                    Dim diefkolynsis As String = ""
                    Dim magnify As String = ""
                    If studsql.Count > 0 Then
                        stud = frmStudentSpecialNeedsAddEdit.ret_ListOfDiefkolynseis(studsql.FirstOrDefault.Item("diefkolynseis"))
                        diefkolynsis = studsql.FirstOrDefault.Item("diefkolynseis").ToString
                        magnify = studsql.FirstOrDefault.Item("magnify").ToString
                    End If

                    ' Each item of stud is added to the legend only if it is not already there, so
                    ' a code shared by several students appears once.
                    If Not IsNothing(stud) Then
                        For Each emfanise In stud
                            If Not listofdiefkolynseistoprint.Contains(emfanise) Then listofdiefkolynseistoprint.Add(emfanise)
                        Next
                    End If


                    ' The text is measured wrapped to the column width. While it needs more than
                    ' one 22-unit cell, the font drops one point at a time; for example, a
                    ' 12-point string that wraps to two lines is retried at 11, then 10, until it
                    ' fits.
                    Dim w = e.Graphics.MeasureString(diefkolynsis, fontcontent, w_paratiriseis)
                    Dim fontSize As Integer = fontcontent.Size
                    Dim tmpfont = fontcontent
                    Do While w.Height > 22
                        fontSize -= 1
                        fontcontent = New Font(fontcontent.Name, fontSize, fontcontent.Style)
                        w = e.Graphics.MeasureString(diefkolynsis, fontcontent, w_paratiriseis)
                    Loop

                    format.Alignment = StringAlignment.Near
                    rect = New RectangleF(x, y, w_paratiriseis, 22)
                    e.Graphics.DrawString(diefkolynsis, fontcontent, Brushes.Black, rect, format)
                    e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                    x += rect.Width
                    ' fontcontent is reused for the following cells and rows, so the original font
                    ' is put back before the shrunken one can carry over.
                    fontcontent = tmpfont
                    '------------------- 2nd cell--------------
                    w = e.Graphics.MeasureString(magnify, fontcontent, w_Diefkolynseis)
                    fontSize = fontcontent.Size
                    tmpfont = fontcontent
                    Do While w.Height > 22
                        fontSize -= 1
                        fontcontent = New Font(fontcontent.Name, fontSize, fontcontent.Style)
                        w = e.Graphics.MeasureString(magnify, fontcontent, w_Diefkolynseis)
                    Loop

                    format.Alignment = StringAlignment.Near
                    rect = New RectangleF(x, y, w_Diefkolynseis, 22)
                    e.Graphics.DrawString(magnify, fontcontent, Brushes.Black, rect, format)
                    e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                    x += rect.Width
                    fontcontent = tmpfont
                    '------------------------------------
                    Dim fmt = ""
                    If studsql.Count > 0 Then
                        Dim xronos As Integer = 0
                        Dim strStudName = ""
                        ' Codes and categories are stored as ", "-separated text and compared as
                        ' whole items, so "3" does not match "13".
                        Dim DiefkolynseisArr() As String = studsql.FirstOrDefault.Item("diefkolynseis").ToString.Split({", "}, StringSplitOptions.None)
                        Dim CategoriesArray() As String = studsql.FirstOrDefault.Item("category").ToString.Split({", "}, StringSplitOptions.None)
                        ' Code 3 adds 20% of the exam length in minutes, rounded. Math.Round
                        ' without a mode rounds halves to even, so 22.5 becomes 22.
                        If DiefkolynseisArr.Contains("3") Then
                            Dim Tmh As Double = ((DateDiff(DateInterval.Minute, examtimeAction, DataTableStud.Rows.Item(0).Item("EndTime")) * 20) / 100)
                            Tmh = Math.Round(Tmh, 0)
                            xronos += Tmh
                        End If
                        Dim sbj As String = getFixedExamSubject(examsubjectAction)
                        ' The subject code is the text from the second character up to the first
                        ' ")": for a fixed subject beginning "(4Β)" it is "4Β". Without any ")",
                        ' InStr returns 0 and Mid receives a negative length, which throws.
                        Dim sbjcode As String = Mid(sbj, 2, InStr(sbj, ")") - 2)
                        ' Code 4 adds 6 minutes when the subject code is in this list and 10
                        ' otherwise, plus 20 more when the categories include ΑΚ.
                        If DiefkolynseisArr.Contains("4") Then
                            Dim special() = {"4Β", "4Γ", "5Β", "5Γ", "6Β", "6Γ"}
                            If special.Contains(sbjcode) Then
                                xronos += 6
                            Else
                                xronos += 10
                            End If
                            If CategoriesArray.Contains("ΑΚ") Then xronos += 20
                        End If
                        ' Code 7 adds 10% of the exam length, rounded the same way. Codes add up,
                        ' so codes 3 and 7 on a 120-minute exam give 24 + 12 = 36 minutes.
                        If DiefkolynseisArr.Contains("7") Then
                            Dim Tmh As Double = ((DateDiff(DateInterval.Minute, examtimeAction, DataTableStud.Rows.Item(0).Item("EndTime")) * 10) / 100)
                            Tmh = Math.Round(Tmh, 0)
                            xronos += Tmh
                        End If
                        ' The finishing time is the slot's end time plus the extra minutes.
                        ' Example: for a 120-minute exam ending at 11:00, with codes 3 and 4 and a
                        ' subject outside the list, the extra is 24 + 10 = 34, printed as 11:34.
                        Dim Endtime As Date = DataTableStud.Rows.Item(0).Item("EndTime")
                        Dim xrono = Endtime.AddMinutes(xronos)
                        fmt = xrono.ToString("HH:mm")
                    End If

                    format.Alignment = StringAlignment.Center
                    rect = New RectangleF(x, y, w_Lexh, 22)
                    e.Graphics.DrawString(fmt, fontcontent, Brushes.Black, rect, format)
                    e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

                    x += rect.Width
                    rowNo += 1

                    y = y + rect.Height
                    ' After 25 rows on this page the slot is paused. LastRec goes back to i so the
                    ' next call prints the same slot, LastRec2 records the last row printed, and
                    ' the legend and footer wait for the slot's final page. Example: 60 rows print
                    ' as rows 1–25, then 26–50, then 51–60 followed by the legend.
                    If k - LastRec2 >= 25 Then
                        LastRec -= 1
                        LastRec2 = k
                        e.HasMorePages = True
                        Exit Sub
                    End If
                End If
            Next
            ' Reaching here means all of the slot's rows are printed, so the row counter is reset;
            ' the next slot therefore starts a fresh legend list.
            LastRec2 = 0
            Dim grayPen As New Pen(Color.Black) With {
              .DashStyle = Drawing2D.DashStyle.Dash
          }
            y += 2
            x = e.MarginBounds.Left
            ' A 1-unit-high rectangle forms a rule under the table. The y advances below use that
            ' 1-unit height, giving 3 units plus 15 more before the legend.
            rect = New RectangleF(x, y, e.MarginBounds.Width, 1)
            e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
            y += rect.Height
            y += 2 * rect.Height
            x = e.MarginBounds.Left
            ' The legend holds every code collected for the slot across all its pages, sorted with
            ' CustomListOfDiefkolynseisSortComparer.
            listofdiefkolynseistoprint.Sort(AddressOf CustomListOfDiefkolynseisSortComparer)
            Dim charsINOneLine As Integer = 25
            Dim heightPerLine As Integer = 16
            Dim smallfontsize As Integer = 9
            Dim fontSmall As Font = New Font(FontName, smallfontsize, FontStyle.Regular)
            Dim fontSmallBold As Font = New Font(FontName, smallfontsize, FontStyle.Bold)
            y += 15
            ' Entries flow left to right as a bold "code: " followed by its description from
            ' SpecialNeedsParoxesDic. When a pair does not fit in the space left before the right
            ' margin, it moves to the start of the next line.
            For u1 As Integer = 0 To listofdiefkolynseistoprint.Count - 1
                Dim SomethingWasPrinted As Boolean = True
                Dim w = e.Graphics.MeasureString(listofdiefkolynseistoprint(u1) & ": ", fontSmallBold)
                Dim w2 = e.Graphics.MeasureString(SpecialNeedsParoxesDic(listofdiefkolynseistoprint(u1)), fontSmall)
                If w.Width + w2.Width > e.MarginBounds.Right - x Then 'X is the current X location
                    SomethingWasPrinted = False
                    ' The line step is the height of the previous rect, which is heightPerLine
                    ' (16) once an entry has been drawn.
                    y += rect.Height
                    x = e.MarginBounds.Left
                End If
                format.Alignment = StringAlignment.Far
                rect = New RectangleF(x, y, w.Width, heightPerLine)
                e.Graphics.DrawString(listofdiefkolynseistoprint(u1) & ": ", fontSmallBold, Brushes.Black, rect, format)
                x += rect.Width
                format.Alignment = StringAlignment.Near
                rect = New RectangleF(x, y, w2.Width, heightPerLine)
                e.Graphics.DrawString(SpecialNeedsParoxesDic(listofdiefkolynseistoprint(u1)), fontSmall, Brushes.Black, rect, format)
                x += rect.Width


            Next
            x = e.MarginBounds.Left
            ' The print date is right-aligned on the bottom margin line in the 9-point font, using
            ' the time returned by GetDateTimeFromSQLServer.
            y = e.MarginBounds.Bottom
            format.Alignment = StringAlignment.Far
            rect = New RectangleF(x, y, e.MarginBounds.Width, 30)
            e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " + GetDateTimeFromSQLServer().ToString("dddd dd MMMM yyy"), fontStudents, Brushes.Black, rect, format)
            y += e.PageSettings.Margins.Top

            ' i now equals LastRec, which ends the loop.
            i += 1
        Loop

        ' If slots remain, another page is requested, and the next call starts at the next slot
        ' through LastRec.
        If i < ExamRoom.Count Then
            e.HasMorePages = True
            stTeaching_All = ""
        End If
    End Sub

End Class
