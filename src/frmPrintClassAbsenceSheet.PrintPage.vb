' Draws daily absence sheets one teacher at a time, for the names in Teachers2Print and the date
' in DateTimePicker1. Each call resumes at teacher index LastRecID and period StartPeriod. It
' draws a heading block from the Settings, Teachers and tblUsers tables, then a grid with one band
' of lines per teaching period. Before drawing, it loads the teacher's absences and taught
' material for the date, may rewrite a period whose absences cover most of its section into a
' short list of the students who were present, and shares out line counts so the periods fit
' together. When a band does not fit on the page, its period is stored in StartPeriod and another
' page is requested; when a teacher is finished, LastRecID advances and another page is requested,
' so each page holds part or all of one teacher's sheet.
Partial Public Class frmPrintClassAbsenceSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Called once per page. Every path through the loop body either returns or leaves with Exit
    ''' For, except the final teacher's, where the loop simply ends. So one call draws at most one
    ''' teacher's page. The values of LastRecID and StartPeriod at each call decide which teacher
    ''' and which period drawing starts from.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        For TeacherIndex = LastRecID To Teachers2Print.Length - 1
            ' The same name is the FullName for the teacher lookup and the Teacher value matched
            ' in the Absence_ and TaughtMaterial_ filters further down.
            Dim TeacherToPrint As String = Teachers2Print(TeacherIndex)
            Dim startX As Single
            Dim startY As Single
            Dim offset As Single
            ' All three fonts are created on every pass and released through DisposeAll, either at
            ' the page break or once the teacher is finished.
            Dim textFontSize As Integer = 12
            Dim textFontName As String = "Arial"
            Dim line2Style As FontStyle = FontStyle.Bold
            Dim line1Style As FontStyle = FontStyle.Bold Or FontStyle.Underline
            ' txtFont1 is bold for the heading block and is swapped for a regular body font before
            ' the grid rows are drawn. txtFont2 adds underline for the centred title.
            Dim txtFont1 As Font = New Font(textFontName, textFontSize, line2Style)
            Dim txtFont2 As Font = New Font(textFontName, textFontSize, line1Style)
            ' txtFont3 is used only for the heading line that replaces a collapsed period's
            ' absences, so that line stands out from the student names.
            Dim txtFont3 As Font = New Font(textFontName, 10, FontStyle.Bold)
            Dim txtBrush As Brush = Brushes.Black
            Dim rectF1 As RectangleF

            ' Text starts at the top-left corner of the margin box. offset keeps the tallest line
            ' height seen so far, and adding it to startY moves down one line.
            startX = e.MarginBounds.Left
            startY = e.MarginBounds.Top
            offset = 0
            '=================================================================

            Dim dtTable As DataTable
            ' Each Settings_ row's school name and year is copied into a fresh two-column
            ' DataTable. Only Rows(0) is read afterwards.
            Dim SettingsQuery = From Settings In mdCopyTablesToPublicVar.Settings_
                                Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

            dtTable = New DataTable()
            dtTable.Columns.Add("SchoolName", Type.GetType("System.String"))
            dtTable.Columns.Add("SchoolYear", Type.GetType("System.String"))
            For Each item In SettingsQuery
                Dim newRow = dtTable.NewRow()
                newRow("SchoolName") = item.SchoolName
                newRow("SchoolYear") = item.SchoolYear
                dtTable.Rows.Add(newRow)
            Next
            ' A missing school name leaves the For loop before anything is drawn. HasMorePages
            ' stays False, so no further page or teacher is printed.
            If IsDBNull(dtTable.Rows(0).Item("SchoolName")) = True Then
                MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf &
                        "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
                Exit For
            End If
            e.Graphics.DrawString(dtTable.Rows(0).Item("SchoolName"), txtFont1, txtBrush, startX, startY)
            ' rectF1 only carries the measured size of the drawn text here. Its height feeds
            ' offset, which drives the move to the next line.
            rectF1 = New RectangleF(startX, startY, e.Graphics.MeasureString(dtTable.Rows(0).Item("SchoolName"), txtFont1).Width, e.Graphics.MeasureString(dtTable.Rows(0).Item("SchoolName"), txtFont1).Height)
            startX += rectF1.Width
            offset = Math.Max(offset, rectF1.Height)

            ' Each new heading line starts back at the left margin, one offset lower.
            startY = startY + offset
            startX = e.MarginBounds.Left
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: ", txtFont1, txtBrush, startX, startY)
            rectF1 = New RectangleF(startX, startY, e.Graphics.MeasureString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: ", txtFont1).Width,
                        e.Graphics.MeasureString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: ", txtFont1).Height)
            startX += rectF1.Width
            e.Graphics.DrawString(dtTable.Rows(0).Item("SchoolYear"), txtFont1, txtBrush, startX, startY)
            ' Math.Max keeps offset at the largest height measured so far. All heading lines share
            ' txtFont1, so in practice it is one line height.
            offset = Math.Max(offset, rectF1.Height)

            startY = startY + offset
            startX = e.MarginBounds.Left
            ' centerPoint centres the title across the full page width from PageBounds, not the
            ' margin box. The title is measured in the underlined font it is drawn with.
            Dim centerPoint As Single = (e.PageBounds.Width - e.Graphics.MeasureString("ΑΠΟΥΣΙΟΛΟΓΙΟ ΚΑΘΗΓΗΤΗ", txtFont2).Width) / 2
            e.Graphics.DrawString("ΑΠΟΥΣΙΟΛΟΓΙΟ ΚΑΘΗΓΗΤΗ", txtFont2, txtBrush, centerPoint, startY)

            ' This rectangle only feeds offset. Its height is the school name's height in
            ' txtFont1, so the next line starts one heading line below the title.
            rectF1 = New RectangleF(startX, startY, e.Graphics.MeasureString("ΑΠΟΥΣΙΟΛΟΓΙΟ ΚΑΘΗΓΗΤΗ", txtFont1).Width, e.Graphics.MeasureString(dtTable.Rows(0).Item("SchoolName"), txtFont1).Height)
            startX += rectF1.Width
            offset = Math.Max(offset, rectF1.Height)
            startY = startY + offset

            '*************** Διαδικασια που διαβαζει απο το table Teaches τον εκπαιδευτικο της βασης *******
            Dim TeacherPMP As String
            ' TeacherToPrint is the teacher's FullName, as the list shows it; the query finds the PMP.
            Dim TeachersQuery = From Teachers In mdCopyTablesToPublicVar.Teachers_
                                Where Teachers("FullName").ToString = TeacherToPrint
                                Select Teachers("PMP")

            ' If no teacher has this FullName, the method returns without drawing the rest and
            ' without setting HasMorePages, so the print job ends at this page.
            If TeachersQuery.Count = 0 Then
                Exit Sub
            Else
                ' When several teachers share the FullName, only the first PMP is used.
                TeacherPMP = CStr(TeachersQuery(0))
            End If

            '********************************************************************************************************
            Dim UsersQuery = From tblUsers In mdCopyTablesToPublicVar.tblUsers_
                             Where tblUsers("userPMP").ToString = TeacherPMP
                             Select userSpecialty = tblUsers("userSpecialty"), userFirstName = tblUsers("userFirstName"), userLastName = tblUsers("userLastName")

            ' As with the teacher lookup, a PMP with no tblUsers row ends the method and the print
            ' job here.
            If UsersQuery.Count = 0 Then
                Exit Sub
            End If

            ' dtTable is rebuilt for the user details. Name and specialty below come from its
            ' first row.
            dtTable = New DataTable()
            dtTable.Columns.Add("userSpecialty", Type.GetType("System.String"))
            dtTable.Columns.Add("userFirstName", Type.GetType("System.String"))
            dtTable.Columns.Add("userLastName", Type.GetType("System.String"))
            For Each item In UsersQuery
                Dim newRow = dtTable.NewRow()
                newRow("userSpecialty") = item.userSpecialty
                newRow("userFirstName") = item.userFirstName
                newRow("userLastName") = item.userLastName
                dtTable.Rows.Add(newRow)
            Next
            '*******************************************************************************************************************

            '*************** Διαδικασια που βρίσκει την ονομασία της ημερας της εβδομαδας στα Ελληνικά *************
            Dim info As New System.Globalization.CultureInfo("el-Gr", True)
            ' formatStr follows the machine's short date pattern.
            Dim formatStr As String = DateTimePicker1.Value.ToShortDateString
            Dim d As Date = DateTimePicker1.Value.Date
            ' Weekday with FirstDayOfWeek.Sunday returns 1 for Sunday up to 7 for Saturday, and
            ' DayNames starts at Sunday with index 0, hence the minus one. For a Monday, Weekday
            ' gives 2 and DayNames(1) is used. The date goes out through ToShortDateString and
            ' back through CDate, so both conversions follow the machine's culture.
            Dim WeekDayNum As Integer = Weekday(CDate(formatStr), FirstDayOfWeek.Sunday)
            Dim DayName As String = info.DateTimeFormat.DayNames(WeekDayNum - 1)
            '********************************************************************************************************
            startX = e.MarginBounds.Left
            ' The teacher line prints the label, then last name and first name from the first
            ' tblUsers match, starting right after the label's measured width.
            e.Graphics.DrawString("ΟΝΟΜΑ ΚΑΘΗΓΗΤΗ: ", txtFont1, txtBrush, startX, startY)
            rectF1 = New RectangleF(startX, startY, e.Graphics.MeasureString("ΟΝΟΜΑ ΚΑΘΗΓΗΤΗ: ", txtFont1).Width,
                        e.Graphics.MeasureString("ΟΝΟΜΑ ΚΑΘΗΓΗΤΗ: ", txtFont1).Height)
            startX += rectF1.Width
            ' offset is updated with the label height only. The name is assumed to share the same
            ' line height.
            e.Graphics.DrawString(dtTable.Rows(0).Item("userLastName") & " " & dtTable.Rows(0).Item("userFirstName"), txtFont1, txtBrush, startX, startY)
            offset = Math.Max(offset, rectF1.Height)

            ' The day label is placed so it ends 100 units before the right margin, while the day
            ' name is right-aligned to the margin itself. This leaves the value a 100-unit slot on
            ' the same line as the teacher's name.
            rectF1 = New RectangleF(startX, startY, e.Graphics.MeasureString("ΗΜΕΡΑ: ", txtFont1).Width,
                        e.Graphics.MeasureString("ΗΜΕΡΑ: ", txtFont1).Height)
            Dim coordX As Integer = e.MarginBounds.Right - 100 - rectF1.Width
            e.Graphics.DrawString("ΗΜΕΡΑ: ", txtFont1, txtBrush, coordX, startY)
            rectF1 = New RectangleF(startX, startY, e.Graphics.MeasureString(DayName, txtFont1).Width,
                        e.Graphics.MeasureString(DayName, txtFont1).Height)
            startX = e.MarginBounds.Right - rectF1.Width
            e.Graphics.DrawString(DayName, txtFont1, txtBrush, startX, startY)
            offset = Math.Max(offset, rectF1.Height)

            startY = startY + offset
            startX = e.MarginBounds.Left
            e.Graphics.DrawString("ΕΙΔΙΚΟΤΗΤΑ: ", txtFont1, txtBrush, startX, startY)
            rectF1 = New RectangleF(startX, startY, e.Graphics.MeasureString("ΕΙΔΙΚΟΤΗΤΑ: ", txtFont1).Width,
                        e.Graphics.MeasureString("ΕΙΔΙΚΟΤΗΤΑ: ", txtFont1).Height)
            startX += rectF1.Width
            e.Graphics.DrawString(dtTable.Rows(0).Item("userSpecialty"), txtFont1, txtBrush, startX, startY)
            offset = Math.Max(offset, rectF1.Height)

            ' The date line repeats the day layout: label ending 100 units short of the right
            ' margin, and formatStr right-aligned to the margin.
            rectF1 = New RectangleF(startX, startY, e.Graphics.MeasureString("ΗΜΕΡΟΜΗΝΙΑ: ", txtFont1).Width,
                        e.Graphics.MeasureString("ΗΜΕΡΟΜΗΝΙΑ: ", txtFont1).Height)
            coordX = e.MarginBounds.Right - 100 - rectF1.Width
            e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ: ", txtFont1, txtBrush, coordX, startY)
            rectF1 = New RectangleF(startX, startY, e.Graphics.MeasureString(formatStr, txtFont1).Width,
                        e.Graphics.MeasureString(formatStr, txtFont1).Height)
            startX = e.MarginBounds.Right - rectF1.Width
            e.Graphics.DrawString(formatStr, txtFont1, txtBrush, startX, startY)
            offset = Math.Max(offset, rectF1.Height)

            startY = startY + offset
            startX = e.MarginBounds.Left

            ' One StringFormat serves every cell. LineLimit lays out only whole lines that fit the
            ' rectangle, and EllipsisCharacter trims text that overflows. Alignment is switched to
            ' Near for some cells and set back to Center afterwards, so later cells depend on that
            ' reset.
            Dim stringFormat As New StringFormat(StringFormatFlags.LineLimit)
            stringFormat.LineAlignment = StringAlignment.Center
            stringFormat.Alignment = StringAlignment.Center
            stringFormat.Trimming = StringTrimming.EllipsisCharacter

            Dim TmhmaIncrease As Integer = 0
            Dim strINCSQL As String = "SELECT TmhmaIncrease FROM Settings"
            ' TmhmaIncrease is read from the Settings table through RunSqlAccessR. A DBNull value
            ' leaves it at 0, which gives the default column widths.
            Dim dsINC As Object = MyModule.RunSqlAccessR(strINCSQL, -10, 0)

            If IsDBNull(dsINC.Rows(0).Item("TmhmaIncrease")) = False Then
                TmhmaIncrease = CInt(dsINC.Rows(0).Item("TmhmaIncrease"))
            End If

            ' Columns run left to right from the left margin: period 37, section and subject 80,
            ' absentees 262, class 60 plus TmhmaIncrease, remarks 75, material 125, signature 80.
            ' EpitheoritisX equals ApontesMX, so the absentee column holds a 40-wide AM part
            ' followed by the name part. With TmhmaIncrease at 0, the class column starts 379
            ' units right of the margin and the table is 719 wide.
            Dim PerX As Integer = e.MarginBounds.Left
            Dim PerWidth As Integer = 37
            Dim SindaskX As Integer = PerX + PerWidth
            Dim SindaskWidth As Integer = 80
            Dim ApontesMX As Integer = SindaskX + SindaskWidth
            Dim ApontesMWidth As Integer = 262
            Dim EpitheoritisX As Integer = SindaskX + SindaskWidth
            Dim EpitheoritisWidth As Integer = 40

            Dim ApousesX As Integer = EpitheoritisX + EpitheoritisWidth
            ' The name part loses what the class column gains. An increase of 20 narrows it from
            ' 222 to 202, widens the class column to 80 and the table to 739, while the absentee
            ' box stays 262.
            Dim ApousesWidth As Integer = ApontesMWidth - EpitheoritisWidth - TmhmaIncrease

            Dim TmhmaX As Integer = ApontesMX + ApontesMWidth
            Dim TmhmaWidth As Integer = 60 + TmhmaIncrease
            ' PerConX and PerConWidth place the class header text inside the class cell. With an
            ' increase of 0, the text box starts 15 units in and is 30 wide. With 20, it starts 20
            ' in and is CInt(60 / 2) = 30 wide.
            Dim PerConX As Integer = CInt(TmhmaX + TmhmaWidth / 4)
            Dim PerConWidth As Integer = CInt((TmhmaWidth - TmhmaIncrease) / 2)

            Dim TmParatirX As Integer = TmhmaX + TmhmaWidth
            Dim TmParatirWidth As Integer = 75
            Dim DidaxMX As Integer = TmParatirX + TmParatirWidth
            Dim DidaxMWidth As Integer = 125
            Dim YpogX As Integer = DidaxMX + DidaxMWidth
            Dim YpogWidth As Integer = 80

            Dim TableX As Integer = PerX
            Dim TableWidth As Integer = PerWidth + SindaskWidth + ApontesMWidth + TmhmaWidth + TmParatirWidth +
                                                                      DidaxMWidth + YpogWidth
            ' Every header cell is 100 units high: a border is drawn first, then the label,
            ' centred and wrapped inside the same rectangle.
            rectF1 = New RectangleF(PerX, startY, PerWidth, 100)
            e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
            e.Graphics.DrawString("Περ", txtFont1, Brushes.Black, rectF1, stringFormat)
            startX += rectF1.Width

            rectF1 = New RectangleF(SindaskX, startY, SindaskWidth, 100)
            e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
            e.Graphics.DrawString("Μάθημα Τμήμα ή Συνδιδα-σκαλία", txtFont1, Brushes.Black, rectF1, stringFormat)
            startX += rectF1.Width

            rectF1 = New RectangleF(ApontesMX, startY, ApontesMWidth, 100)
            e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
            e.Graphics.DrawString("Απόντες Μαθητές/τριες", txtFont1, Brushes.Black, rectF1, stringFormat)
            startX += rectF1.Width

            rectF1 = New RectangleF(TmhmaX, startY, TmhmaWidth, 100)
            e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
            ' The class label is drawn in the narrower PerConX box rather than the whole cell,
            ' while the border uses the full cell width.
            rectF1 = New RectangleF(PerConX, startY, PerConWidth, 100)
            e.Graphics.DrawString("ΤΜΗΜΑ", txtFont1, Brushes.Black, rectF1, stringFormat)
            startX += rectF1.Width

            rectF1 = New RectangleF(TmParatirX, startY, TmParatirWidth, 100)
            e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
            e.Graphics.DrawString("Παρατη-ρήσεις", txtFont1, Brushes.Black, rectF1, stringFormat)
            startX += rectF1.Width

            rectF1 = New RectangleF(DidaxMX, startY, DidaxMWidth, 100)
            e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
            e.Graphics.DrawString("Διδαχθείσα Ύλη", txtFont1, Brushes.Black, rectF1, stringFormat)
            startX += rectF1.Width

            rectF1 = New RectangleF(YpogX, startY, YpogWidth, 100)
            e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
            e.Graphics.DrawString("Υπογρ.", txtFont1, Brushes.Black, rectF1, stringFormat)
            ' After the header row, startY drops by the 100-unit cell height.
            startY += rectF1.Height
            startX = e.MarginBounds.Left

            ' A rectangle two units high across the full TableWidth draws a thick rule under the
            ' header. The same rule is drawn under every period band.
            rectF1 = New RectangleF(TableX, startY, TableWidth, 2)
            e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
            startY += rectF1.Height
            startX = e.MarginBounds.Left

            '*************** Διαδικασία που διαβαζει από το table TaughtMaterial αν υπάρχουν εγγραφές για τον εκπαιδευτικό***
            '*************** η ύλη που διδάχτηκε στη συγκεκριμένη ημερομηνία
            Dim MaterialDataRow() As DataRow
            Dim dtTaughtMaterial As DataTable

            ' Taught-material rows are matched by the date as text in yyyy/MM/dd form and by the
            ' teacher's FullName. The copy into dtTaughtMaterial lets each period's material be
            ' picked later with a Period filter.
            MaterialDataRow = mdCopyTablesToPublicVar.TaughtMaterial_.Select("Dte = '" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' AND Teacher = '" & TeacherToPrint & "'")
            dtTaughtMaterial = New DataTable
            dtTaughtMaterial.Columns.Add("ID", Type.GetType("System.Int32"))
            dtTaughtMaterial.Columns.Add("Dte", Type.GetType("System.DateTime"))
            dtTaughtMaterial.Columns.Add("Period", Type.GetType("System.Int32"))
            dtTaughtMaterial.Columns.Add("Content", Type.GetType("System.String"))
            dtTaughtMaterial.Columns.Add("Teacher", Type.GetType("System.String"))
            dtTaughtMaterial.Columns.Add("Subject", Type.GetType("System.String"))
            dtTaughtMaterial.Columns.Add("TmSynd", Type.GetType("System.String"))

            For Each dr In MaterialDataRow
                Dim newRow = dtTaughtMaterial.NewRow()
                newRow("ID") = dr("ID")
                newRow("Dte") = dr("Dte")
                newRow("Period") = dr("Period")
                newRow("Content") = dr("Content")
                newRow("Teacher") = dr("Teacher")
                newRow("Subject") = dr("Subject")
                newRow("TmSynd") = dr("TmSynd")
                dtTaughtMaterial.Rows.Add(newRow)
            Next dr
            '*************** Τέλος ******************************************************************************************

            '*************** Διαβάζει από το table Absence τους απόντες μαθητές για την συγκεκριμένη ημερομηνία
            '*************** και από το table Students τα στοιχεία των απόντων μαθητών
            Dim StudentsAbsence As DataTable
            ' The absences TeacherToPrint entered on the chosen date, ordered by last name.
            Dim studentsQuery = From Absence In mdCopyTablesToPublicVar.Absence_
                                Join Students In mdCopyTablesToPublicVar.Students_
                                On Absence("StudentID") Equals Students("StudentID")
                                Where Absence("Teacher").ToString = TeacherToPrint _
                                    And Absence("AbDate") = DateTimePicker1.Value.ToString("yyyy/MM/dd")
                                Order By Students("LastName")
                                Select StudentID = Absence("StudentID"), TmSynd = Absence("TmSynd"), Subject = Absence("Subject"),
                                       AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"), [Class] = Students("Class"),
                                       AbDate = Absence("AbDate"), Period = Absence("Period"), Delay = Absence("Delay"),
                                       GoneToActivity = Absence("GoneToActivity"), Uniform = Absence("Uniform"), Disturb = Absence("Disturb")

            ' StudentsAbsence keeps Period and Delay as strings and the three flags as Booleans.
            ' The filters below, such as Period=3 or Delay=0, run against these columns. The
            ' collapse step edits and removes rows of this table in place, so what is printed
            ' later reflects those edits.
            StudentsAbsence = New DataTable()
            StudentsAbsence.Columns.Add("StudentID", Type.GetType("System.Int32"))
            StudentsAbsence.Columns.Add("TmSynd", Type.GetType("System.String"))
            StudentsAbsence.Columns.Add("Subject", Type.GetType("System.String"))
            StudentsAbsence.Columns.Add("AM", Type.GetType("System.String"))
            StudentsAbsence.Columns.Add("LastName", Type.GetType("System.String"))
            StudentsAbsence.Columns.Add("FirstName", Type.GetType("System.String"))
            StudentsAbsence.Columns.Add("Class", Type.GetType("System.String"))
            StudentsAbsence.Columns.Add("AbDate", Type.GetType("System.String"))
            StudentsAbsence.Columns.Add("Period", Type.GetType("System.String"))
            StudentsAbsence.Columns.Add("Delay", Type.GetType("System.String"))
            StudentsAbsence.Columns.Add("GoneToActivity", Type.GetType("System.Boolean"))
            StudentsAbsence.Columns.Add("Uniform", Type.GetType("System.Boolean"))
            StudentsAbsence.Columns.Add("Disturb", Type.GetType("System.Boolean"))
            For Each kvp In studentsQuery
                Dim newRow = StudentsAbsence.NewRow()
                newRow("StudentID") = kvp.StudentID
                newRow("TmSynd") = kvp.TmSynd
                newRow("Subject") = kvp.Subject
                newRow("AM") = kvp.AM
                newRow("LastName") = kvp.LastName
                newRow("FirstName") = kvp.FirstName
                newRow("Class") = kvp.Class
                newRow("AbDate") = kvp.AbDate
                newRow("Period") = kvp.Period
                newRow("Delay") = kvp.Delay
                newRow("GoneToActivity") = kvp.GoneToActivity
                newRow("Uniform") = kvp.Uniform
                newRow("Disturb") = kvp.Disturb
                StudentsAbsence.Rows.Add(newRow)
            Next kvp
            '*************** Τέλος ******************************************************************************************
            '*************** Βρίσκει αν για συγκεκριμένη διδακτική ώρα ο εκπαιδευτικός προέβη σε πολλαπλή μαθητική απουσία
            '*************** Αν βρεθεί πολλαπλή απουσία ενημερώνει το ήδη υπάρχον πίνακα απουσιών με όλους τους απόντες
            '*************** στην συγκεκριμένη διδακτική ώρα.
            Dim TableOfMeanEntrance As Integer()
            ' Both arrays are indexed by period number from 1 to NoOfPer, and element 0 is not
            ' used. TableOfTotalStudents holds a period's counted absences. TableOfMeanEntrance
            ' holds its roster size, or 0 when nothing was counted.
            Dim TableOfTotalStudents As Integer()
            Dim StudentsMeanEntrance As Integer
            Dim ApotelesmaMt As Integer

            ReDim TableOfTotalStudents(NoOfPer)
            ReDim TableOfMeanEntrance(NoOfPer)

            ' Each period is tested on its own for collapsing, before any line counts are worked
            ' out, because a collapse changes how many rows the period has.
            For ntots = 1 To NoOfPer
                ' numbers is how many distinct sections (TmSynd) appear among this period's rows.
                ' A collapse is allowed only when there is at most one.
                Dim numbers As Integer = (From row In StudentsAbsence
                                          Where row("Period").ToString = CStr(ntots)
                                          Select row.Field(Of String)("TmSynd")
                                          Distinct).Count()

                Dim Disturb_forthiDayAbsentTableRows() As DataRow
                Dim sqlDisturb_fortiDayAbsentTable As String
                Dim Disturb_forthiDayAbsentTable As Boolean
                Disturb_forthiDayAbsentTable = False
                ' Any row in this period marked Uniform, Disturb or GoneToActivity blocks the
                ' collapse, so those marked rows keep their own lines.
                sqlDisturb_fortiDayAbsentTable = "Period=" & ntots & " AND (Uniform OR Disturb OR GoneToActivity)"
                Disturb_forthiDayAbsentTableRows = StudentsAbsence.Select(sqlDisturb_fortiDayAbsentTable)
                If Disturb_forthiDayAbsentTableRows.Count > 0 Then
                    Disturb_forthiDayAbsentTable = True
                End If

                Dim MoreAbsentsTableRows() As DataRow
                Dim sqlMoreAbsentsTable As String
                ' Counted absences leave out AM_Kanenas placeholder rows and rows with a non-zero
                ' Delay. The array holds references into StudentsAbsence, so changing these rows
                ' changes the printed sheet.
                sqlMoreAbsentsTable = "Period=" & ntots & " AND AM<>'" & MyModule.AM_Kanenas & "' AND Delay=0"
                MoreAbsentsTableRows = StudentsAbsence.Select(sqlMoreAbsentsTable)
                TableOfTotalStudents(ntots) = MoreAbsentsTableRows.Count()

                ' Roster of the period's section (its absences' TmSynd): the students of that class
                ' and those who chose it.
                Dim Class2Print As String = (From row In StudentsAbsence Where row("Period").ToString = CStr(ntots) Select row.Field(Of String)("TmSynd")).FirstOrDefault()
                Dim entraceStudentaQuery = From Students In mdCopyTablesToPublicVar.Students_
                                           Where Students("Class").ToString = Class2Print
                                           Select AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"), [Class] = Students("Class")
                Dim entraceStudentaOsoiImeras = From Students In mdCopyTablesToPublicVar.Students_
                                                Join StudentChoice In mdCopyTablesToPublicVar.StudentChoices_
                                                On Students("StudentID") Equals StudentChoice("StudentID")
                                                Where StudentChoice("Choice").ToString = Class2Print
                                                Select AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"), [Class] = Students("Class")

                ' The roster is the union of the section's class members and the students whose
                ' StudentChoices_ entry names it. Its Count is the roster size used for the
                ' thresholds.
                Dim entraceStudents = entraceStudentaQuery.Union(entraceStudentaOsoiImeras)

                If MoreAbsentsTableRows.Count > 0 Then TableOfMeanEntrance(ntots) = entraceStudents.Count Else TableOfMeanEntrance(ntots) = 0

                Dim rosterTotal As Integer
                rosterTotal = TableOfTotalStudents(ntots)
                StudentsMeanEntrance = TableOfMeanEntrance(ntots)
                ' ApotelesmaMt is the roster size minus the counted absences, which is the number
                ' present by this count.
                ApotelesmaMt = StudentsMeanEntrance - rosterTotal
                ' mesosomericos is 4/7 of the roster rounded by CInt, and ypoloipo is the rest.
                ' For a roster of 21 they are 12 and 9; for 25 they are 14 and 11. When rounding
                ' makes them equal, as with a roster of 2 (1 and 1), one is moved to
                ' mesosomericos, giving 2 and 0.
                Dim mesosomericos As Integer = CInt(4 / 7 * StudentsMeanEntrance)
                Dim ypoloipo As Integer = StudentsMeanEntrance - mesosomericos

                If mesosomericos = ypoloipo Then
                    mesosomericos = mesosomericos + 1
                    ypoloipo = StudentsMeanEntrance - mesosomericos
                End If

                If StudentsMeanEntrance > 0 Then
                    ' Collapses only when at least mesosomericos are absent and at most ypoloipo
                    ' are not. Because mesosomericos > ypoloipo, passing both tests means rosterTotal is
                    ' more than half the roster. The period must also have a single section, no
                    ' flagged rows, and a first counted absence of this period whose subject isn't Γυμναστική.
                    If (rosterTotal >= mesosomericos) And (ApotelesmaMt <= ypoloipo) _
                      And Not MoreAbsentsTableRows(0).Item("Subject").ToString.Contains("Γυμναστική") And (numbers <= 1) _
                      And (Disturb_forthiDayAbsentTable = False) Then

                        ' MorePercTable starts as a copy of the roster. Removing every student who
                        ' has an absence row in this period leaves the students shown as present.
                        ' Example: a roster of 20 with 15 counted absences gives thresholds 11 and
                        ' 9. Since 15 ≥ 11 and 5 ≤ 9, the period collapses, and the table ends
                        ' with 5 students when every absentee is on the roster.
                        Dim MorePercTable As New DataTable
                        MorePercTable.Columns.Add("AM", Type.GetType("System.String"))
                        MorePercTable.Columns.Add("LastName", Type.GetType("System.String"))
                        MorePercTable.Columns.Add("FirstName", Type.GetType("System.String"))
                        MorePercTable.Columns.Add("Class", Type.GetType("System.String"))
                        For Each item In entraceStudents
                            Dim newRow = MorePercTable.NewRow()
                            newRow("AM") = item.AM
                            newRow("LastName") = item.LastName
                            newRow("FirstName") = item.FirstName
                            newRow("Class") = item.Class
                            MorePercTable.Rows.Add(newRow)
                        Next
                        ' absentRosterRows grows one slot per match. The matches are collected
                        ' first and removed afterwards, because removing from MorePercTable.Rows
                        ' inside a For Each over it would break the enumeration.
                        Dim absentRosterRows() As DataRow = Nothing
                        For Each rowMorePerc As DataRow In MorePercTable.Rows
                            For Each rowAbsent As DataRow In StudentsAbsence.Rows
                                ' A roster row is matched by AM against every absence row of this
                                ' period, so a student with two such rows is collected twice.
                                If rowMorePerc("AM") = rowAbsent("AM") And rowAbsent("Period") = ntots Then
                                    If IsNothing(absentRosterRows) Then
                                        ReDim Preserve absentRosterRows(0)
                                    Else
                                        ReDim Preserve absentRosterRows(absentRosterRows.Count)
                                    End If
                                    absentRosterRows(absentRosterRows.Count - 1) = rowMorePerc
                                End If
                            Next
                        Next
                        If absentRosterRows IsNot Nothing Then
                            For Each row In absentRosterRows
                                ' The Select by AM is a check that a row with this AM is still in
                                ' MorePercTable before Remove is called on the collected row
                                ' object.
                                Dim sqlMorePercTest As String = "AM='" & row.Item("AM") & "'"
                                Dim TableMorePercTestRows() As DataRow
                                TableMorePercTestRows = MorePercTable.Select(sqlMorePercTest)
                                If TableMorePercTestRows.Length > 0 Then MorePercTable.Rows.Remove(row)
                            Next
                        End If

                        ' The counted absence rows are reused rather than new rows being added.
                        ' Row 0 becomes a heading line, rows 1 to N take the N present students,
                        ' and any rows beyond that are removed from StudentsAbsence. In the
                        ' example, 15 rows become one heading, 5 names and 9 removals, so the
                        ' period prints 6 lines.
                        Dim k As Integer
                        k = 0
                        While k < MoreAbsentsTableRows.Count()
                            If k = 0 Then
                                ' The heading row gets AM_Kanenas, so later code moves it to the
                                ' front of its period, prints its AM blank and keeps it out of the
                                ' counted-absence filter. Its text, containing ΑΠΟΝΤΕΣ ΟΛΟΙ,
                                ' selects txtFont3 when drawn.
                                MoreAbsentsTableRows(k)("AM") = CStr(MyModule.AM_Kanenas)

                                ' The longer heading text is chosen only when at least one student
                                ' remains in MorePercTable to be listed under it.
                                If MorePercTable.Rows.Count > 0 Then
                                    MoreAbsentsTableRows(k)("LastName") = "ΑΠΟΝΤΕΣ ΟΛΟΙ ΕΚΤΟΣ ΑΠΟ:"
                                Else
                                    MoreAbsentsTableRows(k)("LastName") = "ΑΠΟΝΤΕΣ ΟΛΟΙ"
                                End If
                                MoreAbsentsTableRows(k)("FirstName") = ""
                                MoreAbsentsTableRows(k)("Class") = ""
                                MoreAbsentsTableRows(k)("Delay") = 0
                                MoreAbsentsTableRows(k)("GoneToActivity") = False
                            Else
                                ' MorePercTable.Rows.Count < k means every present student already
                                ' has a row, so this surplus absence row is deleted. The Select
                                ' only checks that a row with its AM is still in StudentsAbsence.
                                If MorePercTable.Rows.Count < k Then
                                    Dim sqlMorePercTest As String = "AM='" & MoreAbsentsTableRows(k)("AM") & "'"
                                    Dim TableMorePercTestRows() As DataRow
                                    TableMorePercTestRows = StudentsAbsence.Select(sqlMorePercTest)
                                    If TableMorePercTestRows.Length > 0 Then StudentsAbsence.Rows.Remove(MoreAbsentsTableRows(k))
                                Else
                                    ' Row k shows present student k - 1. It keeps the absence's
                                    ' Period, TmSynd and Subject, so it stays in the same band and
                                    ' section.
                                    MoreAbsentsTableRows(k)("AM") = MorePercTable.Rows(k - 1)("AM")
                                    MoreAbsentsTableRows(k)("LastName") = MorePercTable.Rows(k - 1)("LastName")
                                    MoreAbsentsTableRows(k)("FirstName") = MorePercTable.Rows(k - 1)("FirstName")
                                    MoreAbsentsTableRows(k)("Class") = MorePercTable.Rows(k - 1)("Class")
                                    MoreAbsentsTableRows(k)("Delay") = 0
                                    MoreAbsentsTableRows(k)("GoneToActivity") = False
                                End If
                            End If
                            k = k + 1
                        End While
                    End If
                End If

            Next ntots

            '*************** Ανάλογα με το πλήθος των απόντων ορίζει τις γραμμές κάθε διδακτικής ώρας
            '*************** στον πίνακα TableOfPunctuationSize, το ύψος γραμμής και το μέγεθος γραμματοσειράς
            Dim TableOfPunctuationSize As Integer()
            Dim LineHeight As Integer
            ' TableOfPunctuationSize(n) is the number of grid lines reserved for period n. The
            ' default comes from the total row count after collapsing: more rows means more lines
            ' per period at a smaller line height and font. Up to 42 rows gives 7 lines per period
            ' when NoOfPer is 7 (6 otherwise) at 16 units and 10 pt. Over 56 rows gives 10 (or 9)
            ' lines at 11 units and 8 pt. The 43–49 and 50–56 bands use the same settings.
            ReDim TableOfPunctuationSize(NoOfPer)
            ' The bold heading font is disposed here and txtFont1 is replaced by a regular one
            ' chosen below. DisposeAll later releases whichever instance txtFont1 holds at that
            ' point.
            txtFont1.Dispose()
            If StudentsAbsence.Rows.Count <= 42 Then
                For PersPr = 1 To NoOfPer
                    If NoOfPer = 7 Then
                        TableOfPunctuationSize(PersPr) = 7
                    Else
                        TableOfPunctuationSize(PersPr) = 6
                    End If
                Next PersPr
                LineHeight = 16
                txtFont1 = New Font(textFontName, 10, FontStyle.Regular)
            ElseIf StudentsAbsence.Rows.Count <= 49 Then
                For PersPr = 1 To NoOfPer
                    If NoOfPer = 7 Then
                        TableOfPunctuationSize(PersPr) = 8
                    Else
                        TableOfPunctuationSize(PersPr) = 7
                    End If
                Next PersPr
                LineHeight = 13
                txtFont1 = New Font(textFontName, 9, FontStyle.Regular)
            ElseIf StudentsAbsence.Rows.Count <= 56 Then
                For PersPr = 1 To NoOfPer
                    If NoOfPer = 7 Then
                        TableOfPunctuationSize(PersPr) = 8
                    Else
                        TableOfPunctuationSize(PersPr) = 7
                    End If
                Next PersPr
                LineHeight = 13
                txtFont1 = New Font(textFontName, 9, FontStyle.Regular)
            ElseIf StudentsAbsence.Rows.Count <= 63 Then
                For PersPr = 1 To NoOfPer
                    If NoOfPer = 7 Then
                        TableOfPunctuationSize(PersPr) = 10
                    Else
                        TableOfPunctuationSize(PersPr) = 9
                    End If
                Next PersPr
                LineHeight = 11
                txtFont1 = New Font(textFontName, 8, FontStyle.Regular)
            Else
                For PersPr = 1 To NoOfPer
                    If NoOfPer = 7 Then
                        TableOfPunctuationSize(PersPr) = 10
                    Else
                        TableOfPunctuationSize(PersPr) = 9
                    End If
                Next PersPr
                LineHeight = 11
                txtFont1 = New Font(textFontName, 8, FontStyle.Regular)
            End If

            Dim TableBiggestOfPer As Integer()
            Dim counter As Integer
            Dim BiggestOfPer As String
            Dim StudentBigOfPer() As DataRow
            ReDim TableBiggestOfPer(NoOfPer)
            ' TableBiggestOfPer(n) is the row count of period n after collapsing, including any
            ' heading row and marked rows.
            For counter = 1 To NoOfPer
                BiggestOfPer = "Period=" & counter
                StudentBigOfPer = StudentsAbsence.Select(BiggestOfPer)
                TableBiggestOfPer(counter) = StudentBigOfPer.Count
            Next counter

            '*************** Επαναϋπολογίζει το μήκος των διδακτικών ωρών ώστε να υπάρχει αναλογικότητα
            '*************** ανάμεσα τους αφού κάποιες ώρες πρεπει να είναι γεμάτες και αντίστοιχα μικρότερες για να χωρέσουν
            Dim ExtraLines As Integer
            ' Any period with more rows than its default grows to its row count, and ExtraLines
            ' adds up the lines gained, so the same number can be taken back from other periods.
            ExtraLines = 0
            For perIndex = 1 To NoOfPer
                If TableBiggestOfPer(perIndex) > TableOfPunctuationSize(perIndex) Then
                    ExtraLines = ExtraLines + (TableBiggestOfPer(perIndex) - TableOfPunctuationSize(perIndex))
                    TableOfPunctuationSize(perIndex) = TableBiggestOfPer(perIndex)
                End If
            Next perIndex
            Dim PrevExtraLines As Integer
            PrevExtraLines = 0
            ' Each pass takes one line from every period that has more lines than rows and more
            ' than one line, until ExtraLines is back to 0 or a pass takes nothing. Example with
            ' seven periods of 7 lines: period 2 has 10 rows and grows to 10 (ExtraLines 3).
            ' Periods 1, 3 and 4 then drop to 6 if they each hold fewer than 7 rows, restoring the
            ' 49-line total. No period drops below its own row count.
            Do Until ExtraLines = PrevExtraLines
                PrevExtraLines = ExtraLines
                For perIndex = 1 To NoOfPer
                    If TableBiggestOfPer(perIndex) < TableOfPunctuationSize(perIndex) Then
                        If TableOfPunctuationSize(perIndex) > 1 Then
                            ExtraLines = ExtraLines - 1
                            TableOfPunctuationSize(perIndex) -= 1
                        End If
                        If ExtraLines = 0 Then Exit Do
                    End If
                Next perIndex
            Loop

            ' On a continuation page, the heading block and table header are drawn again, and the
            ' bands resume at the period that did not fit before.
            For ntots = StartPeriod To NoOfPer
                Dim TotalPerAbsents As Integer
                Dim PerAbsentRows() As DataRow
                Dim sqlPerAbsent As String

                ' TotalPerAbsents starts at the reserved line count and counts down as lines are
                ' drawn. Because reserved lines are at least the row count, whatever is left after
                ' the students becomes filler lines.
                TotalPerAbsents = TableOfPunctuationSize(ntots)
                sqlPerAbsent = "Period=" & ntots
                PerAbsentRows = StudentsAbsence.Select(sqlPerAbsent)
                ' If the first row is not an AM_Kanenas row, any AM_Kanenas row found is swapped
                ' into position 0, with r tracking its index, so a collapsed period's heading line
                ' comes first.
                If PerAbsentRows.Count > 1 Then
                    Dim r As Integer = 0
                    For Each row In PerAbsentRows
                        If row("AM") = MyModule.AM_Kanenas And PerAbsentRows(0)("AM") <> MyModule.AM_Kanenas Then
                            Dim First As DataRow
                            First = PerAbsentRows(0)
                            PerAbsentRows(0) = row
                            PerAbsentRows(r) = First
                        End If
                        r = r + 1
                    Next row

                End If

                ' This exchange sort orders the period's rows by TmSynd so each section's rows sit
                ' together. A collapsed period has a single section, so no swap moves its heading
                ' row.
                If PerAbsentRows.Count > 1 Then
                    For i As Integer = 0 To PerAbsentRows.Count - 1 - 1
                        For j As Integer = i + 1 To PerAbsentRows.Count - 1
                            If PerAbsentRows(i)("TmSynd") > PerAbsentRows(j)("TmSynd") Then
                                Dim row As DataRow = PerAbsentRows(i)
                                PerAbsentRows(i) = PerAbsentRows(j)
                                PerAbsentRows(j) = row
                            End If
                        Next
                    Next

                End If

                If PerAbsentRows.Count > 1 Then
                    ' Starting at 1 keeps position 0, the heading row when there is one, in place.
                    ' Rows are swapped by LastName only within the same TmSynd, which the previous
                    ' sort made contiguous.
                    For i As Integer = 1 To PerAbsentRows.Count - 1 - 1
                        For j As Integer = i + 1 To PerAbsentRows.Count - 1
                            If PerAbsentRows(i)("LastName") > PerAbsentRows(j)("LastName") And PerAbsentRows(i)("TmSynd") = PerAbsentRows(j)("TmSynd") Then
                                Dim row As DataRow = PerAbsentRows(i)
                                PerAbsentRows(i) = PerAbsentRows(j)
                                PerAbsentRows(j) = row
                            End If
                        Next
                    Next

                End If

                Dim PerTaughtMaterialRows() As DataRow
                ' Only the first material row found for the period is printed, in the material
                ' cell.
                PerTaughtMaterialRows = dtTaughtMaterial.Select(sqlPerAbsent)

                ' The whole band must fit above MarginBounds.Bottom. Otherwise this period becomes
                ' StartPeriod, the fonts are released and another page is requested for the same
                ' teacher, since LastRecID is left unchanged. Example: at startY 900, a band of 7
                ' lines at 16 units needs 112, so a bottom margin of 1000 forces a new page.
                If startY + (TotalPerAbsents * LineHeight) > e.MarginBounds.Bottom Then
                    e.HasMorePages = True
                    StartPeriod = ntots
                    DisposeAll(txtFont1, txtFont2, txtFont3, stringFormat)
                    Exit Sub
                End If

                ' The period number cell spans the full band height, which is the reserved lines
                ' times LineHeight.
                rectF1 = New RectangleF(PerX, startY, PerWidth, TotalPerAbsents * LineHeight)
                e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
                e.Graphics.DrawString(ntots, txtFont1, Brushes.Black, rectF1, stringFormat)

                Dim PerNum As Integer = ntots
                ' This is the list of distinct sections in this period, in TmSynd order, used to
                ' split the section cell.
                Dim numbers = From row In StudentsAbsence
                              Where row("Period").ToString = CStr(PerNum)
                              Order By row("TmSynd")
                              Select row.Field(Of String)("TmSynd")
                              Distinct

                ' With several sections, the cell is split into stacked boxes, one per section,
                ' each as many lines high as that section has rows. startY is restored afterwards
                ' so the next columns start at the top of the band.
                If numbers.Count() > 1 Then
                    Dim g As Integer = 1
                    Dim f As Integer = 0
                    Dim y_new = startY
                    For Each NUM In numbers
                        Dim sqlAbsentsForTmSynd As String
                        sqlAbsentsForTmSynd = "TmSynd='" & NUM & "' AND Period=" & PerNum
                        Dim AbsentsForSinds() As DataRow
                        AbsentsForSinds = StudentsAbsence.Select(sqlAbsentsForTmSynd)
                        Dim TotalPerAbsentsOfSinds As Integer
                        TotalPerAbsentsOfSinds = AbsentsForSinds.Count
                        ' The last box takes whatever is left of the band, TotalPerAbsents - f.
                        ' For a 7-line band whose sections have 2 and 3 rows, the boxes are 2 and
                        ' 5 lines high.
                        If g = numbers.Count() Then TotalPerAbsentsOfSinds = TotalPerAbsents - f
                        rectF1 = New RectangleF(SindaskX, startY, SindaskWidth, TotalPerAbsentsOfSinds * LineHeight)
                        e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
                        e.Graphics.DrawString(If(AbsentsForSinds.Count > 0, AbsentsForSinds(0)("TmSynd") & vbCrLf & AbsentsForSinds(0)("Subject"), ""), txtFont1, Brushes.Black, rectF1, stringFormat)
                        startY += rectF1.Height
                        g = g + 1
                        f = f + TotalPerAbsentsOfSinds
                    Next NUM
                    startY = y_new
                Else
                    ' With a single section, one box shows the first row's section and subject, or
                    ' stays blank when the period has no rows.
                    rectF1 = New RectangleF(SindaskX, startY, SindaskWidth, TotalPerAbsents * LineHeight)
                    e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
                    e.Graphics.DrawString(If(PerAbsentRows.Count > 0, PerAbsentRows(0)("TmSynd") & vbCrLf & PerAbsentRows(0)("Subject"), ""), txtFont1, Brushes.Black, rectF1, stringFormat)

                End If

                stringFormat.Alignment = StringAlignment.Near
                ' Material is drawn left-aligned in a box spanning the band. Center alignment is
                ' restored before the signature box.
                rectF1 = New RectangleF(DidaxMX, startY, DidaxMWidth, TotalPerAbsents * LineHeight)
                e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
                e.Graphics.DrawString(If(PerTaughtMaterialRows.Count > 0, PerTaughtMaterialRows(0)("Content"), ""), txtFont1, Brushes.Black, rectF1, stringFormat)

                '*****************  Κουτάκι για την υπογραφή του εκπαιδευτικού
                stringFormat.Alignment = StringAlignment.Center
                rectF1 = New RectangleF(YpogX, startY, YpogWidth, TotalPerAbsents * LineHeight)
                e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
                ' The signature box only needs its border; the empty string draws nothing.
                e.Graphics.DrawString("", txtFont1, Brushes.Black, rectF1, stringFormat)

                '******************* Ξεκινάμε να εμφανίζουμε τους απόντες μαθητές.
                For Each rowStud In PerAbsentRows
                    '**** Αρχικά εμφανίζουμε την περιοχή για τα στοιχεία του απόντα
                    rectF1 = New RectangleF(ApontesMX, startY, ApontesMWidth, LineHeight)
                    ' Each absentee line gets one bordered box across the whole absentee column.
                    ' The AM and the name are drawn inside it without borders of their own.
                    e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
                    '************ Βήμα 1ο περιοχή για το ΑΜ ****************
                    rectF1 = New RectangleF(EpitheoritisX, startY, EpitheoritisWidth, LineHeight)
                    ' An AM no longer than AM_Length prints as it is, except AM_Kanenas, which
                    ' prints blank. A longer AM prints only its last AM_Length characters.
                    e.Graphics.DrawString(If(rowStud("AM").ToString.Length <= MyModule.AM_Length, If(rowStud("AM") = MyModule.AM_Kanenas, "", rowStud("AM")), Microsoft.VisualBasic.Right(CStr(rowStud("AM")), MyModule.AM_Length)), txtFont1, Brushes.Black, rectF1, stringFormat)

                    ' Rows without any of the three marks print last name and first name. Marked
                    ' rows take the other branch and print struck through.
                    If Not rowStud("GoneToActivity") And Not rowStud("Uniform") And Not rowStud("Disturb") Then
                        '************ Βήμα 2ο περιοχή για το Επώνυμο και το ΄Ονομα ****************
                        rectF1 = New RectangleF(ApousesX, startY, ApousesWidth, LineHeight)
                        stringFormat.Alignment = StringAlignment.Near
                        ' A non-zero InStr result means the collapsed-period heading line, which
                        ' is drawn in the bold txtFont3.
                        If InStr(rowStud("LastName"), "ΑΠΟΝΤΕΣ ΟΛΟΙ") Then
                            e.Graphics.DrawString(rowStud("LastName") & " " & rowStud("FirstName"), txtFont3, Brushes.Black, rectF1, stringFormat)
                        Else
                            e.Graphics.DrawString(rowStud("LastName") & " " & rowStud("FirstName"), txtFont1, Brushes.Black, rectF1, stringFormat)
                        End If
                        '************ Τέλος Βήμα 2ο ************************************************************************************
                    Else
                        ' The suffix is overwritten in mark order, so when several marks are set,
                        ' Disturb wins over Uniform and Uniform over GoneToActivity. Only the last
                        ' name is printed for marked rows.
                        Dim stringword As String = " (ΒΛ. ΔΡΑΣΤ.)"
                        If rowStud("GoneToActivity") Then
                            stringword = " (ΒΛ. ΔΡΑΣΤ.)"
                        End If
                        If rowStud("Uniform") Then
                            stringword = " (ΣΤΟΛΗ.)"
                        End If
                        If rowStud("Disturb") Then
                            stringword = " (ΕΝΟΧΛΗΣΗ)"
                        End If
                        ' txtFont1 is replaced by a struck-out copy of the same size and then by a
                        ' regular one again, disposing the font it replaces each time. This leaves
                        ' a single live font in txtFont1 for DisposeAll to release.
                        Dim prevFont As Font = txtFont1
                        txtFont1 = New Font(textFontName, prevFont.Size, FontStyle.Strikeout)
                        prevFont.Dispose()
                        rectF1 = New RectangleF(ApousesX, startY, ApousesWidth, LineHeight)
                        stringFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(rowStud("LastName") & stringword, txtFont1, Brushes.Black, rectF1, stringFormat)
                        prevFont = txtFont1
                        txtFont1 = New Font(textFontName, prevFont.Size, FontStyle.Regular)
                        prevFont.Dispose()

                    End If
                    stringFormat.Alignment = StringAlignment.Center
                    '************ Βήμα 3ο περιοχή για την τάξη ****************
                    rectF1 = New RectangleF(TmhmaX, startY, TmhmaWidth, LineHeight)
                    e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
                    Dim FirstClass As String
                    FirstClass = ""
                    ' When the AM is longer than AM_Length, the class printed comes from the
                    ' Students_ row with this StudentID. An empty result falls back to the row's
                    ' own Class.
                    If rowStud("AM").ToString.Length > MyModule.AM_Length Then
                        Dim TmhmaMathitwnQuery = From Students In mdCopyTablesToPublicVar.Students_
                                                 Where Students("StudentID").ToString = CStr(rowStud("StudentID"))
                                                 Select Students("Class")

                        FirstClass = CStr(TmhmaMathitwnQuery(0))
                    End If
                    e.Graphics.DrawString(If(FirstClass <> "", FirstClass, rowStud("Class")), txtFont1, Brushes.Black, rectF1, stringFormat)

                    '************ Βήμα 4ο περιοχή για τις παρατηρήσεις ****************
                    stringFormat.Alignment = StringAlignment.Near
                    rectF1 = New RectangleF(TmParatirX, startY, TmParatirWidth, LineHeight)
                    e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
                    '*** Αν υπάρχει καθυστέρηση εμφανίζει αυτή
                    e.Graphics.DrawString(If(rowStud("Delay") = 0, "", "Καθ.:" & rowStud("Delay")), txtFont1, Brushes.Black, rectF1, stringFormat)

                    stringFormat.Alignment = StringAlignment.Center
                    ' Each student line moves startY down one LineHeight and uses up one of the
                    ' band's reserved lines.
                    startY += rectF1.Height

                    '*************** Τέλος ***********************************************************************
                    TotalPerAbsents = TotalPerAbsents - 1
                Next rowStud
                '*************** Συμπληρώνει με γραμμές ώστε οι γραμμές να φτάσουν το ύψος της ώρας στο συγκεκριμένο αριθμό
                '*************** γραμμών.
                While TotalPerAbsents > 0
                    '**** Αρχικά εμφανίζουμε την περιοχή για τα στοιχεία του απόντα
                    rectF1 = New RectangleF(ApontesMX, startY, ApontesMWidth, LineHeight)
                    ' Filler lines draw only the absentee, class and remarks boxes, because the
                    ' period, section, material and signature cells were already drawn at full
                    ' band height.
                    e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)

                    '************ Βήμα 3ο περιοχή για την τάξη ****************
                    rectF1 = New RectangleF(TmhmaX, startY, TmhmaWidth, LineHeight)
                    e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
                    e.Graphics.DrawString("", txtFont1, Brushes.Black, rectF1, stringFormat)

                    '************ Βήμα 4ο περιοχή για τις παρατηρήσεις ****************
                    rectF1 = New RectangleF(TmParatirX, startY, TmParatirWidth, LineHeight)
                    e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
                    e.Graphics.DrawString("", txtFont1, Brushes.Black, rectF1, stringFormat)
                    startY += rectF1.Height

                    TotalPerAbsents = TotalPerAbsents - 1
                End While

                startX = e.MarginBounds.Left
                ' A two-unit rule across the table closes the band. startY then moves past it to
                ' the next period.
                rectF1 = New RectangleF(TableX, startY, TableWidth, 2)
                e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
                startY += rectF1.Height
            Next ntots

            ' The teacher is finished, so the fonts are released and StartPeriod goes back to 1
            ' for the next teacher.
            DisposeAll(txtFont1, txtFont2, txtFont3, stringFormat)
            StartPeriod = 1
            ' If teachers remain, LastRecID moves on and another page is requested. For the last
            ' teacher, HasMorePages stays False and the job ends.
            If LastRecID < Teachers2Print.Length - 1 Then
                LastRecID += 1
                StartPeriod = 1
                e.HasMorePages = True
                Exit For
            End If
        Next TeacherIndex

    End Sub

End Class
