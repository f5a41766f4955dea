' Prints a multi-page list of exam absences, grouped by exam date, then start time, then subject,
' with one row per absent student. The PrintPage handler draws the school header, the title and
' the column headings. It then walks the four nested levels, drawing each student's cell in the
' last column and passing the span of each finished subject, time and date block to three helper
' methods. Counters kept outside the method, LastRec to LastRec4, record where each level stopped,
' so every PrintPage call resumes at the next undrawn item. When a level completes, it resets the
' deeper counters.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports System.Web
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

#Region "Print Absents Overview"

    ''' <summary>
    ''' Handles one printed page and is called again while HasMorePages is True. It relies on
    ''' LastRec to LastRec4 still holding the position reached on the previous page. The Finally
    ''' block disposes the pens, fonts and StringFormat even when the method leaves early through
    ''' Exit Sub.
    ''' </summary>
    Sub PrintAbsentsOverview_PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim X As Single = e.MarginBounds.Left
        Dim StudentFontSize As Integer = 10
        Dim HeaderFontSize As Integer = StudentFontSize + 6
        Dim FontName As String = "Arial"
        Dim FontStyle_Bold As FontStyle = FontStyle.Bold
        Dim FontStyle_Regular As FontStyle = FontStyle.Regular
        Dim FontStyle_BoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim Y As Single = e.MarginBounds.Top
        Dim Rect As RectangleF
        Dim extra As Single
        Dim From As Integer = 0

        Dim headerfnt As Font = New Font(FontName, StudentFontSize, FontStyle_Bold)
        Dim headerCoursefnt As Font = New Font(FontName, StudentFontSize + 10, FontStyle_BoldUnderline)
        Dim headerLinefnt As Font = New Font(FontName, StudentFontSize, FontStyle_BoldUnderline)
        Dim CourseLinefnt As Font = New Font(FontName, StudentFontSize - 3, FontStyle_Regular)
        Dim Itemfnt As Font = New Font(FontName, StudentFontSize, FontStyle_Regular)
        Dim drawBrush As Brush = Brushes.Black
        ' LineLimit shows only whole lines that fit the rectangle, and centred LineAlignment
        ' places each text vertically in the middle of its cell.
        Dim stringFormat As New StringFormat(StringFormatFlags.LineLimit)
        stringFormat.LineAlignment = StringAlignment.Center

        Dim PenBold As New Pen(Color.Black)
        PenBold.DashStyle = Drawing2D.DashStyle.Solid
        PenBold.Width = 2.0F

        Dim PenNormal As New Pen(Color.Black)
        PenNormal.DashStyle = Drawing2D.DashStyle.Solid
        PenNormal.Width = 1.0F

        Dim PenDot As New Pen(Color.Gray)
        PenDot.DashStyle = Drawing2D.DashStyle.Dot
        PenDot.Width = 1.0F
        Try

        ' Loads the exam registrations on first use; later pages reuse the filled table.
        If IsNothing(tblExams_Students_) Then
            CopyTabletblExams_Students_()
        End If

        Dim SchoolInfo = From Settings In Settings_
                         Select SchoolName = Settings("SchoolName"),
                                SchoolYear = Settings("SchoolYear"),
                                SchoolType = Settings("SchoolType")

        ' With no settings row there is no school name or year for the header. The page is left
        ' empty and HasMorePages keeps its default False, so the print job ends.
        If SchoolInfo.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε",
                            vbInformation, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        'HEADER
        stringFormat.Alignment = StringAlignment.Near
        ' The header band sits 30 units above the top margin. Its left half holds the school name
        ' and its right half holds the right-aligned school year, both taken from the first
        ' settings row only.
        Rect = New RectangleF(X, Y - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString(SchoolInfo(0).SchoolName, CourseLinefnt, Brushes.Black, Rect, stringFormat)
        X += Rect.Width
        stringFormat.Alignment = StringAlignment.Far
        Rect = New RectangleF(X, Y - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolInfo(0).SchoolYear, CourseLinefnt, Brushes.Black, Rect, stringFormat)

        X = e.MarginBounds.Left
        'Title of the document
        X = e.MarginBounds.Left
        stringFormat.Alignment = StringAlignment.Center
        Rect = New RectangleF(X, Y, e.MarginBounds.Width, 22)
        e.Graphics.DrawString("Συγκεντρωτικός Κατάλογος Απουσιών", CourseLinefnt, Brushes.Black, Rect, stringFormat)
        ' Y moves down by the title's height, so the column headings start directly below it.
        Y += Rect.Height

        Dim column_1_width As Integer = 60
        Dim column_2_width As Integer = 40
        Dim column_3_width As Integer = 240
        Dim column_4_width As Integer = 30
        Dim column_5_width As Integer = 25
        Dim column_6_width As Integer = 25
        Dim column_7_width As Integer = 25
        ' The last column takes whatever width the seven fixed columns leave; with a margin width
        ' of 650 it is 650 - 445 = 205.
        Dim column_8_width As Integer = e.MarginBounds.Width - column_1_width - column_2_width - column_3_width -
                                      column_4_width - column_5_width - column_6_width - column_7_width

        'Column 1
        X = e.MarginBounds.Left
        stringFormat.Alignment = StringAlignment.Center
        ' Each heading cell is 44 high. The outer edges and the top and bottom rules are bold,
        ' while borders between columns are dotted.
        Rect = New RectangleF(X, Y, column_1_width, 44)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Top, Rect.Left, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Top, Rect.Right, Rect.Top)
        e.Graphics.DrawLine(PenDot, Rect.Right, Rect.Top, Rect.Right, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Bottom, Rect.Right, Rect.Bottom)
        e.Graphics.DrawString("Ημερομηνία", CourseLinefnt, Brushes.Black, Rect, stringFormat)
        X += Rect.Width

        'Column 2
        stringFormat.Alignment = StringAlignment.Center
        Rect = New RectangleF(X, Y, column_2_width, 44)
        e.Graphics.DrawLine(PenDot, Rect.Left, Rect.Top, Rect.Left, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Top, Rect.Right, Rect.Top)
        e.Graphics.DrawLine(PenDot, Rect.Right, Rect.Top, Rect.Right, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Bottom, Rect.Right, Rect.Bottom)
        e.Graphics.DrawString("Ώρα", CourseLinefnt, Brushes.Black, Rect, stringFormat)
        X += Rect.Width

        'Column 3
        stringFormat.Alignment = StringAlignment.Center
        Rect = New RectangleF(X, Y, column_3_width, 44)
        e.Graphics.DrawLine(PenDot, Rect.Left, Rect.Top, Rect.Left, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Top, Rect.Right, Rect.Top)
        e.Graphics.DrawLine(PenDot, Rect.Right, Rect.Top, Rect.Right, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Bottom, Rect.Right, Rect.Bottom)
        e.Graphics.DrawString("Μάθημα", CourseLinefnt, Brushes.Black, Rect, stringFormat)
        X += Rect.Width

        'Column 4
        stringFormat.Alignment = StringAlignment.Center
        Rect = New RectangleF(X, Y, column_4_width, 44)
        e.Graphics.DrawLine(PenDot, Rect.Left, Rect.Top, Rect.Left, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Top, Rect.Right, Rect.Top)
        e.Graphics.DrawLine(PenDot, Rect.Right, Rect.Top, Rect.Right, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Bottom, Rect.Right, Rect.Bottom)
        e.Graphics.DrawString("Τάξη", CourseLinefnt, Brushes.Black, Rect, stringFormat)
        X += Rect.Width

        'Column 5
        stringFormat.Alignment = StringAlignment.Center
        Rect = New RectangleF(X, Y, column_5_width, 44)
        e.Graphics.DrawLine(PenDot, Rect.Left, Rect.Top, Rect.Left, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Top, Rect.Right, Rect.Top)
        e.Graphics.DrawLine(PenDot, Rect.Right, Rect.Top, Rect.Right, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Bottom, Rect.Right, Rect.Bottom)
        e.Graphics.DrawString("Σύν.", CourseLinefnt, Brushes.Black, Rect, stringFormat)
        X += Rect.Width

        'Column 6
        stringFormat.Alignment = StringAlignment.Center
        Rect = New RectangleF(X, Y, column_6_width, 44)
        e.Graphics.DrawLine(PenDot, Rect.Left, Rect.Top, Rect.Left, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Top, Rect.Right, Rect.Top)
        e.Graphics.DrawLine(PenDot, Rect.Right, Rect.Top, Rect.Right, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Bottom, Rect.Right, Rect.Bottom)
        e.Graphics.DrawString("Παρ.", CourseLinefnt, Brushes.Black, Rect, stringFormat)
        X += Rect.Width

        'Column 7
        stringFormat.Alignment = StringAlignment.Center
        Rect = New RectangleF(X, Y, column_7_width, 44)
        e.Graphics.DrawLine(PenDot, Rect.Left, Rect.Top, Rect.Left, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Top, Rect.Right, Rect.Top)
        e.Graphics.DrawLine(PenDot, Rect.Right, Rect.Top, Rect.Right, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Bottom, Rect.Right, Rect.Bottom)
        e.Graphics.DrawString("Απ.", CourseLinefnt, Brushes.Black, Rect, stringFormat)
        X += Rect.Width

        'Column 8
        stringFormat.Alignment = StringAlignment.Center
        Rect = New RectangleF(X, Y, column_8_width, 44)
        e.Graphics.DrawLine(PenDot, Rect.Left, Rect.Top, Rect.Left, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Top, Rect.Right, Rect.Top)
        e.Graphics.DrawLine(PenBold, Rect.Right, Rect.Top, Rect.Right, Rect.Bottom)
        e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Bottom, Rect.Right, Rect.Bottom)
        e.Graphics.DrawString("Ονόματα Απόντων Μαθητών", CourseLinefnt, Brushes.Black, Rect, stringFormat)
        X += Rect.Width

        Y += Rect.Height

        Dim DsAbscentDates As DataTable = Nothing
        ' The LEFT JOIN keeps timetable subjects that have no absent student, giving them a null
        ' AM. The ORDER BY sets the order in which dates, times and subjects are met by the
        ' distinct lists below.
        Dim sql_1 As String = "SELECT [tblExams_TimeTableID],tblExams_TimeTable.[ExamsSubject],[ExamDate],[StartTime],[EndTime],AM FROM tblExams_TimeTable LEFT JOIN tblExams_AbscentStudents ON tblExams_TimeTable.ExamsSubject=tblExams_AbscentStudents.ExamsSubject ORDER By ExamDate, StartTime, ExamsSubject"
        DsAbscentDates = RunSqlAccessR(sql_1, -10, 0)

        Dim AbscentDates = (From sql In DsAbscentDates
                            Select AbscentDate = sql("ExamDate")).Distinct.ToList

        ' Starts at LastRec, so a new page continues with the date that was cut off. ptY records
        ' where this date's block begins on the current page.
        For i As Integer = LastRec To AbscentDates.Count - 1
            Dim ptY As Integer = Y
            Dim AbscentDate As String = AbscentDates(i)

            'DATE
            Dim AbscentDatesTable = DsAbscentDates.Select("ExamDate='" & AbscentDate & "'").CopyToDataTable

            X = e.MarginBounds.Left
            Dim AbscentStarts = (From sql In AbscentDatesTable
                                 Select AbscentStart = sql("StartTime")).Distinct.ToList
            ' LastRec2 is the resume point inside the current date. IsLastStartTime marks the
            ' date's final time slot, which decides whether a bold rule closes the block.
            For j As Integer = LastRec2 To AbscentStarts.Count - 1
                Dim IsLastStartTime As Boolean = j = AbscentStarts.Count - 1
                Dim ptY2 As Integer = Y
                Dim AbscentStart As String = AbscentStarts(j)

                'ΩΡΑ
                Dim AbscentStartsTable = AbscentDatesTable.Select("StartTime='" & AbscentStart & "'").CopyToDataTable
                Dim AbscentsSubject = (From sql In AbscentStartsTable
                                       Select AbscentSubject = sql("ExamsSubject")).Distinct.ToList
                ' LastRec3 resumes inside the time slot, and IsLastRecBefore marks the slot's last
                ' subject. ptY3 records where the subject's block begins on this page.
                For k As Integer = LastRec3 To AbscentsSubject.Count - 1
                    Dim MaxAlasms As Integer = 0
                    Dim MaxApointes As Integer = 0
                    Dim MaxParontes As Integer = 0
                    Dim AbscentClasses As String = ""

                    Dim IsLastRecBefore As Boolean = k = AbscentsSubject.Count - 1
                    Dim ptY3 As Integer = Y
                    Dim AbscentSubject As String = AbscentsSubject(k)
                    'ΜΑΘΗΜΑ
                    Dim AbscentSubjectTable = AbscentStartsTable.Select("ExamsSubject='" & Replace(AbscentSubject, "'", "''") & "'").CopyToDataTable
                    ' Subject names had their single quotes doubled in the filter above, so the
                    ' DataTable expression still parses. AM holds the subject's distinct student
                    ' ids, which is a single null when the join found none.
                    Dim AM = (From sql In AbscentSubjectTable
                              Select sql("AM")).Distinct.ToList

                    ' Matches the ids against Students_, ordered by class, last name and first
                    ' name. When at least one matches, this ordered list replaces AM so names
                    ' print in class order; otherwise the raw values are kept.
                    Dim ApointeAbscentStudents As List(Of Object) = (From st In Students_
                                                                     Order By st("Class"), st("LastName"), st("FirstName")
                                                                     Where AM.Contains(st("AM"))
                                                                     Select st("AM")).Distinct.ToList
                    If ApointeAbscentStudents.Count > 0 Then
                        AM = ApointeAbscentStudents
                    End If

                    'Find Classes
                    Dim AbscentStudents = From exst In tblExams_Students_
                            Join st In Students_ On exst("AM").ToString Equals st("AM").ToString
                            Where exst("ExamsSubject") = AbscentSubject
                    ' Takes the first character of the class of every student registered for the
                    ' subject; classes A1, A2 and B1 give "A, B".
                    Dim AbscentClassesTemp As List(Of String) = (From a In AbscentStudents
                                                                 Select Strings.Left(a.st("Class").ToString, 1)).Distinct.ToList
                    If AbscentClassesTemp.Count > 0 Then
                        AbscentClasses = String.Join(", ", AbscentClassesTemp)
                    End If

                    'ΣΥΝΟΛΟ
                    MaxAlasms = (From exst In tblExams_Students_ Where exst("ExamsSubject") = AbscentSubject Select exst("AM")).Count
                    ' The total counts every registration for the subject, absent counts the
                    ' matched students, and present is the difference: 25 registered with 3 absent
                    ' gives 22 present.
                    MaxApointes = ApointeAbscentStudents.Count
                    MaxParontes = MaxAlasms - MaxApointes

                    ' LastRec4 resumes inside the subject's name list. X moves to the eighth
                    ' column's left edge, the only column drawn per row in this loop.
                    For l As Integer = LastRec4 To AM.Count - 1
                        Dim ptY4 As Integer = Y
                        Dim IsLastRec As Boolean = l = AM.Count - 1
                        X = e.MarginBounds.Left + column_1_width + column_2_width + column_3_width + column_4_width + column_5_width + column_6_width + column_7_width
                        Dim AbscentStudent As String = AM(l).ToString
                        'ΟΝΟΜΑΤΑ
                        If AbscentStudent <> "" Then
                            ' A null id converts to an empty string and leaves a blank row. A
                            ' known id becomes number, last name, first name, class and id,
                            ' numbered from l + 1 so numbering continues across pages.
                            Dim ApointeStudent = (From s In Students_ Where s("AM") = AbscentStudent).ToList
                            If ApointeStudent.Count > 0 Then
                                AbscentStudent = (l + 1).ToString & ". " & ApointeStudent(0)("LastName") & " " & ApointeStudent(0)("FirstName") & " " & ApointeStudent(0)("Class") & " (" & ApointeStudent(0)("AM") & ")"
                            End If
                        End If

                        'Column 8
                        stringFormat.Alignment = StringAlignment.Near
                        ' Each name row is 22 high, with a dotted left border and a bold right
                        ' border.
                        Rect = New RectangleF(X, Y, column_8_width, 22)
                        e.Graphics.DrawLine(PenDot, Rect.Left, Rect.Top, Rect.Left, Rect.Bottom)
                        e.Graphics.DrawLine(PenBold, Rect.Right, Rect.Top, Rect.Right, Rect.Bottom)

                        ' The bottom edge marks how much closes here. A bold rule ends a date, a
                        ' double thin line ends a time slot, and a doubled dotted line ends a
                        ' subject; plain names get one dotted line.
                        If IsLastStartTime And IsLastRecBefore And IsLastRec Then
                            e.Graphics.DrawLine(PenBold, Rect.Left, Rect.Bottom, Rect.Right, Rect.Bottom)
                        ElseIf IsLastRecBefore And IsLastRec Then
                            e.Graphics.DrawLine(PenNormal, Rect.Left, Rect.Bottom - 1, Rect.Right, Rect.Bottom - 1)
                            e.Graphics.DrawLine(PenNormal, Rect.Left, Rect.Bottom + 1, Rect.Right, Rect.Bottom + 1)
                        Else
                            e.Graphics.DrawLine(PenDot, Rect.Left, Rect.Bottom, Rect.Right, Rect.Bottom)
                            If IsLastRec And Not IsLastRecBefore Then
                                e.Graphics.DrawLine(PenDot, Rect.Left, Rect.Bottom + 2, Rect.Right, Rect.Bottom + 2)
                            End If
                        End If

                        e.Graphics.DrawString(AbscentStudent, CourseLinefnt, Brushes.Black, Rect, stringFormat)

                        Y += Rect.Height
                        ' LastRec4 counts rows already printed, so it is advanced before the
                        ' overflow test.
                        LastRec4 += 1

                        ' The test runs after a row is drawn, so a page's last row can end up to
                        ' one row below the bottom margin. When names remain, the open subject,
                        ' time and date blocks go to the helpers with their start Y and the
                        ' current Y, and the next call resumes at row LastRec4.
                        If Y > e.MarginBounds.Bottom And LastRec4 < AM.Count Then
                            PrintAbsentsOverviewApontesParontesSinoloTaxiMathima_PrintPage(e, MaxApointes, MaxParontes, MaxAlasms, AbscentClasses, AbscentSubject, ptY3, Y, IsLastRec, IsLastRecBefore, IsLastStartTime)

                            PrintAbsentsOverviewTime_PrintPage(e, AbscentStart, ptY2, Y, IsLastRec, IsLastRecBefore, IsLastStartTime)

                            PrintAbsentsOverviewDate_PrintPage(e, AbscentDate, ptY, Y, IsLastRec, IsLastRecBefore, IsLastStartTime)

                            e.HasMorePages = True
                            Exit Sub
                        End If
                    Next

                    ' After the last name, the subject block is passed with the row flag forced
                    ' True because its list is complete. LastRec4 is reset so the next subject
                    ' starts from its first name.
                    PrintAbsentsOverviewApontesParontesSinoloTaxiMathima_PrintPage(e, MaxApointes, MaxParontes, MaxAlasms, AbscentClasses, AbscentSubject, ptY3, Y, True, IsLastRecBefore, IsLastStartTime)
                    LastRec3 += 1
                    LastRec4 = 0

                    ' Overflow between subjects breaks the page only if another subject follows in
                    ' this time slot; otherwise the enclosing level makes the check.
                    If Y > e.MarginBounds.Bottom And LastRec3 < AbscentsSubject.Count Then
                        PrintAbsentsOverviewTime_PrintPage(e, AbscentStart, ptY2, Y, True, IsLastRecBefore, IsLastStartTime)

                        PrintAbsentsOverviewDate_PrintPage(e, AbscentDate, ptY, Y, True, IsLastRecBefore, IsLastStartTime)

                        e.HasMorePages = True
                        Exit Sub
                    End If
                Next

                ' The time slot is complete, so both inner flags are passed as True and the deeper
                ' counters restart for the next slot.
                PrintAbsentsOverviewTime_PrintPage(e, AbscentStart, ptY2, Y, True, True, IsLastStartTime)
                LastRec2 += 1
                LastRec3 = 0
                LastRec4 = 0

                ' A break here needs only the date block passed on, because the subject and time
                ' blocks are already complete.
                If Y > e.MarginBounds.Bottom And LastRec2 < AbscentStarts.Count Then
                    PrintAbsentsOverviewDate_PrintPage(e, AbscentDate, ptY, Y, True, True, IsLastStartTime)

                    e.HasMorePages = True
                    Exit Sub
                End If
            Next

            ' Every inner level has finished, so the date block is passed with all three flags
            ' True.
            PrintAbsentsOverviewDate_PrintPage(e, AbscentDate, ptY, Y, True, True, True)
            LastRec += 1
            LastRec2 = 0
            LastRec3 = 0
            LastRec4 = 0

            ' Exit For leaves the loop, and the Finally block still runs. If the last date
            ' overflowed, nothing remains, HasMorePages stays False and the job ends.
            If Y > e.MarginBounds.Bottom And LastRec < AbscentDates.Count Then
                e.HasMorePages = True
                Exit For
            End If
        Next

        Finally
            ' Only objects created in this call are disposed; Brushes.Black is a shared system
            ' brush and is left alone.
            headerfnt.Dispose()
            headerCoursefnt.Dispose()
            headerLinefnt.Dispose()
            CourseLinefnt.Dispose()
            Itemfnt.Dispose()
            PenBold.Dispose()
            PenNormal.Dispose()
            PenDot.Dispose()
            stringFormat.Dispose()
        End Try
    End Sub
#End Region

End Class
