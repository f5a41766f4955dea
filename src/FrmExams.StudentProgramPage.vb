' Prints a per-student exam timetable for each student number returned by GetSelectedAMs, with two
' students on each printed sheet. The form field LastRec carries the position in that list from
' one PrintPage call to the next, so it must hold the index of the first student to print when
' printing begins. For each student the handler queries that student's exams in the chosen date
' range. It draws a header and a bordered table, and lines whose subjects share room, start time
' and date are merged into one. It then draws dashed marks at the middle of the page and sets
' HasMorePages while students remain.
Imports System.Drawing.Printing

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    'tmp variables
    'END tmp variables

    Public Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        Dim RowsPerPage As Integer
        Dim PageNo As Integer
        Dim Left As Single = e.MarginBounds.Left
        Dim FontSize As Integer = 10

        Dim ft As String = "Arial"
        Dim FontBold As FontStyle = FontStyle.Bold
        Dim FontRegular As FontStyle = FontStyle.Regular
        Dim FontUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim Top As Single = e.MarginBounds.Top
        Dim rect As RectangleF
        Dim LinesUsed As Single = 0
        ' Fonts and the StringFormat are created on every call and disposed both on the early exit
        ' and after the loop; the Brushes and Pens used are shared system objects and are not
        ' disposed.
        Dim fnt As New Font(ft, FontSize, FontBold)
        Dim fnt16B As New Font(ft, FontSize + 10, FontUnderline)
        Dim fnt13BU As New Font(ft, FontSize, FontUnderline)
        Dim fnt7R As New Font(ft, FontSize - 3, FontRegular)
        Dim fnt10R As New Font(ft, FontSize, FontRegular)
        Dim PtN As Brush = Brushes.Black
        ' LineLimit lays out only whole lines inside each cell rectangle, so long subject text
        ' wraps within its cell instead of being drawn past its bottom.
        Dim literal As New StringFormat(StringFormatFlags.LineLimit)
        literal.LineAlignment = StringAlignment.Center
        ' The school name and school year come from the first settings row; both are printed on
        ' each student's half page.
        Dim SchoolYear = (From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYearText = Settings("SchoolYear"))
        ' With no settings row nothing is drawn and HasMorePages stays False, so the print job
        ' ends after this empty page.
        If SchoolYear.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            fnt.Dispose() : fnt16B.Dispose() : fnt13BU.Dispose() : fnt7R.Dispose() : fnt10R.Dispose()
            literal.Dispose()
            Exit Sub
        End If

        Dim sSelectedAMs As String()
        sSelectedAMs = Nothing
        sSelectedAMs = GetSelectedAMs()

        ' Each call takes the next two students: PageNo starts at LastRec and the loop stops at
        ' the old LastRec plus 2. With 5 students, page one prints indices 0 and 1, page two
        ' prints 2 and 3, and page three prints 4.
        PageNo = LastRec
        LastRec = LastRec + 2

        Do While PageNo < sSelectedAMs.Count And PageNo < LastRec

            Left = e.MarginBounds.Left

            literal.Alignment = StringAlignment.Near
            ' The header line is drawn 30 units above Top, inside the top margin for the first
            ' student and just above the second student's start on the lower half.
            rect = New RectangleF(Left, (Top - 30), e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString(SchoolYear(0).SchoolName, fnt7R, Brushes.Black, rect, literal)

            Left += rect.Width
            literal.Alignment = StringAlignment.Far
            rect = New RectangleF(Left, (Top - 30), e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolYear(0).SchoolYearText, fnt7R, Brushes.Black, rect, literal)

            ' First page
            Left = e.MarginBounds.Left

            ' select exams of student
            Dim dTable As DataTable
            Dim sSelectCmd As String

            ' The query keeps only this student's exams dated between the two pickers. The dates
            ' are written as yyyy/MM/dd text, and the rows are sorted by date and then start time
            ' so the table reads in order.
            sSelectCmd = "SELECT DISTINCT tblExams_Students.ExamsSubject, ExamRoom, Class, FirstName, LastName, tblExams_Subjects.StartTime, tblExams_Subjects.EndTime, ExamDate
            FROM tblExams_Students
            JOIN
            Students ON Students.AM=tblExams_Students.AM
            JOIN 
            tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
            JOIN
            tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
            WHERE tblExams_Students.AM=" & CInt(sSelectedAMs(PageNo)) & " AND ExamDate>='" & dtpPrintStudentProgramFrom.Value.ToString("yyyy/MM/dd") & "' AND ExamDate<='" & dtpPrintStudentProgramTo.Value.ToString("yyyy/MM/dd") & "' " & " ORDER BY ExamDate, tblExams_Subjects.StartTime"

            dTable = RunSqlAccessR(sSelectCmd, -10, 0)

            ' The title text is taken from the AtomikoMathiti entry returned by GetTitles for this
            ' student number.
            Dim S As Dictionary(Of String, String) = GetTitles(CInt(sSelectedAMs(PageNo)), "", "")
            Dim TitleText As String = S.Item("AtomikoMathiti")

            literal.Alignment = StringAlignment.Center
            rect = New RectangleF(Left, Top, e.MarginBounds.Width, 22)
            e.Graphics.DrawString(TitleText, fnt13BU, Brushes.Black, rect, literal)
            Top += rect.Height
            ' Top is advanced twice, leaving one empty 22-unit row under the title.
            Top += rect.Height

            ' The student details and the table header are drawn only when the student has at
            ' least one exam in the range; otherwise only the title and footer appear.
            If dTable.Rows.Count > 0 Then

                literal.Alignment = StringAlignment.Far
                rect = New RectangleF(Left, Top, 80, 22)
                e.Graphics.DrawString("Όνομα: ", fnt10R, Brushes.Black, rect, literal)

                Left += rect.Width
                literal.Alignment = StringAlignment.Near
                rect = New RectangleF(Left, Top, e.MarginBounds.Width - 80, 22)
                ' Every row belongs to the same student, so the name is read from the first row.
                e.Graphics.DrawString(dTable.Rows(0).Item("LastName") & " " & dTable.Rows(0).Item("FirstName"), fnt, Brushes.Black, rect, literal)

                Left = e.MarginBounds.Left
                Top += rect.Height

                literal.Alignment = StringAlignment.Far
                rect = New RectangleF(Left, Top, 80, 22)
                e.Graphics.DrawString("Αρ. Μ.: ", fnt10R, Brushes.Black, rect, literal)

                Left += rect.Width
                literal.Alignment = StringAlignment.Near
                rect = New RectangleF(Left, Top, e.MarginBounds.Width - 80, 22)
                e.Graphics.DrawString(sSelectedAMs(PageNo), fnt, Brushes.Black, rect, literal)

                Left = e.MarginBounds.Left
                Top += rect.Height

                literal.Alignment = StringAlignment.Far
                rect = New RectangleF(Left, Top, 80, 22)
                e.Graphics.DrawString("Τμήμα: ", fnt10R, Brushes.Black, rect, literal)

                Left += rect.Width
                literal.Alignment = StringAlignment.Near
                rect = New RectangleF(Left, Top, e.MarginBounds.Width - 80, 22)
                e.Graphics.DrawString(dTable.Rows(0).Item("Class"), fnt, Brushes.Black, rect, literal)

                Left = e.MarginBounds.Left
                ' The double step leaves a blank row between the class line and the table header.
                Top += rect.Height * 2

                Left = e.MarginBounds.Left
                literal.Alignment = StringAlignment.Center
                rect = New RectangleF(Left, Top, 40, 22)
                e.Graphics.DrawString("AA", fnt, Brushes.Black, rect, literal)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

                Left += rect.Width
                literal.Alignment = StringAlignment.Center
                rect = New RectangleF(Left, Top, 230, 22)
                e.Graphics.DrawString("ΜΑΘΗΜΑ", fnt, Brushes.Black, rect, literal)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

                Left += rect.Width
                literal.Alignment = StringAlignment.Center
                rect = New RectangleF(Left, Top, 100, 22)
                e.Graphics.DrawString("ΑΙΘ. ΕΞΕΤ.", fnt, Brushes.Black, rect, literal)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

                Left += rect.Width
                literal.Alignment = StringAlignment.Center
                rect = New RectangleF(Left, Top, 120, 22)
                e.Graphics.DrawString("ΩΡΑ", fnt, Brushes.Black, rect, literal)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

                Left += rect.Width
                literal.Alignment = StringAlignment.Center
                ' The date column takes whatever width is left after the fixed 40, 230, 100 and
                ' 120 columns. A margin width of 650, for example, leaves 160.
                rect = New RectangleF(Left, Top, e.MarginBounds.Width - 120 - 100 - 230 - 40, 22)
                e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ", fnt, Brushes.Black, rect, literal)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

                Left += rect.Width
                Top += rect.Height + 2

            End If

            ' nr numbers the printed lines, not the query rows, so a merged group uses a single
            ' number.
            Dim nr = 1
            ' Body rows are 40 units high, almost twice the header height, which leaves room for
            ' merged subject names to wrap onto a second line.
            Dim RowHeight = 40
            Dim c As Integer = 0
            Dim mergedRows As New List(Of DataRow)

            While c <= dTable.Rows.Count - 1

                ' get data
                Dim exR As DataRow = dTable.Rows(c)
                If mergedRows.Contains(exR) Then
                    c = c + 1
                    Continue While
                End If

                Dim examRoom = CStr(exR.Item("ExamRoom"))
                Dim examSubject = CStr(exR.Item("ExamsSubject"))
                Dim examTime = CDate(exR.Item("StartTime")).ToString("HH:mm")
                Dim examDate = CDate(exR.Item("ExamDate")).ToString("dd MMMM yyy, dddd ")

                Dim aRows() As DataRow
                ' The group is searched only within this student's rows. Single quotes in the room
                ' name are doubled so the DataTable filter expression stays valid. StartTime and
                ' ExamDate are inserted in their default text form.
                aRows = dTable.Select("ExamRoom ='" & examRoom.Replace("'", "''") & "' AND StartTime='" & exR.Item("StartTime") & "' AND ExamDate='" & exR.Item("ExamDate") & "'")

                If aRows.Count > 1 Then
                    ' The other rows of the merged group are remembered and skipped when the
                    ' loop reaches them.
                    mergedRows.AddRange(aRows)
                    examSubject = ""
                    For Each rw As DataRow In aRows
                        examSubject += getFixedExamSubject(CStr(rw.Item("ExamsSubject"))) & " - "
                    Next
                    ' The loop leaves a trailing " - " after the last subject, which these three
                    ' characters remove. For example, "A - B - " becomes "A - B".
                    examSubject = Strings.Left(examSubject, Len(examSubject) - 3)
                Else
                    examSubject = getFixedExamSubject(examSubject)
                End If

                Left = e.MarginBounds.Left
                literal.Alignment = StringAlignment.Far
                rect = New RectangleF(Left, Top, 40, RowHeight)
                e.Graphics.DrawString(nr & ".", fnt10R, Brushes.Black, rect, literal)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

                Left += rect.Width
                literal.Alignment = StringAlignment.Near
                rect = New RectangleF(Left, Top, 230, RowHeight)
                e.Graphics.DrawString(examSubject, fnt10R, Brushes.Black, rect, literal)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

                Left += rect.Width
                literal.Alignment = StringAlignment.Near
                rect = New RectangleF(Left, Top, 100, RowHeight)
                ' When the box is checked, a room name is printed only if it appears in
                ' tblExtraRooms_; any other room is shown as the school name.
                If chkDoNotPrintRoomNameStudents.Checked = True Then
                    ' The extra-rooms table is loaded once and kept in the form field, so later
                    ' rows and pages reuse it.
                    If IsNothing(tblExtraRooms_) Then tblExtraRooms_ = RunSqlAccessR("SELECT * FROM [tblExtraRooms]", -10, 0)
                    Dim rTbl = From er As DataRow In tblExtraRooms_ Where er.Item("RoomName") = exR.Item("ExamRoom") Select er
                    If rTbl.Count > 0 Then
                        e.Graphics.DrawString(CStr(exR.Item("ExamRoom")), fnt10R, Brushes.Black, rect, literal)
                    Else
                        e.Graphics.DrawString(SchoolYear(0).SchoolName, fnt10R, Brushes.Black, rect, literal)
                    End If
                Else
                    e.Graphics.DrawString(CStr(exR.Item("ExamRoom")), fnt10R, Brushes.Black, rect, literal)
                End If
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

                Left += rect.Width
                literal.Alignment = StringAlignment.Center
                rect = New RectangleF(Left, Top, 120, RowHeight)
                ' An end time whose time of day is 00:00 counts as having no end, so only the
                ' start time is shown.
                If CDate(exR.Item("EndTime")).ToString("HH:mm") = "00:00" Then
                    e.Graphics.DrawString(CDate(exR.Item("StartTime")).ToString("HH:mm"), fnt10R, Brushes.Black, rect, literal)
                Else
                    e.Graphics.DrawString(CDate(exR.Item("StartTime")).ToString("HH:mm") & " - " & CDate(exR.Item("EndTime")).ToString("HH:mm"), fnt10R, Brushes.Black, rect, literal)
                End If
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

                Left += rect.Width
                literal.Alignment = StringAlignment.Near
                rect = New RectangleF(Left, Top, e.MarginBounds.Width - 120 - 100 - 230 - 40, RowHeight)
                e.Graphics.DrawString(CDate(exR.Item("ExamDate")).ToString("dd MMMM yyy, dddd "), fnt10R, Brushes.Black, rect, literal)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

                nr += 1
                Left += rect.Width
                c = c + 1
                Top += rect.Height
            End While

            Dim penDot As New Pen(Color.Black)
            penDot.DashStyle = Drawing2D.DashStyle.Dash

            ' A 1-unit-high rectangle drawn across the full margin width serves as a horizontal
            ' rule closing the table.
            Top += 2

            Left = e.MarginBounds.Left
            rect = New RectangleF(Left, Top, e.MarginBounds.Width, 1)
            e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

            Top += rect.Height
            literal.Alignment = StringAlignment.Far
            rect = New RectangleF(Left, Top, e.MarginBounds.Width, 30)
            ' The print date comes from GetDateTimeFromSQLServer rather than from the local clock.
            e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & GetDateTimeFromSQLServer.ToString("dddd, dd MMMM yyy"), fnt7R, Brushes.Black, rect, literal)

            ' Two short dashed marks at half the page height, one at the left margin edge and one
            ' ending at the right margin edge, mark where the sheet divides between the two
            ' students.
            Top = e.PageBounds.Height / 2
            rect = New RectangleF(Left, Top, 20, 1)
            e.Graphics.DrawLine(penDot, Left, Top, Left + 20, Top)

            ' The right mark starts 20 units before the right margin edge, which is the margin
            ' width plus the left margin offset.
            Left = e.MarginBounds.Width - 20 + e.PageSettings.Margins.Left
            rect = New RectangleF(Left, Top, 20, 1)
            e.Graphics.DrawLine(penDot, Left, Top, Left + 20, Top)
            penDot.Dispose()
            ' The second student starts at half the page height plus the top margin, so both
            ' halves share the same layout offsets.
            Top += e.PageSettings.Margins.Top

            PageNo = PageNo + 1
        Loop

        fnt.Dispose() : fnt16B.Dispose() : fnt13BU.Dispose() : fnt7R.Dispose() : fnt10R.Dispose()
        literal.Dispose()

        ' HasMorePages stays True only while students remain, and PrintPage is then called again
        ' with the advanced LastRec; otherwise it stays False and the job ends.
        If PageNo < sSelectedAMs.Count Then
            e.HasMorePages = True
            Return
        End If
    End Sub

End Class
