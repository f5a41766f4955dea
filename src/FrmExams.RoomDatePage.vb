' Prints exam-room rosters. Each selected room/date/start-time/subject entry gets its own roster,
' which can run over several pages. Pagination state lives in form fields between PrintPage calls:
' LastRec says which entry is being printed, and LastRec2 says how many of its student rows
' earlier pages already drew. Each call draws the school header, the exam title block, a table
' header and at most 25 student rows. While rows remain, it rewinds LastRec and requests another
' page, so continuation pages repeat the title block and skip rows already printed. stTeaching_All
' builds a numbered legend of teacher groups that lasts across all pages of one roster and is
' cleared before the next entry.
Imports System.Drawing.Printing

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles one PrintPage call and prints the entry at index LastRec. On a roster's last page it
    ''' also adds the legend or attendance totals, the supervisor signature lines when
    ''' PrintWithTeachers is set, and the print date; pages that end early with HasMorePages return
    ''' before reaching those parts.
    ''' </summary>
    Public Sub PrintDocumentRoomDate_PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim x As Single = e.MarginBounds.Left
        Dim y As Single
        Dim FontSizeRegular As Integer = 12
        Dim FontName As String = "Arial"
        Dim FontStyleBold As FontStyle = System.Drawing.FontStyle.Bold
        Dim FontStyleRegular As FontStyle = System.Drawing.FontStyle.Regular
        ' Bold plus underline combined with a bitwise Or; this style serves both the large title
        ' font and the fixed-comment font used for section labels.
        Dim FontStyleBoldUlined As FontStyle = System.Drawing.FontStyle.Underline Or System.Drawing.FontStyle.Bold
        y = e.MarginBounds.Top
        Dim rectText As RectangleF
        Dim PAD As Single = 0
        Dim fontTituloParagrafos As New Font(FontName, FontSizeRegular, FontStyleBold)
        Dim fontTitulo As New Font(FontName, FontSizeRegular + 10, FontStyleBoldUlined)
        Dim fontFixedComment As New Font(FontName, FontSizeRegular, FontStyleBoldUlined)
        Dim fontpFont1 As New Font(FontName, FontSizeRegular - 3, FontStyleRegular)
        Dim fontpFont As New Font(FontName, FontSizeRegular, FontStyleRegular)
        Dim myBrush As Brush = Brushes.Black
        ' LineLimit keeps only lines that fit completely inside each cell rectangle. Vertical
        ' centering applies to every cell until the legend code switches it to Near and back
        ' again.
        Dim textFormat As New StringFormat(StringFormatFlags.LineLimit)
        textFormat.LineAlignment = System.Drawing.StringAlignment.Center
        ' A deferred LINQ query over Settings_. Only the first row is read, through
        ' SchoolSettings(0), for the school name and year.
        Dim SchoolSettings = (From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolType = Settings("SchoolType"))
        Dim TotalsupervisorsNo As Integer = (From u In tblUsers_ Where u("userPrivilages") = 3 Select u).Count
        ' With no settings row the method shows a message and returns without drawing.
        ' HasMorePages is left unset, so the print job ends on this blank page.
        If SchoolSettings.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        Dim ExamRooms As String() = Nothing
        Dim ExamDates As DateTime() = Nothing
        Dim ExamStartTimes As DateTime() = Nothing
        Dim ExamsSubjects As String() = Nothing
        ' Fills four parallel arrays. Index i is read from all of them together, so they must come
        ' back equal in length, with one element per roster.
        GetSelectedRoomsDatesTimes(ExamRooms, ExamDates, ExamStartTimes, ExamsSubjects, False, False)

        ' Only one entry is handled per call. i takes the old LastRec and LastRec becomes i + 1,
        ' so the While runs at most once, and the i += 1 at its end brings i level with LastRec.
        Dim i As Integer = LastRec
        LastRec += 1

        x = e.MarginBounds.Left
        Dim TitleHeigth As Integer = 22

        Dim SchoolOnrowsize As Integer = 22

        textFormat.Alignment = StringAlignment.Near
        ' y - 30 puts this line inside the top margin, above MarginBounds.Top. The school name
        ' fills the left half and the school year, right-aligned, fills the right half.
        rectText = New RectangleF(x, y - 30, e.MarginBounds.Width / 2, SchoolOnrowsize)
        e.Graphics.DrawString(SchoolSettings(0).SchoolName, fontpFont1, Brushes.Black, rectText, textFormat)

        x += rectText.Width
        textFormat.Alignment = StringAlignment.Far '- για τα δεξιά οι τίτλοι
        rectText = New RectangleF(x, y - 30, e.MarginBounds.Width / 2, SchoolOnrowsize)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolSettings(0).SchoolYear, fontpFont1, Brushes.Black, rectText, textFormat)

        x = e.MarginBounds.Left

        Dim Supervisor As String
        Dim itemTime As Date

        Dim r As Integer = 0

        Dim CatYear As String

        Dim TitlesDictionary As Dictionary(Of String, String)
        Dim Title As String
        Dim TitleClass As String

        Dim EDate As String
        Dim TotalMinutes As Long
        Dim TimeHours As Integer
        Dim TimeMinutes As Integer
        Dim TimeAdded As String

        Dim Minutes As String
        ' When LastRec has already passed the last entry, the body is skipped and the page holds
        ' only the school header drawn above.
        While i < ExamRooms.Count And i < LastRec
            ' Supervisor holds the room name from ExamRooms and Minutes holds the exam subject.
            ' Both are used in the SQL filters and in the title lookup.
            Supervisor = ExamRooms(i)
            EDate = ExamDates(i).ToString("yyyy/MM/dd")
            ' The start time is formatted as HH:mm and converted back into a Date. Only its time
            ' of day is used later, for the query filter, the printed time and the duration
            ' arithmetic.
            itemTime = ExamStartTimes(i).ToString("HH:mm")
            Minutes = ExamsSubjects(i)

            ' Doubling each single quote lets a room or subject name containing an apostrophe be
            ' placed inside the quoted SQL literals below.
            Dim SqlRoom As String = Replace(Supervisor, "'", "''")
            Dim SqlSubject As String = Replace(Minutes, "'", "''")

            ' StartTime is matched with LIKE 'HH:mm%', so a stored time carrying seconds still
            ' matches. ExamDate is compared as text in yyyy/MM/dd form, exactly as EDate was
            ' built.
            Dim Query = "SELECT DISTINCT tblExams_Students.AM AS AM, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα, tblExams_Students.ExamsSubject AS Μάθημα, tblExams_Subjects.EndTime, facilities AS Διευκολύνσεις
