' Builds and draws one printed page of a teacher's daily absence sheet for the date chosen in
' DateTimePicker1. The page has a header with school, teacher, weekday, date and specialty, then a
' ruled table with one block of rows per teaching period. Data flows from tables held outside this
' method (settings, users, taught material, absences, students, student choices) into local typed
' DataTables through LINQ queries and DataTable.Select, and is then reshaped in memory: a period
' where most of the class is absent is rewritten as a short "all absent except" list, and a row
' budget is worked out for every period. The table loop starts at StartPeriod; when a period block
' would cross the bottom margin, it stores that period in StartPeriod and sets HasMorePages, so
' the next PrintPage call rebuilds everything, redraws the header and resumes there. Rows of
' Students_N_Absence are edited and removed during the run, so the reshaping steps must come
' before the budget and drawing steps.
Partial Public Class FrmAbsence
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects Settings_ to yield at least one row and tblUsers_ to hold a row for
    ''' My.Settings.xGUID, since both are read at index 0. A missing school name only shows a
    ''' message box and leaves the page empty with HasMorePages false. Everything from the header
    ''' down is recomputed on each call, so the only value this method writes for later calls is
    ''' StartPeriod.
    ''' </summary>
    Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'Calculate left margin, set font, calculate top margin.
        Dim LeftMargin As Single = e.MarginBounds.Left

        ' PageFont, MyFont and MyStyle feed PrintFont, the 12-point bold font for the header
        ' lines. PrintFont is later replaced by a smaller regular font chosen from the row count,
        ' so the header and the table use different sizes.
        Dim PageFont As Integer = 12
        Dim MyFont As String = "Arial"
        Dim MyStyle As FontStyle = FontStyle.Bold
        Dim MyStyle1 As FontStyle = FontStyle.Bold Or _
            FontStyle.Underline
        Dim TopMargin As Single = e.MarginBounds.Top
        Dim PrintFont As Font = New Font(MyFont, PageFont, MyStyle)
        Dim PrintFontU As Font = New Font(MyFont, PageFont, MyStyle1)
        ' PrintFontB (10-point bold) is drawn only for a name cell whose LastName contains
        ' "ΑΠΟΝΤΕΣ ΟΛΟΙ", and PrintFontU only for the centered title.
        Dim PrintFontB As Font = New Font(MyFont, 10, FontStyle.Bold)
        Dim PrintFont8 As Font = New Font(MyFont, 8, MyStyle)
        Dim MyBrush As Brush = Brushes.Black
        ' MyBounds holds the measured size of the text just drawn. Its Width advances LeftMargin
        ' to place the next piece on the same line, and its Height feeds intAvailableHeight.
        Dim MyBounds As RectangleF

        'SchoolName and SchoolYear

        'Print SchoolName and SchoolYear
        Dim SettingsT As DataTable
        ' intAvailableHeight starts at 0 and is only ever raised with Math.Max, never reset. Each
        ' header line therefore advances TopMargin by the tallest text measured so far, not just
        ' by its own height.
        Dim intAvailableHeight As Single

        ' Projects each settings row to its SchoolName and SchoolYear and copies them into
        ' SettingsT, whose String columns give later code a typed table to index; only row 0 is
        ' used afterwards.
        Dim queryData = From Settings In Settings_ _
                        Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

        SettingsT = New DataTable
        SettingsT.Columns.Add("SchoolName", System.Type.GetType("System.String"))
        SettingsT.Columns.Add("SchoolYear", System.Type.GetType("System.String"))

        For Each Settings In queryData
            Dim newRow As DataRow = SettingsT.NewRow
            newRow.Item("SchoolName") = Settings.SchoolName
            newRow.Item("SchoolYear") = Settings.SchoolYear
            SettingsT.Rows.Add(newRow)
        Next

        ' Only a null SchoolName stops printing here; SchoolYear is printed as found. In this
        ' branch nothing is drawn and HasMorePages is left false, so the print job ends after this
        ' page.
        If IsDBNull(SettingsT.Rows(0).Item("SchoolName")) Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & _
                    "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, _
                    "Όνομα Σχολείου και Σχολική χρονιά")
        Else

            e.Graphics.DrawString(SettingsT.Rows(0).Item("SchoolName"), PrintFont, MyBrush, LeftMargin, TopMargin)
            MyBounds = New RectangleF(LeftMargin, TopMargin, _
                  e.Graphics.MeasureString(SettingsT.Rows(0).Item("SchoolName"), PrintFont).Width, _
                  e.Graphics.MeasureString(SettingsT.Rows(0).Item("SchoolName"), PrintFont).Height)
            LeftMargin += MyBounds.Width
            intAvailableHeight = Math.Max(intAvailableHeight, MyBounds.Height)
            TopMargin += intAvailableHeight
            LeftMargin = e.MarginBounds.Left
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: ", PrintFont, MyBrush, LeftMargin, TopMargin)
            MyBounds = New RectangleF(LeftMargin, TopMargin, _
                                    e.Graphics.MeasureString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: ", PrintFont).Width, _
                                    e.Graphics.MeasureString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: ", PrintFont).Height)
            LeftMargin += MyBounds.Width
            e.Graphics.DrawString(SettingsT.Rows(0).Item("SchoolYear"), PrintFont, MyBrush, LeftMargin, TopMargin)

            intAvailableHeight = Math.Max(intAvailableHeight, MyBounds.Height)
            TopMargin += intAvailableHeight
            LeftMargin = e.MarginBounds.Left

            'Υφος 8 - Make title centered
            Dim stringContent As Single = (e.PageBounds.Width - e.Graphics.MeasureString("ΑΠΟΥΣΙΟΛΟΓΙΟ ΚΑΘΗΓΗΤΗ", PrintFontU).Width) / _
                    2
            ' The title is centered on the whole page width (PageBounds), not on the margin area:
            ' its x is half of page width minus text width, so an 850-wide page and a 250-wide
            ' title put it at x = 300. The underlined bold font is used for both the measurement
            ' and the drawing, so the centering matches what is printed.
            e.Graphics.DrawString("ΑΠΟΥΣΙΟΛΟΓΙΟ ΚΑΘΗΓΗΤΗ", PrintFontU, MyBrush, stringContent, TopMargin)
            ' These bounds only feed the line advance. The height is measured from the school name
            ' in PrintFont, and the running maximum already holds at least that height, so the
            ' step below the title equals the earlier line steps.
            MyBounds = New RectangleF(LeftMargin, TopMargin, _
                                    e.Graphics.MeasureString("ΑΠΟΥΣΙΟΛΟΓΙΟ ΚΑΘΗΓΗΤΗ", PrintFont).Width, _
                                    e.Graphics.MeasureString(SettingsT.Rows(0).Item("SchoolName"), PrintFont).Height)
            LeftMargin += MyBounds.Width
            intAvailableHeight = Math.Max(intAvailableHeight, MyBounds.Height)
            TopMargin += intAvailableHeight

            'Υφος 9
            'Print Teacher (Users)
            Dim Users As DataTable
            ' Picks the user row whose xGUID equals the stored xGUID setting and copies specialty,
            ' first name and last name into the Users table. Later code reads row 0 for the name
            ' and specialty lines.
            Dim queryData2 = From tblUsers In tblUsers_ Where tblUsers("xGUID") = My.Settings.xGUID _
                   Select userSpecialty = tblUsers("userSpecialty"), userFirstName = tblUsers("userFirstName"), userLastName = tblUsers("userLastName")

            Users = New DataTable
            Users.Columns.Add("userSpecialty", System.Type.GetType("System.String"))
            Users.Columns.Add("userFirstName", System.Type.GetType("System.String"))
            Users.Columns.Add("userLastName", System.Type.GetType("System.String"))

            For Each tblUsers In queryData2
                Dim newRow As DataRow = Users.NewRow
                newRow.Item("userSpecialty") = tblUsers.userSpecialty
                newRow.Item("userFirstName") = tblUsers.userFirstName
                newRow.Item("userLastName") = tblUsers.userLastName
                Users.Rows.Add(newRow)
            Next
            'Υφος 10
            Dim celinfo As New System.Globalization.CultureInfo("el-Gr", True)
            ' DateSelected is printed as the date text, formatted with the current culture's short
            ' date pattern, while the weekday name always comes from the el-Gr culture created
            ' above.
            Dim DateSelected As String = DateTimePicker1.Value.ToShortDateString
            ' The date is taken from the picker itself, whatever form the culture gives its short date string.
            Dim parsedDate As Date = DateTimePicker1.Value.Date
            ' Weekday counts from 1 for Sunday by default, and DayNames starts at index 0 with
            ' Sunday, so subtracting 1 aligns them: a Monday gives weekdayNo 2 and DayNames(1).
            Dim weekdayNo As Integer = Weekday(parsedDate)
            Dim dayName As String = celinfo.DateTimeFormat.DayNames(weekdayNo - 1)
            LeftMargin = e.MarginBounds.Left
            ' Teacher line: the label sits at the left margin, followed by "LastName FirstName"
            ' from Users row 0. The same line also carries the weekday at the right, so TopMargin
            ' is advanced only after both are drawn.
            e.Graphics.DrawString("ΟΝΟΜΑ ΚΑΘΗΓΗΤΗ: ", PrintFont, MyBrush, LeftMargin, TopMargin)
            MyBounds = New RectangleF(LeftMargin, TopMargin, _
                                    e.Graphics.MeasureString("ΟΝΟΜΑ ΚΑΘΗΓΗΤΗ: ", PrintFont).Width, _
                                    e.Graphics.MeasureString("ΟΝΟΜΑ ΚΑΘΗΓΗΤΗ: ", PrintFont).Height)
            LeftMargin += MyBounds.Width
            e.Graphics.DrawString(Users.Rows(0).Item("userLastName") & " " & Users.Rows(0).Item("userFirstName"), PrintFont, MyBrush, LeftMargin, TopMargin)
            intAvailableHeight = Math.Max(intAvailableHeight, MyBounds.Height)

            MyBounds = New RectangleF(LeftMargin, TopMargin, _
               e.Graphics.MeasureString("ΗΜΕΡΑ: ", PrintFont).Width, _
               e.Graphics.MeasureString("ΗΜΕΡΑ: ", PrintFont).Height)
            ' The "ΗΜΕΡΑ: " label is right-aligned to a point 100 units inside the right margin
            ' (right edge minus 100 minus label width). The day name below is right-aligned to the
            ' margin itself (right edge minus its own width), giving a fixed slot for the value.
            Dim Left As Integer = e.MarginBounds.Right - 100 - MyBounds.Width
            e.Graphics.DrawString("ΗΜΕΡΑ: ", PrintFont, MyBrush, Left, TopMargin)
            MyBounds = New RectangleF(LeftMargin, TopMargin, _
            e.Graphics.MeasureString(dayName, PrintFont).Width, _
                e.Graphics.MeasureString(dayName, PrintFont).Height)
            LeftMargin = e.MarginBounds.Right - MyBounds.Width
            e.Graphics.DrawString(dayName, PrintFont, MyBrush, LeftMargin, TopMargin)
            intAvailableHeight = Math.Max(intAvailableHeight, MyBounds.Height)
            TopMargin += intAvailableHeight

            'Υφος 11
            LeftMargin = e.MarginBounds.Left
            ' The specialty line mirrors the teacher line: specialty on the left, with the date
            ' label and DateSelected placed by the same right-edge arithmetic as the weekday, so
            ' the two right-hand values line up on their right edges.
            e.Graphics.DrawString("ΕΙΔΙΚΟΤΗΤΑ: ", PrintFont, MyBrush, LeftMargin, TopMargin)
            MyBounds = New RectangleF(LeftMargin, TopMargin, _
                                 e.Graphics.MeasureString("ΕΙΔΙΚΟΤΗΤΑ: ", PrintFont).Width, _
                                 e.Graphics.MeasureString("ΕΙΔΙΚΟΤΗΤΑ: ", PrintFont).Height)
            LeftMargin += MyBounds.Width
            e.Graphics.DrawString(Users.Rows(0).Item("userSpecialty"), PrintFont, MyBrush, LeftMargin, TopMargin)
            intAvailableHeight = Math.Max(intAvailableHeight, MyBounds.Height)

            MyBounds = New RectangleF(LeftMargin, TopMargin, _
               e.Graphics.MeasureString("ΗΜΕΡΟΜΗΝΙΑ: ", PrintFont).Width, _
               e.Graphics.MeasureString("ΗΜΕΡΟΜΗΝΙΑ: ", PrintFont).Height)
            Dim Left1 As Integer = e.MarginBounds.Right - 100 - MyBounds.Width
            e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ: ", PrintFont, MyBrush, Left1, TopMargin)
            MyBounds = New RectangleF(LeftMargin, TopMargin, _
            e.Graphics.MeasureString(DateSelected, PrintFont).Width, _
                e.Graphics.MeasureString(DateSelected, PrintFont).Height)
            LeftMargin = e.MarginBounds.Right - MyBounds.Width
            e.Graphics.DrawString(DateSelected, PrintFont, MyBrush, LeftMargin, TopMargin)
            intAvailableHeight = Math.Max(intAvailableHeight, MyBounds.Height)
            TopMargin += intAvailableHeight

            'System.Drawing.StringFormat      https://msdn.microsoft.com/en-us/library/system.drawing.stringformat(v=vs.110).aspx
            'System.Drawing.DrawRectangle     https://msdn.microsoft.com/en-us/library/f76taha8(v=vs.110).aspx
            'Header
            LeftMargin = e.MarginBounds.Left
            ' pathP is one StringFormat shared by every table cell. It starts centered both ways;
            ' with LineLimit only whole lines are drawn, and text that overflows a cell is trimmed
            ' with an ellipsis. Code below switches Alignment to Near for some cells and must set
            ' it back to Center afterwards, because the next cell inherits whatever was left.
            Dim pathP As New StringFormat(StringFormatFlags.LineLimit) With {.LineAlignment = StringAlignment.Center, _
                                                                             .Alignment = StringAlignment.Center, _
                                                                             .Trimming = StringTrimming.EllipsisCharacter}
            Dim myRect As New RectangleF
            ' j is the height of one table row. It is set only in the row-budget step, together
            ' with the table font, and every period block is NofRows times j tall.
            Dim j As Integer

            'Extra width of the ΤΜΗΜΑ column from the settings
            Dim TmhmaIncrease As Integer = 0
            ' TmhmaIncrease widens the ΤΜΗΜΑ column by the stored amount, and a null value keeps
            ' it at 0. The result of RunSqlAccessR is used as a table whose first row holds the
            ' setting.
            Dim strSQL As String = "SELECT TmhmaIncrease FROM Settings"
            Dim dsTmhma As Object = RunSqlAccessR(strSQL, -10, 0)
            If Not IsDBNull(dsTmhma.Rows(0).Item("TmhmaIncrease")) Then
                TmhmaIncrease = dsTmhma.Rows(0).Item("TmhmaIncrease")
            End If

            ' Column layout from the left margin L, with T = TmhmaIncrease: period 37 wide at L,
            ' course 80 at L+37, absent students 262 at L+117, the AM sub-cell 80 at L+117 inside
            ' it, names at L+197 with width 182-T, ΤΜΗΜΑ 60+T at L+379, remarks 75 at L+439+T,
            ' taught material 125 at L+514+T, signature 80 at L+639+T. LineWidth is 719+T, the
            ' full ruled width.
            Dim tmp1LeftMargin As Integer = e.MarginBounds.Left
            Dim constTM As Integer = 37
            Dim LeftLA As Integer = tmp1LeftMargin + constTM
            Dim constLA As Integer = 80
            Dim LeftAP As Integer = LeftLA + constLA
            Dim constAP As Integer = 262
            Dim LeftAM As Integer = LeftLA + constLA
            Dim constAM As Integer = 80
            Dim LeftName As Integer = LeftAM + constAM
            Dim NameWidth As Integer = constAP - constAM - TmhmaIncrease
            Dim LeftTmhma As Integer = LeftAP + constAP
            Dim constΤΜΗΜΑ As Integer = 60 + TmhmaIncrease ' ΚΥΚΛΩΜΑ
            ' The "ΤΜΗΜΑ" caption is placed in a narrower box inside its column: with T = 0 the
            ' box starts 15 units in (CInt of 60/4) and is 30 wide. TmhmaIncrease cancels out of
            ' the width, so the box stays 30 wide while its start shifts by T/4.
            Dim LeftTmhmaText As Integer = CInt(LeftTmhma + constΤΜΗΜΑ / 4)
            Dim constΤΜΗΜΑwidth As Integer = CInt((constΤΜΗΜΑ - TmhmaIncrease) / 2)
            Dim LeftParat As Integer = LeftTmhma + constΤΜΗΜΑ
            Dim constΠαρατήσεις As Integer = 75
            Dim LeftDidax As Integer = LeftParat + constΠαρατήσεις
            Dim constΔιδαχθείσα As Integer = 125
            Dim LeftYpogr As Integer = LeftDidax + constΔιδαχθείσα
            Dim constΥΠΟΓΡ As Integer = 80
            Dim tmp2LeftMargin As Integer = tmp1LeftMargin
            Dim LineWidth As Integer = constTM + constLA + constAP + constΤΜΗΜΑ + constΠαρατήσεις + constΔιδαχθείσα + constΥΠΟΓΡ

            'Draw Περ
            myRect = New RectangleF(tmp1LeftMargin, TopMargin, constTM, 100)
            ' Header row: every column gets a 100-tall bordered box with its caption centered in
            ' it. AM and name share the absent-students box, and the ΤΜΗΜΑ caption is drawn in the
            ' narrower box computed above.
            e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
            e.Graphics.DrawString("Περ", PrintFont, Brushes.Black, myRect, pathP)
            LeftMargin = LeftMargin + myRect.Width
            'Draw Μάθημα Τμήμα ή Συνδιδα-σκαλία
            myRect = New RectangleF(LeftLA, TopMargin, constLA, 100)
            e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
            e.Graphics.DrawString("Μάθημα Τμήμα ή Συνδιδα-σκαλία", PrintFont, Brushes.Black, myRect, pathP)
            LeftMargin = LeftMargin + myRect.Width
            'Draw Απόντες Μαθητές/τριες
            myRect = New RectangleF(LeftAP, TopMargin, constAP, 100)
            e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
            e.Graphics.DrawString("Απόντες Μαθητές/τριες", PrintFont, Brushes.Black, myRect, pathP)
            LeftMargin = LeftMargin + myRect.Width
            'Draw ΚΥΚΛΩΜΑ
            myRect = New RectangleF(LeftTmhma, TopMargin, constΤΜΗΜΑ, 100)
            e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)

            myRect = New RectangleF(LeftTmhmaText, TopMargin, _
                                    constΤΜΗΜΑwidth, 100)
            e.Graphics.DrawString("ΤΜΗΜΑ", PrintFont, Brushes.Black, myRect, pathP)
            LeftMargin = LeftMargin + myRect.Width
            'Draw Παρατήρησεις
            myRect = New RectangleF(LeftParat, TopMargin, constΠαρατήσεις, 100)
            e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
            e.Graphics.DrawString("Παρατη-ρήσεις", PrintFont, Brushes.Black, myRect, pathP)
            LeftMargin = LeftMargin + myRect.Width
            'Draw Διδαχθείσα Ύλη
            myRect = New RectangleF(LeftDidax, TopMargin, constΔιδαχθείσα, 100)
            e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
            e.Graphics.DrawString("Διδαχθείσα Ύλη", PrintFont, Brushes.Black, myRect, pathP)
            LeftMargin = LeftMargin + myRect.Width
            'Draw ΥΠΟΓΡ.
            myRect = New RectangleF(LeftYpogr, _
                                    TopMargin, constΥΠΟΓΡ, 100)
            e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
            e.Graphics.DrawString("Υπογρ.", PrintFont, Brushes.Black, myRect, pathP)
            TopMargin += myRect.Height

            'Draw bottom line
            LeftMargin = e.MarginBounds.Left
            ' A 2-unit high rectangle across LineWidth closes the header, and TopMargin moves past
            ' it so the first period block starts right below.
            myRect = New RectangleF(tmp2LeftMargin, TopMargin, LineWidth, 2)
            e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
            TopMargin += myRect.Height
            '************************************
            LeftMargin = e.MarginBounds.Left

            'Εισαγωγή στο πίνακα TaughtMaterialT μόνον αν υπάρχει δεδομένα στη TaughtMaterial_
            'Loading data from Access Table To Corresponding Memory Table 
            Dim CleandataTaughtMaterial_() As DataRow = TaughtMaterial_.Select("Dte = '" + DateTimePicker1.Value.ToString("yyyy/MM/dd") + "' AND Teacher = '" + Replace(TeacherName, "'", "''") + "'")
            ' Taught-material rows are filtered with a Select expression on the picker date,
            ' formatted yyyy/MM/dd, and on TeacherName with each single quote doubled so the name
            ' stays one string literal in the expression. The rows are copied into
            ' TaughtMaterialT, which is later filtered by period to fill the taught-material cell.
            Dim TaughtMaterialT As New DataTable
            TaughtMaterialT.Columns.Add("ID", System.Type.GetType("System.Int32"))
            TaughtMaterialT.Columns.Add("Dte", System.Type.GetType("System.DateTime"))
            TaughtMaterialT.Columns.Add("Period", System.Type.GetType("System.Int32"))
            TaughtMaterialT.Columns.Add("Content", System.Type.GetType("System.String"))
            TaughtMaterialT.Columns.Add("Teacher", System.Type.GetType("System.String"))
            TaughtMaterialT.Columns.Add("Subject", System.Type.GetType("System.String"))
            TaughtMaterialT.Columns.Add("TmSynd", System.Type.GetType("System.String"))

            For Each dse As DataRow In CleandataTaughtMaterial_
                Dim dsNewRow As DataRow = TaughtMaterialT.NewRow
                dsNewRow.Item("ID") = dse.Item("ID")
                dsNewRow.Item("Dte") = dse.Item("Dte")
                dsNewRow.Item("Period") = dse.Item("Period")
                dsNewRow.Item("Content") = dse.Item("Content")
                dsNewRow.Item("Teacher") = dse.Item("Teacher")
                dsNewRow.Item("Subject") = dse.Item("Subject")
                dsNewRow.Item("TmSynd") = dse.Item("TmSynd")
                TaughtMaterialT.Rows.Add(dsNewRow)
            Next

            '************************************

            Dim queryData3 = From Absence In Absence_ Join Students In Students_ _
                    On Absence("StudentID") Equals Students("StudentID") _
                    Where Absence("AbDate") = DateTimePicker1.Value.ToString("yyyy/MM/dd") _
                    And Absence("Teacher") = TeacherName Order By Students.Item("LastName") _
                    Select StudentID = Absence("StudentID"), TmSynd = Absence("TmSynd"), Subject = Absence("Subject"), _
                           AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"), [Class] = Students("Class"), _
                           AbDate = Absence("AbDate"), Period = Absence("Period"), Delay = Absence("Delay"), _
                           GoneToActivity = Absence("GoneToActivity"), Uniform = Absence("Uniform"), Disturb = Absence("Disturb")

            'Copy the absences of the day into a memory table
            Dim Students_N_Absence As New DataTable
            ' Students_N_Absence receives one row per absence on the selected date for
            ' TeacherName, joined to the student's AM, names and class, and ordered by last name.
            ' The following steps rewrite and delete rows of this table in place, and everything
            ' drawn later comes from it.
            Students_N_Absence.Columns.Add("StudentID", System.Type.GetType("System.Int32"))
            Students_N_Absence.Columns.Add("TmSynd", System.Type.GetType("System.String"))
            Students_N_Absence.Columns.Add("Subject", System.Type.GetType("System.String"))
            Students_N_Absence.Columns.Add("AM", System.Type.GetType("System.String"))
            Students_N_Absence.Columns.Add("LastName", System.Type.GetType("System.String"))
            Students_N_Absence.Columns.Add("FirstName", System.Type.GetType("System.String"))
            Students_N_Absence.Columns.Add("Class", System.Type.GetType("System.String"))
            Students_N_Absence.Columns.Add("AbDate", System.Type.GetType("System.String"))
            Students_N_Absence.Columns.Add("Period", System.Type.GetType("System.String"))
            Students_N_Absence.Columns.Add("Delay", System.Type.GetType("System.String"))
            Students_N_Absence.Columns.Add("GoneToActivity", System.Type.GetType("System.Boolean"))
            Students_N_Absence.Columns.Add("Uniform", System.Type.GetType("System.Boolean"))
            Students_N_Absence.Columns.Add("Disturb", System.Type.GetType("System.Boolean"))

            For Each rowAbsence In queryData3
                Dim newRow As DataRow = Students_N_Absence.NewRow
                newRow.Item("StudentID") = rowAbsence.StudentID
                newRow.Item("TmSynd") = rowAbsence.TmSynd
                newRow.Item("Subject") = rowAbsence.Subject
                newRow.Item("AM") = rowAbsence.AM
                newRow.Item("LastName") = rowAbsence.LastName
                newRow.Item("FirstName") = rowAbsence.FirstName
                newRow.Item("Class") = rowAbsence.[Class]
                newRow.Item("AbDate") = rowAbsence.AbDate
                newRow.Item("Period") = rowAbsence.Period
                newRow.Item("Delay") = rowAbsence.Delay
                newRow.Item("GoneToActivity") = rowAbsence.GoneToActivity
                newRow.Item("Uniform") = rowAbsence.Uniform
                newRow.Item("Disturb") = rowAbsence.Disturb
                Students_N_Absence.Rows.Add(newRow)
            Next

            '************************************

            'Define object from Datatable
            Dim intArray(NoOfPer) As Integer
            ' Per period, intArray holds the count of plain absences (not AM_Kanenas, Delay = 0),
            ' and intArray1 holds the roster size of the period's class, or 0 when there are no
            ' plain absences. Both arrays are sized NoOfPer+1 and used from index 1.
            Dim intArray1(NoOfPer) As Integer
            For int As Integer = 1 To NoOfPer
                Dim periodTmSynds = From row In Students_N_Absence _
                      Where row.Field(Of String)("TmSynd") IsNot Nothing And row("Period") = int _
                      Select TmSynd = row.Field(Of String)("TmSynd")
                Dim distinct = periodTmSynds.Distinct
                ' CountsynPer is the number of distinct non-null TmSynd values in this period;
                ' more than one means the period mixes groups and is not condensed.
                Dim CountsynPer As Integer = distinct.Count 'gym1.5 count
                Dim BL1 As Boolean = False
                ' BL1 becomes True when any absence in this period carries the Uniform, Disturb or
                ' GoneToActivity flag. Such a period is not condensed, so its flagged rows keep
                ' their own lines.
                Dim msg As String = "Period=" & int & " AND (Uniform OR Disturb OR GoneToActivity)"
                Dim foundRows1() As DataRow
                'Select data from Table
                foundRows1 = Students_N_Absence.Select(msg)
                If foundRows1.Count > 0 Then
                    BL1 = True
                End If

                Dim matchingrows1() As DataRow
                ' matchingrows1 holds the period's plain absences; rows already set to AM_Kanenas
                ' and late arrivals (Delay not 0) are excluded. These are the very rows of
                ' Students_N_Absence, so editing them below edits the table.
                Dim myString As String = ("Period=" & int & " AND AM<>" & AM_Kanenas & " AND Delay=0")
                matchingrows1 = Students_N_Absence.Select(myString)
                intArray(int) = matchingrows1.Count

                '11.4
                Dim classStudents = From Students In Students_ _
                             Where Students("Class").ToString = distinct.FirstOrDefault _
                             Select AM = Students("AM"),
                                    LastName = Students("LastName"),
                                    FirstName = Students("FirstName"),
                                    [Class] = Students("Class")
                ' The roster combines the students of the period's class (its one TmSynd) with
                ' the students whose choice is that TmSynd.
                Dim choiceStudents = From Students In Students_ Join StudentChoice In StudentChoices_ _
                             On Students("StudentID") Equals StudentChoice("StudentID") _
                             Where StudentChoice("Choice").ToString = distinct.FirstOrDefault _
                             Select AM = Students("AM"),
                                    LastName = Students("LastName"),
                                    FirstName = Students("FirstName"),
                                    [Class] = Students("Class")
                ' The roster is built from distinct.FirstOrDefault, the period's first TmSynd,
                ' matched against both the students' Class and their StudentChoice.
                Dim periodRoster = classStudents.Union(choiceStudents)
                'Union combines both lists without duplicates (similar to UNION in SQL)
                If matchingrows1.Count > 0 Then
                    intArray1(int) = periodRoster.Count 'Absence
                Else
                    intArray1(int) = 0 'All participate no absence
                End If

                ' x1 is the number absent, x2 the roster size and x3 the number present. a1 is the
                ' absent threshold: 0.5714285714285714 times x2, converted to Integer with
                ' rounding, and b1 is the rest. For example, x2 = 21 gives a1 = 12 and b1 = 9, and
                ' x2 = 7 gives 4 and 3.
                Dim x1 As Integer = intArray(int)
                Dim x2 As Integer = intArray1(int)
                Dim x3 As Integer = x2 - x1
                Dim a1 As Integer = 0.5714285714285714 * x2
                Dim b1 As Integer = x2 - a1
                ' When the split comes out even, the absent threshold is raised by one. For
                ' example, x2 = 2 gives a1 = 1 and b1 = 1, which becomes a1 = 2 and b1 = 0, so a
                ' two-student roster is condensed only if both students are absent.
                If a1 = b1 Then
                    a1 = a1 + 1
                    b1 = x2 - a1
                End If

                If x2 > 0 Then
                    ' Condensing needs all of these: at least a1 absent, at most b1 present, no
                    ' "Γυμναστική" in the Subject, at most one TmSynd in the period, and no
                    ' flagged rows. The Subject test reads row 0 of the whole table, the day's
                    ' first absence in last-name order.
                    If x1 >= a1 And x3 <= b1 And Not (Students_N_Absence.Rows(0).Item("Subject").ToString.Contains("Γυμναστική")) And CountsynPer <= 1 And BL1 = False Then

                        '30.3
                        Dim presentStudents As New DataTable
                        ' presentStudents is a working copy of the class roster. Rows are removed
                        ' from it, so periodRoster itself stays untouched.
                        presentStudents.Columns.Add("AM", System.Type.GetType("System.String"))
                        presentStudents.Columns.Add("LastName", System.Type.GetType("System.String"))
                        presentStudents.Columns.Add("FirstName", System.Type.GetType("System.String"))
                        presentStudents.Columns.Add("Class", System.Type.GetType("System.String"))

                        ' presentStudents gets one row per roster entry, with AM, names and class
                        ' as strings.
                        For Each dse In periodRoster
                            Dim dsNewRow As DataRow = presentStudents.NewRow
                            dsNewRow.Item("AM") = dse.AM
                            dsNewRow.Item("LastName") = dse.LastName
                            dsNewRow.Item("FirstName") = dse.FirstName
                            dsNewRow.Item("Class") = dse.[Class]
                            presentStudents.Rows.Add(dsNewRow)
                        Next

                        ' FoundRow1 collects the roster rows whose AM appears among this
                        ' period's absences. Removing those rows from presentStudents leaves only
                        ' the students who were present, and they are printed after "ΑΠΟΝΤΕΣ
                        ' ΟΛΟΙ ΕΚΤΟΣ ΑΠΟ:".
                        Dim FoundRow1() As DataRow = Nothing

                        ' Every roster row whose AM matches an absence in this period, late
                        ' arrivals included, is appended to FoundRow1, which grows by one element
                        ' with ReDim Preserve. A student with several rows in the period is
                        ' appended more than once.
                        For Each row1 As DataRow In presentStudents.Rows
                            For Each row2 As DataRow In Students_N_Absence.Rows
                                If row1("AM") = row2("AM") And _
                                   row2("Period") = int Then
                                    If IsNothing(FoundRow1) Then
                                        ReDim Preserve FoundRow1(0)
                                    Else
                                        ReDim Preserve FoundRow1(FoundRow1.Count)
                                    End If
                                    FoundRow1(FoundRow1.Count - 1) = row1
                                End If
                            Next
                        Next

                        ' Each collected row is removed from presentStudents only while a row with
                        ' its AM is still found there, so a repeated entry in FoundRow1 does not
                        ' try to remove a row that is already gone.
                        If FoundRow1 IsNot Nothing Then
                            For Each row11 As DataRow In FoundRow1
                                Dim foundRows As DataRow() = presentStudents.Select("AM='" & row11("AM") & "'")
                                If foundRows.Length > 0 Then
                                    presentStudents.Rows.Remove(row11)
                                End If
                            Next
                        End If


                        ' The period's plain absence rows are rewritten in place. Row 0
                        ' becomes the "ΑΠΟΝΤΕΣ ΟΛΟΙ" line with AM set to AM_Kanenas. Rows 1 to
                        ' presentStudents.Count take the present students, and any remaining rows
                        ' are removed from Students_N_Absence. Example: with a roster of 21,
                        ' 18 absent and 3 present, the period prints 4 rows instead of 18.
                        ' Late students are not in matchingrows1, so their rows keep their own
                        ' lines.
                        For k As Integer = 0 To matchingrows1.Count - 1 Step +1
                            'If data exist except the authorized teacher then presents all
                            'Include also cases that presensts till last row plus one to include those logged-in
                            If k = 0 Then
                                'Set by authorised teacher
                                'Current row is zero add logged-in
                                matchingrows1(k).Item("AM") = CStr(AM_Kanenas)
                                ' Row 0 keeps its StudentID, TmSynd, Subject and Period, so the
                                ' summary line still belongs to this period and course; only the
                                ' text fields change. The heading reads "ΑΠΟΝΤΕΣ ΟΛΟΙ" alone when
                                ' nobody was present.
                                If presentStudents.Rows.Count > 0 Then
                                    matchingrows1(k).Item("LastName") = "ΑΠΟΝΤΕΣ ΟΛΟΙ ΕΚΤΟΣ ΑΠΟ:"
                                Else
                                    matchingrows1(k).Item("LastName") = "ΑΠΟΝΤΕΣ ΟΛΟΙ"
                                End If
                                matchingrows1(k).Item("FirstName") = ""
                                matchingrows1(k).Item("Class") = ""
                                matchingrows1(k).Item("Delay") = 0
                                matchingrows1(k).Item("GoneToActivity") = False

                            ElseIf presentStudents.Rows.Count >= k Then 'Remember to reduce by one the authorised teacher

                                '12.3
                                'Set by authorised teacher
                                'Current row plus one is equal to absent students + authorized teacher
                                'Current row is less than absent students + authorised teacher
                                matchingrows1(k).Item("AM") = presentStudents.Rows(k - 1).Item("AM")
                                ' Row k takes present student k-1, because row 0 is the summary
                                ' line. Delay and GoneToActivity are cleared so the row prints as
                                ' a plain name.
                                matchingrows1(k).Item("LastName") = presentStudents.Rows(k - 1).Item("LastName") 'newrow 3
                                matchingrows1(k).Item("FirstName") = presentStudents.Rows(k - 1).Item("FirstName") 'newrow 4
                                matchingrows1(k).Item("Class") = presentStudents.Rows(k - 1).Item("Class")
                                matchingrows1(k).Item("Delay") = 0
                                matchingrows1(k).Item("GoneToActivity") = False
                            Else


                                ' Once the present students run out, the remaining rows are
                                ' deleted from Students_N_Absence, but only when a Select on the
                                ' row's AM still finds a row in the table.
                                Dim foundRows11() As DataRow
                                foundRows11 = Students_N_Absence.Select("AM='" & matchingrows1(k).Item("AM") & "'")
                                If foundRows11.Length > 0 Then
                                    Students_N_Absence.Rows.Remove(matchingrows1(k))
                                End If

                                '14.8
                            End If
                        Next
                    End If
                End If
            Next int

            ' The default rows per period and the row height depend on the total rows left. Up to
            ' 42 rows give 6 rows per period (7 when NoOfPer is 7), 16-unit rows and 10-point
            ' text. Up to 56 give 7 or 8 rows, 13 units and 9 point. Above that, 9 or 10 rows, 11
            ' units and 8 point. For example, 45 rows with NoOfPer = 7 give 8 rows of 13 units,
            ' 104 units per period.
            Dim intArray2(NoOfPer) As Integer
            If Students_N_Absence.Rows.Count <= 42 Then
                For y = 1 To NoOfPer
                    If NoOfPer = 7 Then
                        intArray2(y) = 7
                    Else
                        intArray2(y) = 6
                    End If
                Next y
                j = 16
                PrintFont = New Font(MyFont, 10, FontStyle.Regular)
            ElseIf Students_N_Absence.Rows.Count <= 49 Then
                For y = 1 To NoOfPer
                    If NoOfPer = 7 Then
                        intArray2(y) = 8
                    Else
                        intArray2(y) = 7
                    End If
                Next y
                j = 13
                PrintFont = New Font(MyFont, 9, FontStyle.Regular)
            ElseIf Students_N_Absence.Rows.Count <= 56 Then
                For y = 1 To NoOfPer
                    If NoOfPer = 7 Then
                        intArray2(y) = 8
                    Else
                        intArray2(y) = 7
                    End If
                Next y
                j = 13
                PrintFont = New Font(MyFont, 9, FontStyle.Regular)
            ElseIf Students_N_Absence.Rows.Count <= 63 Then
                For y = 1 To NoOfPer
                    If NoOfPer = 7 Then
                        intArray2(y) = 10
                    Else
                        intArray2(y) = 9
                    End If
                Next y
                j = 11
                PrintFont = New Font(MyFont, 8, FontStyle.Regular)
            Else
                For y = 1 To NoOfPer
                    If NoOfPer = 7 Then
                        intArray2(y) = 10
                    Else
                        intArray2(y) = 9
                    End If
                Next y
                j = 11
                PrintFont = New Font(MyFont, 8, FontStyle.Regular)
            End If


            'Step 12.2.
            'Calculate rows for Period
            Dim intArray4(NoOfPer) As Integer

            ' intArray4 holds the number of rows each period actually has after condensing, of
            ' whatever kind.
            For i12 As Integer = 1 To NoOfPer
                Dim MatchRows2() As DataRow
                Dim myString1 As String = "Period=" & i12
                MatchRows2 = Students_N_Absence.Select(myString1)
                intArray4(i12) = MatchRows2.Count
            Next i12

            ' Any period with more rows than its default budget is enlarged to fit them, and S1
            ' totals the extra rows taken. Budgets never end below the actual row count, so the
            ' padding loop in the drawing step never starts from a negative count.
            Dim S1 As Integer = 0
            For i13 As Integer = 1 To NoOfPer
                If intArray4(i13) > intArray2(i13) Then
                    S1 = S1 + (intArray4(i13) - intArray2(i13))
                    intArray2(i13) = intArray4(i13)
                End If
            Next i13

            ' The extra rows are then given back one per pass from periods with spare budget
            ' (actual below budget, budget above 1), until S1 reaches 0 or a full pass frees
            ' nothing (S1 equals S2). Example: six periods budgeted 6 each with actual counts 10,
            ' 2, 3, 0, 6, 4. Period 1 grows to 10 (S1 = 4), then periods 2, 3, 4 and 6 each drop
            ' to 5, giving 10, 5, 5, 5, 6, 5, the same 36 rows as before.
            Dim S2 As Integer = 0
            While S1 <> S2
                S2 = S1
                For i15 As Integer = 1 To NoOfPer
                    If intArray4(i15) < intArray2(i15) Then
                        If intArray2(i15) > 1 Then
                            S1 = S1 - 1
                            intArray2(i15) -= 1
                        End If
                        If S1 = 0 Then
                            Exit While
                        End If
                    End If
                Next i15
            End While

            'Select only those excised Each Time by Sorting LastName Ascending Period
            '********************* Print table ************************
            For j2 As Integer = StartPeriod To NoOfPer
                ' Drawing starts at StartPeriod, so a continued page resumes with the period that
                ' did not fit before. NofRows is that period's budget and counts down as rows are
                ' drawn.
                Dim SQLstring As String = "Period=" & j2
                Dim NofRows As Integer = intArray2(j2)

                'Copy Datatable Students_N_Absence To Datatable Students_N_Absence_X from Print rows
                'Loading data from Access Table To Corresponding Memory Table 
                Dim strStudents_N_Absence_P() As DataRow 'New Datatable
                'Select data from Table to Select()
                strStudents_N_Absence_P = Students_N_Absence.Select(SQLstring) 'New

                'If row is logged-in then move to be first
                Dim p1 As Integer = 0
                ' The AM_Kanenas row is swapped into index 0 of the period's array. p1 tracks the
                ' position of the current element, so the swap exchanges that element with
                ' whatever sat at index 0.
                Dim rowCell As DataRow
                If strStudents_N_Absence_P.Count > 1 Then
                    For Each rowCell In strStudents_N_Absence_P
                        If rowCell.Item("AM") = AM_Kanenas And _
                               strStudents_N_Absence_P(0).Item("AM") <> AM_Kanenas Then
                            Dim temp As DataRow = strStudents_N_Absence_P(0)
                            strStudents_N_Absence_P(0) = rowCell
                            strStudents_N_Absence_P(p1) = temp
                        End If
                        p1 += +1
                    Next
                End If

                'ADD ORDER BY TmSynd ASC
                If strStudents_N_Absence_P.Count > 1 Then
                    ' Rows are ordered by TmSynd with an exchange sort that swaps only on a
                    ' strictly greater value. When every row of the period has the same TmSynd,
                    ' nothing moves and the summary row stays first.
                    For p2 As Integer = 0 To (strStudents_N_Absence_P.Count() - 1 - 1)
                        For p3 As Integer = p2 + 1 To (strStudents_N_Absence_P.Count() - 1)

                            If strStudents_N_Absence_P(p2).Item("TmSynd") > strStudents_N_Absence_P(p3).Item("TmSynd") Then
                                Dim temp As DataRow = strStudents_N_Absence_P(p2)
                                strStudents_N_Absence_P(p2) = strStudents_N_Absence_P(p3)
                                strStudents_N_Absence_P(p3) = temp
                            End If

                        Next
                    Next p2
                End If


                'ADD ORDER BY LASTNAME ASC
                'Sorting Students Ascending by Student.LastName
                '1 Sort
                If strStudents_N_Absence_P.Count > 1 Then
                    ' The last-name sort starts at index 1, so row 0 never moves. It swaps only
                    ' rows with equal TmSynd, which keeps the TmSynd grouping from the pass above;
                    ' within one TmSynd, surnames C, A, B end as A, B, C.
                    For p2 As Integer = 1 To (strStudents_N_Absence_P.Count() - 1 - 1)
                        For p3 As Integer = p2 + 1 To (strStudents_N_Absence_P.Count() - 1)

                            If strStudents_N_Absence_P(p2).Item("LastName") > strStudents_N_Absence_P(p3).Item("LastName") And _
                                    strStudents_N_Absence_P(p2).Item("TmSynd") = strStudents_N_Absence_P(p3).Item("TmSynd") Then
                                Dim temp As DataRow = strStudents_N_Absence_P(p2)
                                strStudents_N_Absence_P(p2) = strStudents_N_Absence_P(p3)
                                strStudents_N_Absence_P(p3) = temp
                            End If

                        Next
                    Next p2
                End If


                '11.5
                'Select data from Table to Select()
                'Print Table
                'Select data from Table to Select() End

                Dim SelectedData1() As DataRow
                ' SelectedData1 holds the taught-material rows of this period; only the first
                ' one's Content is printed.
                SelectedData1 = TaughtMaterialT.Select(SQLstring) 'New

                ' Page-break test: the whole block, NofRows times j, must end above the bottom
                ' margin; for example, 8 rows of 13 units need 104 units. If it does not fit, the
                ' period is saved in StartPeriod, HasMorePages requests another page, and the loop
                ' stops before drawing any part of the block.
                If TopMargin + (NofRows * j) > e.MarginBounds.Bottom Then
                    e.HasMorePages = True
                    StartPeriod = j2
                    Exit For
                End If

                'Writing and adding a rectangle in every loop
                myRect = New RectangleF(tmp1LeftMargin, TopMargin, constTM, NofRows * j)
                ' The period cell spans the whole block and shows the period number j2.
                e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
                e.Graphics.DrawString(j2, PrintFont, Brushes.Black, myRect, pathP)

                'Print each
                'Define Variable
                Dim row1 As Integer = j2
                'Select only for the row(Period) that is painted
                Dim queries3 = From row In Students_N_Absence Where row("Period") = row1 Order By row("TmSynd") _
                               Select row.Field(Of String)("TmSynd")
                ' queries3 yields the period's TmSynd values in ascending order, and Distinct
                ' keeps that order. This matches the TmSynd order the rows were sorted into above,
                ' so each course cell sits beside its own students.
                Dim distinct = queries3.Distinct

                If distinct.Count > 1 Then
                    '2.5
                    'Print TmSynd , Subject more than once
                    Dim x As Integer = 1
                    ' With several TmSynd values, the course column is split into stacked cells,
                    ' one per value, each as tall as that value's row count. The last cell takes
                    ' whatever budget remains, so the stack fills the block; a budget of 8 with 3
                    ' rows of one TmSynd and 2 of another gives cells of 3 and 5 rows.
                    Dim TotalRows As Integer = 0
                    Dim run As Single = TopMargin
                    For Each i As String In distinct
                        Dim msg As String = "TmSynd='" + i + "' AND Period=" & row1
                        Dim rows() As DataRow = Students_N_Absence.Select(msg)
                        Dim NofRows8 As Integer = rows.Count
                        ''***************************
                        If x = distinct.Count Then
                            NofRows8 = NofRows - TotalRows
                        End If
                        ''***************************
                        myRect = New RectangleF(LeftLA, TopMargin, constLA, NofRows8 * j)
                        e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
                        'Print TmSynd & and Subject
                        e.Graphics.DrawString(If(rows.Count > 0, (rows(0).Item("TmSynd") & vbNewLine & rows(0).Item("Subject")), ""), PrintFont, Brushes.Black, myRect, pathP)

                        TopMargin += myRect.Height
                        x = x + 1
                        TotalRows = TotalRows + NofRows8
                    Next
                    ' TopMargin is restored to run, the block top, because the stacked cells moved
                    ' it down and the student rows must start at the top again.
                    TopMargin = run
                Else

                    'Print TmSynd & Subject
                    myRect = New RectangleF(LeftLA, TopMargin, constLA, NofRows * j)
                    ' With a single TmSynd, one course cell spans the block, showing the first
                    ' row's TmSynd and Subject, or nothing when the period has no rows.
                    e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
                    'Print TmSynd & and Subject 
                    e.Graphics.DrawString(If(strStudents_N_Absence_P.Count > 0, (strStudents_N_Absence_P(0).Item("TmSynd") & vbNewLine & strStudents_N_Absence_P(0).Item("Subject")), ""), PrintFont, Brushes.Black, myRect, pathP)

                End If

                'Print SelectedData1 if exist
                pathP.Alignment = StringAlignment.Near
                ' The taught-material text is left-aligned, and Alignment is set back to Center
                ' right after because pathP is shared with the cells that follow.
                myRect = New RectangleF(LeftDidax, TopMargin, constΔιδαχθείσα, NofRows * j)
                e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
                e.Graphics.DrawString(If(SelectedData1.Count > 0, SelectedData1(0).Item("Content"), ""), PrintFont, Brushes.Black, myRect, pathP)
                pathP.Alignment = StringAlignment.Center

                '*******************
                myRect = New RectangleF(LeftYpogr, TopMargin, constΥΠΟΓΡ, NofRows * j)
                ' The signature cell spans the block and stays empty.
                e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
                e.Graphics.DrawString("", PrintFont, Brushes.Black, myRect, pathP)
                '*******************


                '08.02
                'Print Name of Absence student

                For Each rowCell2 As DataRow In strStudents_N_Absence_P
                    ' Each row draws the bordered absent-students cell, then writes the AM and the
                    ' name inside it without separate borders.
                    Dim param2 As DataRow = rowCell2

                    myRect = New RectangleF(LeftAP, TopMargin, constAP, j)
                    e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
                    myRect = New RectangleF(LeftAM, TopMargin, constAM, j)
                    'String that presents information
                    Dim mystr As String
                    ' An AM no longer than AM_Length prints as is, or blank for the AM_Kanenas
                    ' summary row; a longer AM prints only its last AM_Length characters.
                    mystr = If(param2("AM").ToString.Length <= AM_Length, If(param2.Item("AM") = AM_Kanenas, "", param2.Item("AM")), Strings.Right(param2("AM"), AM_Length))
                    e.Graphics.DrawString(mystr, PrintFont, Brushes.Black, myRect, pathP)
                    ' Unflagged rows print "LastName FirstName". The summary line is recognised by
                    ' "ΑΠΟΝΤΕΣ ΟΛΟΙ" in LastName and drawn in bold.
                    If Not param2.Item("GoneToActivity") And _
                        Not param2.Item("Uniform") And _
                        Not param2.Item("Disturb") Then
                        'Check if row is filtered
                        myRect = New RectangleF(LeftName, TopMargin, NameWidth, j)
                        pathP.Alignment = StringAlignment.Near
                        If InStr(param2.Item("LastName"), "ΑΠΟΝΤΕΣ ΟΛΟΙ") = 0 Then
                            e.Graphics.DrawString(param2.Item("LastName") & " " & param2.Item("FirstName"), PrintFont, Brushes.Black, myRect, pathP)
                        Else
                            e.Graphics.DrawString(param2.Item("LastName") & " " & param2.Item("FirstName"), PrintFontB, Brushes.Black, myRect, pathP)
                        End If

                    Else
                        'Print strikeout if absent to extracurricular activities
                        Dim τυπος As String = " (ΒΛ. ΔΡΑΣΤ.)"
                        ' For flagged rows, later checks overwrite earlier ones, so Disturb wins
                        ' over Uniform, which wins over GoneToActivity. Only LastName and the tag
                        ' are printed.
                        If param2.Item("GoneToActivity") Then
                            τυπος = " (ΒΛ. ΔΡΑΣΤ.)"
                        End If
                        If param2.Item("Uniform") Then
                            τυπος = " (ΣΤΟΛΗ.)"
                        End If
                        If param2.Item("Disturb") Then
                            τυπος = " (ΕΝΟΧΛΗΣΗ)"
                        End If
                        ' PrintFont is replaced with a strikeout font of the same size for this
                        ' one name, then with a regular font of that size, so the following rows
                        ' keep the table size chosen earlier.
                        PrintFont = New Font(MyFont, PrintFont.Size, FontStyle.Strikeout)
                        myRect = New RectangleF(LeftName, TopMargin, NameWidth, j)
                        pathP.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(String.Concat(param2.Item("LastName"), τυπος), PrintFont, Brushes.Black, myRect, pathP)
                        PrintFont = New Font(MyFont, PrintFont.Size, FontStyle.Regular)
                    End If
                    pathP.Alignment = StringAlignment.Center
                    myRect = New RectangleF(LeftTmhma, TopMargin, constΤΜΗΜΑ, j)
                    e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)

                    Dim str3 As String = ""
                    ' When the AM is longer than AM_Length, the class shown comes from the first
                    ' Students_ row with that AM. Otherwise the row's own Class is shown, which is
                    ' empty for the summary line.
                    If param2("AM").ToString.Length > AM_Length Then
                        Dim query8 = From Students In Students_ Where Students("AM") = param2("AM") _
                                     Select Students("Class")
                        str3 = query8(0)
                    End If

                    e.Graphics.DrawString(If(str3 <> "", str3, param2.Item("Class")), PrintFont, Brushes.Black, myRect, pathP)

                    pathP.Alignment = StringAlignment.Near
                    myRect = New RectangleF(LeftParat, TopMargin, constΠαρατήσεις, j)
                    e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
                    ' The remarks cell shows "Καθ.:" followed by the Delay value for a late
                    ' arrival, and nothing when Delay is 0. It is left-aligned, and the alignment
                    ' is reset to Center after it.
                    e.Graphics.DrawString(If(param2.Item("Delay") = 0, "", "Καθ.:" & param2.Item("Delay")), PrintFont, Brushes.Black, myRect, pathP)

                    pathP.Alignment = StringAlignment.Center
                    ' Each drawn row moves the pen down one row height and uses up one row of the
                    ' budget.
                    TopMargin += myRect.Height
                    NofRows = NofRows - 1
                Next
                ' Unused budget is filled with empty ruled rows in the absent-students, ΤΜΗΜΑ and
                ' remarks columns. The block then reaches exactly the NofRows times j height
                ' checked before drawing, matching the block-wide cells beside it.
                While NofRows > 0
                    myRect = New RectangleF(LeftAP, TopMargin, constAP, j)
                    e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
                    myRect = New RectangleF(LeftTmhma, TopMargin, constΤΜΗΜΑ, j)
                    e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
                    e.Graphics.DrawString("", PrintFont, Brushes.Black, myRect, pathP)
                    myRect = New RectangleF(LeftParat, TopMargin, constΠαρατήσεις, j)
                    e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
                    e.Graphics.DrawString("", PrintFont, Brushes.Black, myRect, pathP)
                    TopMargin += myRect.Height
                    NofRows = NofRows - 1
                End While

                'Draw bottom line
                LeftMargin = e.MarginBounds.Left
                ' Each period block is closed by a 2-unit rule across the table width, which also
                ' advances TopMargin for the next block.
                myRect = New RectangleF(tmp2LeftMargin, TopMargin, LineWidth, 2)
                e.Graphics.DrawRectangle(Pens.Black, myRect.Left, myRect.Top, myRect.Width, myRect.Height)
                TopMargin += myRect.Height


            Next j2

        End If

    End Sub
End Class