FROM [tblExams_Students]
  JOIN Students ON Students.AM=tblExams_Students.AM
  JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
  WHERE ExamRoom='" & SqlRoom & "' AND tblExams_Subjects.StartTime Like '" & itemTime.ToString("HH:mm") & "%' AND ExamDate='" & EDate & "' AND tblExams_Students.ExamsSubject='" & SqlSubject & "'
  ORDER BY Class, LastName, FirstName, AM"

            Dim ExamStudents As DataTable = RunSqlAccessR(Query, -10, 0)
            ' The rows are handed to Sort_Students after the SQL ORDER BY. The order the table
            ' holds afterwards is the order the roster prints in, and therefore the order the row
            ' numbers follow.
            Sort_Students(ExamStudents)

            ' Fixed column widths: serial number 40, AM 100 (0 when hidden), class 100. The name
            ' column StudCol4 takes whatever width remains.
            Dim StudCol1 As Integer = 40
            Dim StudCol2 As Integer = 100
            If chkdoNOTPrintAM.Checked Then StudCol2 = 0
            Dim StudCol3 As Integer = 100

            Dim StudCol5 As Integer = 0
            Dim StudCol6 As Integer = 0

            ' Example: a margin width of 650 gives 650 - 100 - 100 - 40 = 410 for names. With the
            ' Δ column it becomes 395, and with the attendance column (150) it becomes 245.
            Dim StudCol4 As Integer = e.MarginBounds.Width - StudCol3 - StudCol2 - StudCol1

            Dim rs As Integer
            Dim teaching_All_Index As Integer = 0
            ' Recovers the last legend number from an existing stTeaching_All by reading the
            ' character just before the last ". ". For "1. A | 2. B", InStrRev returns 9 and Mid
            ' reads position 8, which is "2", so new entries continue from there.
            If Not IsNothing(stTeaching_All) Then
                If stTeaching_All.Contains(". ") Then
                    rs = InStrRev(stTeaching_All, ". ")
                    teaching_All_Index = Mid(stTeaching_All, rs - 1, 1)
                End If
            End If

            If chkPrintWithTeaching.Checked Then
                StudCol6 = 15
                StudCol4 -= StudCol6
            End If


            ' Only one of the attendance and teacher columns is meant to appear. StudCol5 keeps
            ' whichever value was assigned last, and both header and rows use that width.
            If PrintWithTeachers Then
                StudCol5 = 150
                StudCol4 -= StudCol5
            End If
            If PrintWithTeaching Then
                StudCol5 = 200
                StudCol4 -= StudCol5
            End If

            ' ΣΤΟΙΧΕΙΑ
            '....................................

            If ExamStudents.Rows.Count > 0 Then

                ' The roster title and class line come from GetTitles, keyed by the subject.
                TitlesDictionary = GetTitles(0, Minutes, "")
                Title = TitlesDictionary("KatalogosAithousas_Title")
                TitleClass = TitlesDictionary("KatalogosAithousas_Class")

                CatYear = Trim(Split(SchoolSettings(0).SchoolYear, "-")(1))
                If ExamDates(i).Month = 12 Then CatYear = Trim(Split(SchoolSettings(0).SchoolYear, "-")(0))


                ' The title and class line are centred across the full margin width, each in a
                ' 22-unit row.
                textFormat.Alignment = StringAlignment.Center
                rectText = New RectangleF(x, y, e.MarginBounds.Width, TitleHeigth)
                e.Graphics.DrawString(Title, fontFixedComment, Brushes.Black, rectText, textFormat)
                y += rectText.Height


                rectText = New RectangleF(x, y, e.MarginBounds.Width, TitleHeigth)
                e.Graphics.DrawString(TitleClass, fontFixedComment, Brushes.Black, rectText, textFormat)
                y += rectText.Height

                ' ColNo is the width of the label column. Labels are right-aligned within it and
                ' their values start right after it, left-aligned.
                Dim ColNo As Integer = 110

                textFormat.Alignment = StringAlignment.Far '- για τα δεξιά οι τίτλοι
                rectText = New RectangleF(x, y, ColNo, TitleHeigth)
                e.Graphics.DrawString("Μάθημα: ", fontpFont, Brushes.Black, rectText, textFormat)
                x += rectText.Width

                textFormat.Alignment = StringAlignment.Near
                rectText = New RectangleF(x, y, e.MarginBounds.Width - ColNo, TitleHeigth)
                ' Subject, date and end time are all read from the first student row. Every row
                ' matched the same subject and start-time filter.
                e.Graphics.DrawString(getFixedExamSubject(ExamStudents.Rows(0)("Μάθημα")), fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                x = e.MarginBounds.Left
                y += rectText.Height

                textFormat.Alignment = StringAlignment.Far '- για τα δεξιά οι τίτλοι
                rectText = New RectangleF(x, y, ColNo, TitleHeigth)
                e.Graphics.DrawString("Ημερομηνία: ", fontpFont, Brushes.Black, rectText, textFormat)
                x += rectText.Width

                textFormat.Alignment = StringAlignment.Near
                rectText = New RectangleF(x, y, e.MarginBounds.Width - ColNo, TitleHeigth)
                e.Graphics.DrawString(ExamDates(i).ToString("dddd, dd MMMM yyyy"), fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                x = e.MarginBounds.Left
                y += rectText.Height

                textFormat.Alignment = StringAlignment.Far '- για τα δεξιά οι τίτλοι
                rectText = New RectangleF(x, y, ColNo, TitleHeigth)
                e.Graphics.DrawString("Ώρα: ", fontpFont, Brushes.Black, rectText, textFormat)
                x += rectText.Width

                textFormat.Alignment = StringAlignment.Near
                rectText = New RectangleF(x, y, e.MarginBounds.Width - ColNo, TitleHeigth)
                ' An end time of 00:00 is treated as having no end time, so only the start time is
                ' printed and the duration line is left blank.
                If CDate(ExamStudents.Rows(0)("EndTime")).ToString("HH:mm") = "00:00" Then
                    e.Graphics.DrawString(itemTime.ToString("HH:mm"), fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                Else
                    e.Graphics.DrawString(itemTime.ToString("HH:mm") & " - " & CDate(ExamStudents.Rows(0)("EndTime")).ToString("HH:mm"), fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                End If
                x = e.MarginBounds.Left
                y += rectText.Height

                textFormat.Alignment = StringAlignment.Far '- για τα δεξιά οι τίτλοι
                rectText = New RectangleF(x, y, ColNo, TitleHeigth)
                ' The blank branch still moves y down one row at 214, because rectText already has
                ' height TitleHeigth from the line above.
                If CDate(ExamStudents.Rows(0)("EndTime")).ToString("HH:mm") = "00:00" Then
                Else
                    e.Graphics.DrawString("Διάρκεια: ", fontpFont, Brushes.Black, rectText, textFormat)
                    x += rectText.Width

                    ' Example: a start at 09:00 and an end at 11:30 give 150 minutes, split into 2
                    ' hours and 30 minutes. The text becomes "2 Ώρες και 30 λεπτά."; an even 60
                    ' minutes gives "1 Ώρα " with no minutes part.
                    TotalMinutes = DateDiff(DateInterval.Minute, itemTime, CDate(ExamStudents.Rows(0)("EndTime")))
                    TimeHours = Math.Abs(TotalMinutes) \ 60
                    TimeMinutes = Math.Abs(TotalMinutes) Mod 60
                    TimeAdded = TimeHours & " "
                    If TimeHours = 1 Then
                        TimeAdded += "Ώρα "
                    Else
                        TimeAdded += "Ώρες "
                    End If
                    If TimeMinutes > 0 Then TimeAdded += "και " & TimeMinutes & " λεπτά."
                    textFormat.Alignment = StringAlignment.Near
                    rectText = New RectangleF(x, y, e.MarginBounds.Width - ColNo, TitleHeigth)
                    e.Graphics.DrawString(TimeAdded, fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                End If
                x = e.MarginBounds.Left
                y += rectText.Height

                ' With the attendance column, the room prints as a normal label/value row.
                ' Otherwise it prints large and right-aligned, sized by the loop below.
                If PrintWithTeachers = True Then
                    rectText = New RectangleF(x, y, e.MarginBounds.Width, TitleHeigth)
                    textFormat.Alignment = StringAlignment.Far '- για τα δεξιά οι τίτλοι
                    rectText = New RectangleF(x, y, ColNo, TitleHeigth)
                    e.Graphics.DrawString("Αίθουσα: ", fontpFont, Brushes.Black, rectText, textFormat)
                    x += rectText.Width

                    textFormat.Alignment = StringAlignment.Near
                    rectText = New RectangleF(x, y, e.MarginBounds.Width - ColNo, TitleHeigth)
                    e.Graphics.DrawString(Supervisor, fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                    x = e.MarginBounds.Left
                    y += rectText.Height

                Else
                    ' The room line starts at 35 pt and drops by 1 pt at a time until the text,
                    ' wrapped to the margin width, measures no taller than 78. A long room name
                    ' that wraps at 35 pt therefore shrinks until it fits within the box.
                    Dim StaticMaxBoxHeight As Integer = 78
                    Dim fArial16 As New Font(fontTituloParagrafos.Name, 35, fontTituloParagrafos.Style)
                    Dim sizeF = e.Graphics.MeasureString("Αίθουσα: " & Supervisor, fArial16, e.MarginBounds.Width)

                    Dim Fsize As Integer = fArial16.Size
                    While sizeF.Height > StaticMaxBoxHeight
                        Fsize = Fsize - 1
                        fArial16 = New Font(fArial16.Name, Fsize, fArial16.Style)
                        sizeF = e.Graphics.MeasureString("Αίθουσα: " & Supervisor, fArial16, e.MarginBounds.Width)
                    End While

                    ' The box height is then cut down to the measured height, so the table starts
                    ' directly below the text rather than a fixed 78 below.
                    StaticMaxBoxHeight = sizeF.Height

                    rectText = New RectangleF(x, y, e.MarginBounds.Width, StaticMaxBoxHeight)
                    textFormat.Alignment = StringAlignment.Far '- για τα δεξιά οι τίτλοι
                    rectText = New RectangleF(x, y, e.MarginBounds.Width, StaticMaxBoxHeight)
                    e.Graphics.DrawString("Αίθουσα: " & Supervisor, fArial16, Brushes.Black, rectText, textFormat)

                    x = e.MarginBounds.Left
                    y += rectText.Height

                    rectText = New RectangleF(x, y, e.MarginBounds.Width, TitleHeigth)
                End If


                ' A 10-unit gap separates the title block from the table header.
                y += 10
                x = e.MarginBounds.Left

                textFormat.Alignment = StringAlignment.Center
                ' The header cells are drawn in the same order and widths as the student cells
                ' below, so the columns line up.
                rectText = New RectangleF(x, y, StudCol1, TitleHeigth)
                e.Graphics.DrawString("AA", fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                x += rectText.Width


                If Not chkdoNOTPrintAM.Checked Then
                    textFormat.Alignment = StringAlignment.Center
                    rectText = New RectangleF(x, y, StudCol2, TitleHeigth)
                    e.Graphics.DrawString("ΑΡ. Μ.", fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                    x += rectText.Width
                End If

                If chkPrintWithTeaching.Checked Then
                    textFormat.Alignment = StringAlignment.Center
                    rectText = New RectangleF(x, y, StudCol6, TitleHeigth)
                    e.Graphics.DrawString("Δ", fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                    x += rectText.Width
                End If


                textFormat.Alignment = StringAlignment.Center
                rectText = New RectangleF(x, y, StudCol4, TitleHeigth)
                e.Graphics.DrawString("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                x += rectText.Width

                textFormat.Alignment = StringAlignment.Center
                rectText = New RectangleF(x, y, StudCol3, TitleHeigth)
                e.Graphics.DrawString("ΤΜΗΜΑ", fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                x += rectText.Width

                If PrintWithTeachers Then
                    textFormat.Alignment = StringAlignment.Center
                    rectText = New RectangleF(x, y, StudCol5, TitleHeigth)
                    e.Graphics.DrawString("ΠΑΡΩΝ/ΑΠΩΝ", fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                    x += rectText.Width
                End If

                If PrintWithTeaching Then
                    textFormat.Alignment = StringAlignment.Center
                    rectText = New RectangleF(x, y, StudCol5, TitleHeigth)
                    e.Graphics.DrawString("ΔΙΔΑΣΚΩΝ", fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                    x += rectText.Width
                End If

                ' The 2 extra units keep the first student row off the header's bottom border.
                y += rectText.Height + 2

            End If

            '.....................................
            'END ΣΤΟΙΧΕΙΑ

            ' ΜΑΘΗΤΕΣ
            '.....................................

            Dim r02 As Integer = 1
            Dim TimeTableSTrows As DataTable = Nothing

            ' The whole timetable is loaded once per entry. The per-student teacher lookups below
            ' then filter it in memory.
            Dim sqlTimeTable As String = "SELECT * FROM " & TimeTable2Use
            TimeTableSTrows = MyModule.RunSqlAccessR(sqlTimeTable, -10, 0)
            ' r counts every student row of the roster, including rows printed on earlier pages.
            ' Only rows with r greater than LastRec2 are drawn.
            For Each row As DataRow In ExamStudents.Rows
                r += 1
                If r > LastRec2 Then

                    x = e.MarginBounds.Left

                    textFormat.Alignment = StringAlignment.Far '- για τα δεξιά οι τίτλοι
                    ' Student rows are 30 high, taller than the 22-unit header rows.
                    rectText = New RectangleF(x, y, StudCol1, 30)
                    e.Graphics.DrawString(r & ".", fontpFont, Brushes.Black, rectText, textFormat)
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                    x += rectText.Width


                    If Not chkdoNOTPrintAM.Checked Then
                        textFormat.Alignment = StringAlignment.Center
                        rectText = New RectangleF(x, y, StudCol2, 30)
                        e.Graphics.DrawString(row("AM"), fontpFont, Brushes.Black, rectText, textFormat)
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                        x += rectText.Width
                    End If

                    If chkPrintWithTeaching.Checked Then
                        textFormat.Alignment = StringAlignment.Far ' - για τα δεξιά οι τίτλοι
                        rectText = New RectangleF(x, y, StudCol6, 30)
                        ' The student's choices, matched against the timetable's
                        ' TmSynd column, give the distinct teacher names that
                        ' form this student's legend entry.
                        Dim TeachersAvailableAM As List(Of Object) =
(From st In Students_
 Join sc In StudentChoices_ On st("StudentID") Equals sc("StudentID")
 Where st("AM") = row("AM")
 Select sc("Choice")).ToList()

                        ' Matches the student's choices against the timetable's TmSynd and keeps
                        ' each teacher name once. These names make up the student's legend group.
                        Dim Teacher As List(Of Object) =
(From tt In TimeTableSTrows Where TeachersAvailableAM.Contains(tt("TmSynd")) Select tt("TeacherName")).Distinct.ToList()

                        Dim strTeacher As String = ""
                        If Teacher.Count > 0 Then
                            For Each strTeacher1 As String In Teacher
                                strTeacher &= strTeacher1 & ", "
                            Next
                            ' Removes the trailing ", " left by the join loop. This runs only when
                            ' there is at least one name, so the Left call never gets a negative
                            ' length.
                            strTeacher = Strings.Left(strTeacher, strTeacher.Length - 2)
                        End If

                        Dim Found As Boolean = False
                        Dim str1() As String = {" | "}
                        ' Looks for this student's teacher group among the legend entries, which
                        ' are separated by " | ". Mid(msg, 4) drops the "N. " prefix before the
                        ' names are compared.
                        Dim msg1 = stTeaching_All.Split(str1, System.StringSplitOptions.None)
                        Dim strI As Integer = 1
                        For Each msg As String In msg1
                            strI += 3
                            msg = Mid(msg, 4)
                            If msg = strTeacher Then
                                Found = True
                                Exit For
                            End If
                            strI = strI + msg.Length + 3
                        Next


                        Dim teaching_AM_Index As Integer = 0
                        ' An unseen group becomes the next numbered entry, using " | " as the
                        ' separator except for the first entry. The number is both stored and
                        ' drawn.
                        If Not Found Then

                            teaching_All_Index += 1

                            Dim TeacherString As String = teaching_All_Index & ". " & strTeacher

                            If stTeaching_All.Length = 0 Then
                                stTeaching_All += TeacherString
                            Else
                                stTeaching_All += " | " & TeacherString
                            End If
                            teaching_AM_Index = teaching_All_Index
                        Else

                            Dim teaching_strI As Integer = 0
                            Dim teaching_pos As Integer = strI

                            ' A found group of 3 characters or fewer draws 0. This also covers a
                            ' student with no teachers: splitting an empty legend yields one empty
                            ' entry, that entry matches the empty group, and the row gets 0.
                            If strTeacher.Length > 3 Then
                                teaching_AM_Index = Mid(stTeaching_All, teaching_pos - 3, 1)
                            Else
                                teaching_AM_Index = 0
                            End If
                        End If
                        ' The number is drawn right-aligned in the narrow 15-unit Δ cell. The
                        ' alignment is restored to Center afterwards for the following cells.
                        e.Graphics.DrawString(teaching_AM_Index, fontpFont, Brushes.Black, rectText, textFormat)
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                        x += rectText.Width
                        textFormat.Alignment = StringAlignment.Center
                    End If

                    Dim FacilitiesText As String = ""
                    If chkPrintWithFacilities.Checked Then
                        ' A facilities value of 900 or more shades the name cell light grey and
                        ' adds a suffix. The fill is drawn first so the text and border appear on
                        ' top of it.
                        If row("Διευκολύνσεις") >= 3 * 300 Then
                            rectText = New RectangleF(x, y, StudCol4, 30)
                            e.Graphics.FillRectangle(Brushes.LightGray, rectText.Left, rectText.Top, rectText.Width, rectText.Height)

                            FacilitiesText = " (Διευκολύνσεων)"

                            Dim type = row("Διευκολύνσεις")
                            Select Case type
                                Case 3 * 300 + 3
                                    ' For the value 903, the suffix becomes 20% of the exam
                                    ' length, rounded. Example: 09:00 to 12:00 is 180 minutes,
                                    ' which gives " (+36 λεπτά)".
                                    Dim temp1 As Double = DateDiff(DateInterval.Minute, itemTime, CType(ExamStudents.Rows(0)("EndTime"), Date)) * 20 / 100
                                    temp1 = Math.Round(temp1, 0)
                                    FacilitiesText = " (+" & temp1 & " λεπτά)"
                            End Select
                        End If
                    End If
                    textFormat.Alignment = StringAlignment.Near
                    rectText = New RectangleF(x, y, StudCol4, 30)
                    ' The surname, first name and any facilities suffix share one left-aligned
                    ' cell.
                    e.Graphics.DrawString(row("Επίθετο") & " " & row("Όνομα") & FacilitiesText, fontpFont, Brushes.Black, rectText, textFormat)
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                    x += rectText.Width

                    textFormat.Alignment = StringAlignment.Center
                    rectText = New RectangleF(x, y, StudCol3, 30)
                    e.Graphics.DrawString(row("Τμήμα"), fontpFont, Brushes.Black, rectText, textFormat)
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                    x += rectText.Width

                    If PrintWithTeachers Then
                        textFormat.Alignment = StringAlignment.Center
                        rectText = New RectangleF(x, y, StudCol5, 30)
                        ' The attendance cell is left empty on purpose, as a bordered box to fill
                        ' in by hand.
                        e.Graphics.DrawString("", fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                        x += rectText.Width
                    End If

                    If PrintWithTeaching Then
                        textFormat.Alignment = StringAlignment.Near '- για τα δεξιά οι τίτλοι
                        rectText = New RectangleF(x, y, StudCol5, 30)
                        Dim TeachersAvailableAM As List(Of Object) =
(From st In Students_
 Join sc In StudentChoices_ On st("StudentID") Equals sc("StudentID")
 Where st("AM") = row("AM")
 Select sc("Choice")).ToList()

                        ' The same teacher lookup as the Δ legend. Here the names are printed in
                        ' full in the wider teacher column.
                        Dim Teacher As List(Of Object) =
(From tt In TimeTableSTrows Where TeachersAvailableAM.Contains(tt("TmSynd")) Select tt("TeacherName")).Distinct.ToList()

                        Dim strTeacher As String = ""
                        If Teacher.Count > 0 Then
                            For Each strTeacher1 As String In Teacher
                                strTeacher &= strTeacher1 & ", "
                            Next
                            strTeacher = Strings.Left(strTeacher, strTeacher.Length - 2)
                        End If


                        e.Graphics.DrawString(strTeacher, fontTituloParagrafos, Brushes.Black, rectText, textFormat)
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                        x += rectText.Width
                        textFormat.Alignment = StringAlignment.Center
                    End If
                    r02 += 1
                    ' y moves by the height of the last cell drawn, which is 30 for every student
                    ' cell.
                    y += rectText.Height

                    Const ROWS_PER_PAGE As Integer = 25
                    ' Once 25 rows have been drawn on this page, the page closes. Example with 60
                    ' students: page 1 draws rows 1–25, page 2 skips those and draws 26–50, page 3
                    ' draws 51–60 and then the footer.
                    If ((r - LastRec2) >= ROWS_PER_PAGE) Then
                        ' Undoing the earlier increment makes the next call pick up the same
                        ' entry. LastRec2 = r tells that call which rows to skip. Returning here
                        ' skips the legend reset at 650, so the numbering carries on.
                        LastRec -= 1
                        LastRec2 = r
                        e.HasMorePages = True
                        Return
                    End If
                End If
            Next
            ' The roster is finished, so the next entry starts from its first student row.
            LastRec2 = 0
            '.............................................
            'END ΜΑΘΗΤΕΣ

            ' ΔΙΔΑΣΚΟΝΤΕΣ
            '.............................................

            Dim ltp = New Pen(Color.Black)
            ltp.DashStyle = Drawing2D.DashStyle.Dash
            y += 2
            x = e.MarginBounds.Left
            ' A rectangle 1 unit high serves as a full-width horizontal rule under the table.
            rectText = New RectangleF(x, y, e.MarginBounds.Width, 1)
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
            y += rectText.Height

            ' Without the attendance column, the teacher legend goes straight under the rule when
            ' the Δ column is on; otherwise a small gap is left.
            If PrintWithTeachers = False Then
                If chkPrintWithTeaching.Checked Then
                    y += rectText.Height


                    x = e.MarginBounds.Left


                    textFormat.Alignment = StringAlignment.Near
                    ' Top alignment lets a long legend wrap downward from the top of its 60-high
                    ' box instead of being centred in it.
                    textFormat.LineAlignment = StringAlignment.Near
                    rectText = New RectangleF(x, y, 140, 60)
                    ' teaching_All_Index equals the number of the last legend entry, so 1 gives
                    ' the singular label and any other value the plural.
                    If teaching_All_Index = 1 Then
                        e.Graphics.DrawString("Διδάσκων(Δ): ", fontFixedComment, Brushes.Black, rectText, textFormat)
                    Else
                        e.Graphics.DrawString("Διδάσκοντες(Δ): ", fontFixedComment, Brushes.Black, rectText, textFormat)
                    End If
                    x += rectText.Width


                    textFormat.Alignment = StringAlignment.Near
                    rectText = New RectangleF(x, y, e.MarginBounds.Width - 140, 60)
                    e.Graphics.DrawString(stTeaching_All, fontpFont, Brushes.Black, rectText, textFormat)
                    y += rectText.Height
                    ' Vertical centering is restored because the totals and supervisor rows below
                    ' expect it.
                    textFormat.LineAlignment = StringAlignment.Center
                Else
                    y += 2 * rectText.Height
                End If
            End If


            If PrintWithTeachers Then
                y += 30

                x = e.MarginBounds.Left

                textFormat.Alignment = StringAlignment.Near
                rectText = New RectangleF(x, y, 200, 30)
                ' r is the roster's total student count, not this page's, because skipped rows
                ' were counted too.
                e.Graphics.DrawString("Σύνολο Μαθητών: " & r, fontpFont, Brushes.Black, rectText, textFormat)
                x += rectText.Width

                textFormat.Alignment = StringAlignment.Near
                rectText = New RectangleF(x, y, 200, 30)
                e.Graphics.DrawString("Παρόντες Μαθητές/τριες: ", fontpFont, Brushes.Black, rectText, textFormat)
                x += rectText.Width

                rectText = New RectangleF(x, y, 50, 30)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                x += rectText.Width

                ' MarginBounds.Width plus the left margin is the right margin edge. Subtracting
                ' 240 (a 190 label plus a 50 box) makes the absent-count box end flush with it.
                x = e.MarginBounds.Width + e.PageSettings.Margins.Left - 240
                textFormat.Alignment = StringAlignment.Near
                rectText = New RectangleF(x, y, 190, 30)
                e.Graphics.DrawString("Απόντες Μαθητές/τριες: ", fontpFont, Brushes.Black, rectText, textFormat)
                x += rectText.Width

                rectText = New RectangleF(x, y, 50, 30)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectText.Left, rectText.Top, rectText.Width, rectText.Height)
                x += rectText.Width

                If chkPrintWithTeaching.Checked Then
                    y += rectText.Height


                    x = e.MarginBounds.Left


                    textFormat.Alignment = StringAlignment.Near
                    textFormat.LineAlignment = StringAlignment.Near
                    rectText = New RectangleF(x, y, 140, 60)
                    If teaching_All_Index = 1 Then
                        e.Graphics.DrawString("Διδάσκων(Δ): ", fontFixedComment, Brushes.Black, rectText, textFormat)
                    Else
                        e.Graphics.DrawString("Διδάσκοντες(Δ): ", fontFixedComment, Brushes.Black, rectText, textFormat)
                    End If
                    x += rectText.Width


                    textFormat.Alignment = StringAlignment.Near
                    rectText = New RectangleF(x, y, e.MarginBounds.Width - 140, 60)
                    e.Graphics.DrawString(stTeaching_All, fontpFont, Brushes.Black, rectText, textFormat)
                    y += rectText.Height
                    textFormat.LineAlignment = StringAlignment.Center
                Else
                    y += 2 * rectText.Height
                End If

                ' Lists the supervisors of the room's students together with those from
                ' tblExams_ExtraRooms, leaving out two comment kinds. UNION drops duplicate rows.
                ' The ORDER BY keys ' 1', ' 2' and ' 3' order the three named comment kinds; all
                ' other rows sort by supervisor name.
                Dim sqlteachers As String = "SELECT * FROM (
SELECT DISTINCT Supervisor,'Επιτήρηση' AS Comment
FROM [tblExams_Students]
  JOIN Students ON Students.AM=tblExams_Students.AM
  JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
   WHERE ExamRoom='" & SqlRoom & "' AND tblExams_Subjects.StartTime='" & itemTime.ToString("HH:mm") & "' AND ExamDate='" & EDate & "' AND tblExams_Students.ExamsSubject='" & SqlSubject & "'
  UNION
  SELECT [Supervisor]
   , Comment
  FROM [tblExams_ExtraRooms]
  WHERE ExamRoom='" & SqlRoom & "' AND Comment<>'Ακουστικό' AND Comment<>'Ορθογραφία' AND StartTime='" & itemTime.ToString("HH:mm") & "' AND ExamDate='" & EDate & "') AS Set01
  ORDER BY CASE WHEN Comment = 'Επιτήρηση' THEN ' 1' WHEN Comment = 'Διευκολύνσεις' THEN ' 2' WHEN Comment = 'Μεταγραφέας' THEN ' 3' ELSE Supervisor END ASC"
                Dim rstTeachers As DataTable = MyModule.RunSqlAccessR(sqlteachers, -10, 0)
                x = e.MarginBounds.Left
                textFormat.Alignment = StringAlignment.Near
                rectText = New RectangleF(x, y, 120, 30)
                ' The label is singular when exactly one supervisor row comes back.
                If rstTeachers.Rows.Count = 1 Then
                    e.Graphics.DrawString("Επιτηρητής: ", fontFixedComment, Brushes.Black, rectText, textFormat)
                Else
                    e.Graphics.DrawString("Επιτηρητές: ", fontFixedComment, Brushes.Black, rectText, textFormat)
                End If
                x += rectText.Width
                ' xMark fixes where the name column starts. Comments other than the standard
                ' supervision are drawn in brackets, right-aligned, to the left of it.
                Dim xMark As Integer = x
                Dim row2 As DataRow
                For Each row2 In rstTeachers.Rows
                    If row2("Comment") <> "Επιτήρηση" Then
                        x = e.MarginBounds.Left
                        textFormat.Alignment = StringAlignment.Far '- για τα δεξιά οι τίτλοι
                        rectText = New RectangleF(x, y, xMark - x, 30)
                        e.Graphics.DrawString("(" & row2("Comment") & ")", fontpFont1, Brushes.Black, rectText, textFormat)
                    End If
                    x = xMark
                    textFormat.Alignment = StringAlignment.Near
                    rectText = New RectangleF(x, y, 300, 30)
                    e.Graphics.DrawString(row2("Supervisor"), fontpFont, Brushes.Black, rectText, textFormat)
                    x += rectText.Width

                    textFormat.Alignment = StringAlignment.Near
                    rectText = New RectangleF(x, y, 300, 30)
                    e.Graphics.DrawString("Υπογραφή: ___________________________", fontpFont, Brushes.Black, rectText, textFormat)
                    x += rectText.Width

                    ' Each supervisor gets a 30-high line for name and signature, followed by 15
                    ' units of space for signing.
                    y += rectText.Height + 15
                Next

            End If

            x = e.MarginBounds.Left
            ' The print date goes at MarginBounds.Bottom, inside the bottom margin, right-aligned,
            ' on every page that reaches this point.
            y = e.MarginBounds.Bottom
            textFormat.Alignment = StringAlignment.Far '- για τα δεξιά οι τίτλοι
            rectText = New RectangleF(x, y, e.MarginBounds.Width, 30)
            ' The date comes from GetDateTimeFromSQLServer rather than the local clock.
            e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & GetDateTimeFromSQLServer.ToString("dddd dd MMMM yyy"), fontpFont1, Brushes.Black, rectText, textFormat)
            y += e.PageSettings.Margins.Top
            i += 1
        End While


        ' Entries remain, so one more page is requested. Clearing the legend gives the next roster
        ' its own numbering starting from 1.
        If i < ExamRooms.Count Then
            e.HasMorePages = True
            stTeaching_All = ""
        End If

    End Sub


End Class
