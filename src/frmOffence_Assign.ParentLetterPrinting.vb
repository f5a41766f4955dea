' Prints one parent notification letter per page for each offence-student ID in
' listtblOffences_StudentsID_toPrint, as a PrintPage handler that the printing framework calls
' once for each page. Each call walks the list, skips entries before the position held in
' LastRec2, and builds the letter for the entry at that position from several database lookups. It
' then advances LastRec2 and sets HasMorePages while entries remain. The layout runs top to
' bottom: a running y value, NextLinePosition, moves past each rectangle as it is drawn, and the
' signature block steps it back up so three columns share one row. PrintOptions and flags in the
' Settings table choose the optional sections, and the Finally block hands every font and the
' shared StringFormat to DisposeAll whichever way the method exits.
Imports System.Text
Imports System.Drawing.Printing
Partial Public Class frmOffence_Assign
    Inherits Form


    ''' <summary>
    ''' Everything comes from e and form-level state; sender is not read. Coordinates are in the
    ''' Graphics page unit, which for printing defaults to hundredths of an inch, so a 22-high row
    ''' is about 0.22 inch.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'To draw on a printed sheet
        Dim printfont, printfontMukleio14, printfontMukleio24, printfontSmall As Font

        ' x is the left edge of the next rectangle and NextLinePosition its top. pageheigth only
        ' holds the top margin, which is where the header starts.
        Dim x, NextLinePosition, pageheigth As Single
        ' Pagecur is declared but never assigned or read in this method.
        Dim Pagecur As Integer
        ' Every font size below is derived from this base value, except the three fixed 12-point
        ' fonts.
        Dim fontsize As Integer = 12
        Dim fontfamily As String = "Arial"

        Dim normalBold As FontStyle = FontStyle.Bold
        Dim normalNotBold As FontStyle = FontStyle.Regular
        Dim ExecNamenotBold As FontStyle = FontStyle.Bold Or FontStyle.Underline

        Dim normal As FontStyle = FontStyle.Regular
        Dim bold As FontStyle = FontStyle.Bold
        Dim italic As FontStyle = FontStyle.Italic
        Dim underline As FontStyle = FontStyle.Underline

        'First footer line
        pageheigth = e.MarginBounds.Top

        Dim rect As RectangleF
        Dim FirstLeftDif As Single = 0.0

        'Normal Mukleio 12
        printfont = New Font(fontfamily, fontsize, normalBold)
        ' With fontsize 12 the derived sizes are: printfont 12 bold, Mukleio14 22 bold underlined,
        ' Mukleio24 12 bold underlined, and printfontSmall 9 regular.
        printfontMukleio14 = New Font(fontfamily, fontsize + 10, ExecNamenotBold)
        printfontMukleio24 = New Font(fontfamily, fontsize, ExecNamenotBold)
        printfontSmall = New Font(fontfamily, fontsize - 3, normalNotBold)
        ' The Regular12 and Regular14 fonts are used for the signature area and for most body
        ' text.
        Dim printfontRegular12 As Font = New Font(fontfamily, fontsize, normalNotBold)
        Dim printfontRegular14 As Font = New Font(fontfamily, fontsize + 2, normal)


        ' The fonts named 13 are 12 point. The bold one prints measures, dates and the offence
        ' name, and the underlined one prints the title.
        Dim printfontRegular13 As Font = New Font(fontfamily, 12, normal)
        Dim printfontBold13 As Font = New Font(fontfamily, 12, bold)
        Dim printfontBoldUnderline As Font = New Font(fontfamily, 12, bold Or underline)
        ' Brushes.Black is a stock shared brush, so it is not passed to DisposeAll with the fonts.
        Dim myBrush As Brush = Brushes.Black

        ' LineLimit draws only whole lines inside a rectangle. Text taller than its fixed 22, 44
        ' or 66 height loses the overflowing lines instead of spilling onto the next row.
        Dim format As New StringFormat(StringFormatFlags.LineLimit)
        ' Text sits vertically centred in each rectangle. The PrintOptions 2 block changes this
        ' briefly, because this single format object is reused for every DrawString.
        format.LineAlignment = StringAlignment.Center
        Try
        ' Projects SchoolName and SchoolYear from each row of the in-memory Settings_ table. Only
        ' the first result is used in the header.
        Dim SchoolInfoCollection = From Settings In mdCopyTablesToPublicVar.Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

        ' Without a settings row the header cannot be filled. The user is asked to set the school
        ' name and year, and the handler returns without drawing. HasMorePages stays False, so the
        ' job ends on this blank page.
        If SchoolInfoCollection.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." + vbNewLine + "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If


        ' lptabCnt is the position of OfID in the list. It is compared with LastRec2 to pick the
        ' single entry this page prints.
        Dim lptabCnt = 0

        For Each OfID In listtblOffences_StudentsID_toPrint


            ' Entries below LastRec2 were printed on earlier pages and are skipped. The first
            ' entry at or past it is printed. For example, with LastRec2 = 1 the loop passes over
            ' position 0 and prints position 1.
            If Not LastRec2 > lptabCnt Then
                ' Both values are reset for each letter printed.
                PageNo = 1
                LastRec = 0
                If True Then
                    Dim sql As String
                    'Write the AbsencesDelay
                    sql = "SELECT * FROM [Absence_Delay] WHERE tblOffences_StudentsID=" & OfID

                    ' This record's Absence_Delay rows give the dates and periods the measure
                    ' covers. They fill DatePeriod here and drive the date sections further down.
                    Dim AbTbl As DataTable = RunSqlAccessR(sql)

                    ' DatePeriod stays Nothing when there are no rows. Later sections test for
                    ' that before printing any dates.
                    Dim DatePeriod As String(,) = Nothing
                    Dim SuspendHome As Boolean = False
                    If AbTbl.Rows.Count > 0 Then
                        'Get the suspended/suspended_home

                        SuspendHome = AbTbl.Rows(0)("Suspended_home")

                        ' Gives the distinct dates in ascending order. Each date becomes one
                        ' column of DatePeriod, so the first column is the earliest date and the
                        ' last column the latest.
                        Dim MinDate = From sqlad In AbTbl Order By sqlad("AbDate") Select sqlad("AbDate") Distinct


                        For Each Dat In MinDate
                            Dim QDat = Dat
                            ' MinPer and MaxPer are the first and last periods recorded on the
                            ' date in hand. For example, rows for periods 3, 4 and 5 on one date
                            ' give 3 and 5.
                            Dim MinPer = (From sqlad In AbTbl Where sqlad("AbDate") = QDat Select sqlad("Period") Distinct).Min
                            Dim MaxPer = (From sqlad In AbTbl Where sqlad("AbDate") = QDat Select sqlad("Period") Distinct).Max
                            If IsNothing(DatePeriod) Then
                                ' The first date creates a 3 x 1 array whose rows hold the
                                ' formatted date, the first period and the last period. Length / 3
                                ' - 1 is then 0, the index of the only column. The date text uses
                                ' the current culture's day and month names.
                                ReDim DatePeriod(2, 0) ' 3 columns 0-Date, 1-MinPeriod, 2-MaxPeriod (starting 1 index)
                                DatePeriod(0, DatePeriod.Length / 3 - 1) = CType(QDat, Date).ToString("dddd, dd MMM yyyy")
                                DatePeriod(1, DatePeriod.Length / 3 - 1) = MinPer
                                DatePeriod(2, DatePeriod.Length / 3 - 1) = MaxPer
                            Else
                                ' ReDim Preserve can only grow the last dimension, which is why
                                ' dates are stored as columns. Growing from Length 3 to upper
                                ' bound 1 gives Length 6, and Length / 3 - 1 = 1 then points at
                                ' the new column.
                                ReDim Preserve DatePeriod(2, DatePeriod.Length / 3) ' 3 columns 0-Date, 1-MinPeriod, 2-MaxPeriod (starting 1 index)
                                DatePeriod(0, DatePeriod.Length / 3 - 1) = CType(QDat, Date).ToString("dddd, dd MMM yyyy")
                                DatePeriod(1, DatePeriod.Length / 3 - 1) = MinPer
                                DatePeriod(2, DatePeriod.Length / 3 - 1) = MaxPer
                            End If
                        Next

                    End If

                    ' The offence-student row supplies the measures, the signing teacher, the
                    ' offence id, the student id and, for PrintOptions 2, the comments.
                    sql = "SELECT * FROM [tblOffences_Students] WHERE [tblOffences_StudentsID]=" & OfID
                    Dim OfStd As DataTable = RunSqlAccessR(sql)

                    ' This check and the two like it below return without HasMorePages. The print
                    ' job therefore ends at this entry, and later entries in the list are not
                    ' printed.
                    If OfStd.Rows.Count = 0 Then Exit Sub

                    ' ofPun_Punishment holds measures separated by semicolons, and each piece is
                    ' drawn on its own bold line below. For example, "A;B" gives two lines, and a
                    ' trailing semicolon adds an empty row.
                    Dim Ofencepunishment As String() = Split(OfStd.Rows(0)("ofPun_Punishment"), ";")
                    ' This name is printed under the right-hand signature column.
                    Dim DirectorName As String = OfStd.Rows(0)("ofPun_TeacherBD")

                    sql = "SELECT * FROM [tblOffences] WHERE [OffenceID]=" & OfStd.Rows(0)("of_st_OffenceID")
                    Dim OfTbl As DataTable = RunSqlAccessR(sql)

                    If OfTbl.Rows.Count = 0 Then Exit Sub
                    ' OffenceName is printed only in the PrintOptions 1 section.
                    Dim OffenceName = OfTbl.Rows(0)("OffenceName")

                    sql = "SELECT [StudentID],[AM],[LastName],[FirstName],[Guardian],[Class],[OMP] FROM [Students] WHERE StudentID=" & OfStd.Rows(0)("ofStudentID")
                    Dim Std As DataTable = RunSqlAccessR(sql)

                    If Std.Rows.Count = 0 Then Exit Sub

                    ' The student name is printed last name first.
                    Dim StName As String = Std.Rows(0)("LastName") & " " & Std.Rows(0)("FirstName")
                    Dim StClass As String = Std.Rows(0)("Class")
                    Dim StAM As String = Std.Rows(0)("AM")
                    Dim StSex As String = ""
                    ' Sex is looked up in tblRegistration_Students by AM. A missing row or a
                    ' DBNull value leaves StSex empty, which selects the wording that covers both
                    ' forms.
                    sql = "SELECT Sex FROM tblRegistration_Students WHERE AM=" & Std.Rows(0)("AM")
                    Dim Sx As DataTable = RunSqlAccessR(sql)
                    If Sx.Rows.Count > 0 Then
                        If Not IsDBNull(Sx.Rows(0)("Sex")) Then StSex = Sx.Rows(0)("Sex")
                    End If

                    format.Alignment = StringAlignment.Near
                    ' This ID line's top is MarginBounds.Height + 70 rather than a value from
                    ' NextLinePosition. It therefore lands low on the page as a footer, however
                    ' long the letter runs.
                    rect = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Height + 70, e.MarginBounds.Width, 22)
                    e.Graphics.DrawString("ID: " & OfStd.Rows(0)("of_st_OffenceID"), printfontRegular14, myBrush, rect, format)

                    'Write the Details
                    Dim sbdetails As New StringBuilder
                    ' GetDetails(StAM) returns tab-separated text. Its pieces fill up to three
                    ' lines under the student's name and class.
                    sbdetails = GetDetails(StAM)
                    Dim details = sbdetails.ToString.Split(vbTab)

                    x = e.MarginBounds.Left
                    ' The header row starts 30 units above the top margin, inside the margin area.
                    NextLinePosition = pageheigth - 30

                    format.Alignment = StringAlignment.Near
                    ' The school name fills the left half of the width. x then moves by that half,
                    ' so the year is right-aligned in the right half.
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width / 2, 22)
                    e.Graphics.DrawString(SchoolInfoCollection(0).SchoolName, printfontSmall, Brushes.Black, rect, format)
                    x = x + rect.Width

                    format.Alignment = StringAlignment.Far
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width / 2, 22)
                    e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolInfoCollection(0).SchoolYear, printfontSmall, Brushes.Black, rect, format)
                    x = e.MarginBounds.Left

                    'Move next line
                    NextLinePosition = NextLinePosition + rect.Height

                    'root- PrintTitle

                    x = e.MarginBounds.Left
                    format.Alignment = StringAlignment.Center
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 22)
                    e.Graphics.DrawString("ΓΡΑΠΤΗ ΕΝΗΜΕΡΩΣΗ ΓΟΝΕΩΝ/ΚΗΔΕΜΟΝΩΝ ΓΙΑ ΕΠΙΒΟΛΗ ΠΑΙΔΑΓΩΓΙΚΩΝ ΜΕΤΡΩΝ", printfontBoldUnderline, Brushes.Black, rect, format)

                    ' Two row steps leave one blank row between the title and the salutation.
                    NextLinePosition = NextLinePosition + rect.Height
                    NextLinePosition = NextLinePosition + rect.Height
                    x = e.MarginBounds.Left
                    format.Alignment = StringAlignment.Near
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 22)
                    ' The salutation wording follows StSex. Any other value, including empty, gets
                    ' the combined form.
                    If StSex = "Α" Then  'ΑΓΟΡΙ
                        ' MALE
                        e.Graphics.DrawString("Προς το γονέα/κηδεμόνα του μαθητή: ", printfontRegular14, Brushes.Black, rect, format)
                    ElseIf StSex = "Θ" Then  'ΚΟΡΙΤΣΙ
                        ' FEMALE
                        e.Graphics.DrawString("Προς το γονέα/κηδεμόνα της μαθήτριας: ", printfontRegular14, Brushes.Black, rect, format)
                    Else 'UNKNOWN
                        e.Graphics.DrawString("Προς το γονέα/κηδεμόνα του μαθητή / της μαθήτριας: ", printfontRegular14, Brushes.Black, rect, format)
                    End If

                    NextLinePosition = NextLinePosition + rect.Height


                    Dim prFont = printfontRegular14
                    Dim pText As String = StName
                    ' Each segment's rectangle is its measured width plus 30, and x advances by
                    ' that width, so the name, the class label and the class follow one another on
                    ' one line. For example, a name measuring 170 gives a 200-wide box, and the
                    ' label starts at Left + 200.
                    Dim pWidth As Integer = e.Graphics.MeasureString(pText, prFont).Width + 30

                    x = e.MarginBounds.Left
                    format.Alignment = StringAlignment.Near
                    rect = New RectangleF(x, NextLinePosition, pWidth, 22)
                    e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)

                    pText = "του τμήματος: "
                    prFont = printfontRegular14
                    pWidth = e.Graphics.MeasureString(pText, prFont).Width + 30

                    x = x + rect.Width
                    format.Alignment = StringAlignment.Near
                    rect = New RectangleF(x, NextLinePosition, pWidth, 22)
                    e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)

                    pText = StClass
                    prFont = printfontRegular14
                    pWidth = e.Graphics.MeasureString(pText, prFont).Width + 30

                    x = x + rect.Width
                    format.Alignment = StringAlignment.Near
                    rect = New RectangleF(x, NextLinePosition, pWidth, 22)
                    e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)

                    ' Two steps leave a blank row before the detail lines.
                    NextLinePosition = NextLinePosition + rect.Height
                    NextLinePosition = NextLinePosition + rect.Height


                    ' details(0) and details(1) each get their own 20-high line. Split returns at
                    ' least one element, so the first line is drawn whenever details has content.
                    If details.Count > 0 Then
                        pText = details(0)
                        prFont = printfontRegular14

                        x = e.MarginBounds.Left
                        format.Alignment = StringAlignment.Near
                        rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 20)
                        e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)
                        NextLinePosition = NextLinePosition + rect.Height
                    End If

                    If details.Count > 1 Then
                        pText = details(1)
                        prFont = printfontRegular14

                        x = e.MarginBounds.Left
                        format.Alignment = StringAlignment.Near
                        rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 20)
                        e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)
                        NextLinePosition = NextLinePosition + rect.Height
                    End If

                    ' Pieces 2 to 4 are joined without separators onto a third line. For example,
                    ' 4 pieces give details(2) & details(3). With fewer than three or more than
                    ' five pieces the line is drawn empty but still takes its row.
                    Select Case details.Count

                        Case 3
                            pText = details(2)
                        Case 4
                            pText = details(2) & details(3)
                        Case 5
                            pText = details(2) & details(3) & details(4)
                        Case Else
                            pText = ""
                    End Select
                    prFont = printfontRegular14

                    x = e.MarginBounds.Left
                    format.Alignment = StringAlignment.Near
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 20)
                    e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)
                    NextLinePosition = NextLinePosition + rect.Height
                    NextLinePosition = NextLinePosition + rect.Height

                    x = e.MarginBounds.Left
                    format.Alignment = StringAlignment.Near
                    ' The 44-unit height allows this long sentence to wrap onto two 14-point lines
                    ' before the list of measures.
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 44)
                    e.Graphics.DrawString("Με το σημείωμα αυτό σας πληροφορώ ότι επιβλήθηκαν στο παιδί σας τα πιο κάτω παιδαγωγικά μέτρα: ", printfontRegular14, Brushes.Black, rect, format)
                    NextLinePosition = NextLinePosition + rect.Height

                    prFont = printfontBold13
                    ' pText is reused as the loop variable. Each measure takes one 22-high bold
                    ' row.
                    For Each pText In Ofencepunishment

                        x = e.MarginBounds.Left
                        format.Alignment = StringAlignment.Near
                        rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 22)
                        e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)
                        NextLinePosition = NextLinePosition + rect.Height
                    Next

                    ' When the stay-at-home date list below is printed, this flag suppresses the
                    ' date-range section that follows it.
                    Dim FullFullStayAtHomeWrittenOnce As Boolean = False 'decide if we will print in any case the full full stay at home ($$)
                    Dim PrintOffenceFullDayOptionFromSettings As Boolean = False
                    Dim sqlquery As String = "SELECT PrintOffenceFullDay FROM Settings"
                    Dim ds As DataTable
                    ' PrintOffenceFullDay is read from the first Settings row. It turns the option
                    ' on only when it is non-null and True.
                    ds = RunSqlAccessR(sqlquery)
                    If Not IsDBNull(ds.Rows(0).Item("PrintOffenceFullDay")) Then
                        If ds.Rows(0).Item("PrintOffenceFullDay") = True Then
                            PrintOffenceFullDayOptionFromSettings = True
                        End If
                    End If


                    ' The stay-at-home date list is considered only when the record is a
                    ' suspension at home and the setting is on.
                    If SuspendHome And PrintOffenceFullDayOptionFromSettings Then ' $$ 
                        'Check if already 8 hours are taking place
                        Dim tid = CInt(OfStd.Rows(0)("tblOffences_StudentsID"))
                        ' Groups the record's Absence_Delay rows by date, giving a row count and a
                        ' Day name formatted from AbDate with 'dddd' and 'el-GR'. FullDay comes
                        ' back as 0, so every row has a column to mark in memory.
                        Dim ssqless As String = "SELECT AbDate, FORMAT(AbDate, 'dddd', 'el-GR') AS Day, COUNT(*) AS cnt, 0 as FullDay FROM [Absence_Delay] WHERE tblOffences_StudentsID=" & tid & "  GROUP BY AbDate"
                        Dim AbTblDel As DataTable = RunSqlAccessR(ssqless)

                        ' Each Day name is searched for in get8ora's result. A date is marked when
                        ' its weekday is found there and it has 8 rows, or when its weekday is not
                        ' found and it has 7. For example, a found weekday with 7 rows is not
                        ' marked.
                        Dim msg = get8ora()
                        For Each pr As DataRow In AbTblDel.Rows
                            If msg.Contains(pr("Day")) And pr("cnt") = 8 Then 'check for full full day
                                ' The mark changes only the in-memory DataTable that the query
                                ' below reads. Nothing is written back to the database.
                                pr("FullDay") = 1
                            End If
                            If Not (msg.Contains(pr("Day"))) And pr("cnt") = 7 Then 'check for Holy week ---> half full day
                                pr("FullDay") = 1
                            End If
                        Next
                        ' Selects the marked dates with their weekday names, in the order AbTblDel
                        ' returned them.
                        Dim DataIsFull = From adRow In AbTblDel Where adRow("FullDay") = 1 Select AbDate = adRow("AbDate"), Day = adRow("Day")
                        If DataIsFull.Count > 0 Then
                            ' DatePeriod is Nothing only when AbTbl was empty. When the list is
                            ' printed here, the flag makes the later range section skip.
                            If Not IsNothing(DatePeriod) Then ' 3 columns 0-Date, 1-MinPeriod, 2-MaxPeriod
                                FullFullStayAtHomeWrittenOnce = True
                                ' The gap uses the last rectangle's height, which is 22 from the
                                ' list of measures.
                                NextLinePosition = NextLinePosition + rect.Height
                                Dim rText As String
                                Dim fName = "Ο/Η μαθητής/τρια "
                                If StSex = "Α" Then 'ΑΓΟΡΙ
                                    ' MALE
                                    fName = "Ο μαθητής "
                                ElseIf StSex = "Θ" Then 'ΚΟΡΙΤΣΙ
                                    ' FEMALE
                                    fName = "Η μαθήτρια "
                                End If

                                ' The sentence is singular or plural depending on how many dates
                                ' were marked.
                                If DataIsFull.Count = 1 Then
                                    rText = fName & "θα πρέπει να παραμείνει στο σπίτι κατά την ημερομηνία:"
                                Else
                                    rText = fName & "θα πρέπει να παραμείνει στο σπίτι κατά τις ημερομηνίες:"
                                End If

                                prFont = printfontRegular14
                                pWidth = e.Graphics.MeasureString(rText, prFont).Width + 30
                                x = e.MarginBounds.Left
                                format.Alignment = StringAlignment.Near
                                rect = New RectangleF(x, NextLinePosition, pWidth, 22)
                                e.Graphics.DrawString(rText, prFont, Brushes.Black, rect, format)

                                NextLinePosition = NextLinePosition + rect.Height
                                rText = ""
                                For Each dataline In DataIsFull
                                    ' Each marked date is printed as dd/MM/yyyy followed by its
                                    ' weekday name, one bold 22-high row per date.
                                    rText = CType(dataline.AbDate, Date).ToString("dd/MM/yyyy") + " - " + dataline.Day + vbNewLine
                                    prFont = printfontBold13
                                    pWidth = e.Graphics.MeasureString(rText, prFont).Width + 30
                                    x = e.MarginBounds.Left
                                    format.Alignment = StringAlignment.Near
                                    rect = New RectangleF(x, NextLinePosition, pWidth, 22)
                                    e.Graphics.DrawString(rText, prFont, Brushes.Black, rect, format)
                                    NextLinePosition = NextLinePosition + rect.Height
                                Next
                            End If
                        End If

                    End If

                    ' This section runs when the stay-at-home list was not printed. That happens
                    ' when the setting is off, when the suspension is not at home, or when no date
                    ' met the count rule.
                    If FullFullStayAtHomeWrittenOnce = False Then 'print each line as before
                        If IsNothing(DatePeriod) = False Then
                            NextLinePosition = NextLinePosition + rect.Height
                            prFont = printfontRegular14
                            pText = "Το παιδαγωγικό μέτρο της αποβολής επιβλήθηκε για τις ημερομηνίες:"
                            pWidth = e.Graphics.MeasureString(pText, prFont).Width + 30

                            x = e.MarginBounds.Left
                            format.Alignment = StringAlignment.Near
                            rect = New RectangleF(x, NextLinePosition, pWidth, 22)
                            e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)
                            NextLinePosition = NextLinePosition + rect.Height

                            ' IsConsecutiveDays(OfID) decides between a single From/To pair and
                            ' the grouped listing built in the Else branch.
                            If IsConsecutiveDays(OfID) Then
                                pText = "Απο: "
                                prFont = printfontRegular14
                                pWidth = e.Graphics.MeasureString(pText, prFont).Width + 30

                                x = e.MarginBounds.Left
                                format.Alignment = StringAlignment.Near
                                ' The label cells are a fixed 80 wide, so the From and To values
                                ' start at the same x.
                                rect = New RectangleF(x, NextLinePosition, 80, 22)
                                e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)

                                ' The first column of DatePeriod gives the earliest date with its
                                ' first period. For example, the text reads the first date
                                ' followed by ", 3" and the period word when period 3 is its
                                ' earliest.
                                pText = DatePeriod(0, 0) & ", " & DatePeriod(1, 0) & "η περίοδο"
                                prFont = printfontRegular13
                                pWidth = e.Graphics.MeasureString(pText, prFont).Width + 30

                                x = x + rect.Width
                                format.Alignment = StringAlignment.Near
                                rect = New RectangleF(x, NextLinePosition, pWidth, 22)
                                e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)
                                NextLinePosition = NextLinePosition + rect.Height


                                pText = "Μέχρι: "
                                prFont = printfontRegular14
                                pWidth = e.Graphics.MeasureString(pText, prFont).Width + 30

                                x = e.MarginBounds.Left
                                format.Alignment = StringAlignment.Near
                                rect = New RectangleF(x, NextLinePosition, 80, 22)
                                e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)

                                ' Length / 3 - 1 picks the last column, paired with that date's
                                ' last period. With 4 dates Length is 12 and the index is 3.
                                pText = DatePeriod(0, DatePeriod.Length / 3 - 1) & ", " & DatePeriod(2, DatePeriod.Length / 3 - 1) & "η περίοδο"
                                prFont = printfontRegular13
                                pWidth = e.Graphics.MeasureString(pText, prFont).Width + 30

                                x = x + rect.Width
                                format.Alignment = StringAlignment.Near
                                rect = New RectangleF(x, NextLinePosition, pWidth, 22)
                                e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)
                                NextLinePosition = NextLinePosition + rect.Height
                            Else
                                ' The sorted distinct dates are read again so they can be grouped
                                ' into runs of working days.
                                Dim MinDate = From sqlad In AbTbl Order By sqlad("AbDate") Select sqlad("AbDate") Distinct


                                Dim rowCnt As Integer = 1
                                pText = ""
                                ' With fewer than two dates no text is built, and an empty 22-high
                                ' row is drawn.
                                If MinDate.Count >= 2 Then
                                    Dim dt1, dt2 As Date
                                    dt1 = CType(MinDate(0), Date)
                                    dt2 = dt1
                                    Dim cntr = 0
                                    Dim ii = 0
                                    ' ii walks the dates. For each run, the inner loop moves dt2
                                    ' one weekday at a time, skipping Saturday and Sunday, and
                                    ' continues while the next date equals it. Trace Thu, Fri,
                                    ' next Mon, next Wed: Thu to Fri to Mon all match, then Tue
                                    ' does not equal Wed, so the loop stops with ii = 3. That
                                    ' gives the run Thu to Mon, then a separator, then Wed alone,
                                    ' with rowCnt 3.
                                    While ii <= MinDate.Count - 1
                                        dt2 = CType(MinDate(ii), Date)
                                        Dim dtst = CType(MinDate(ii), Date)
                                        While dt2.Date = dtst.Date
                                            dt2 = dt2.AddDays(1)
                                            While dt2.DayOfWeek = DayOfWeek.Saturday Or dt2.DayOfWeek = DayOfWeek.Sunday
                                                dt2 = dt2.AddDays(1)
                                            End While
                                            ii = ii + 1
                                            If ii = MinDate.Count Then Exit While
                                            dtst = CType(MinDate(ii), Date)
                                        End While
                                        ' MinDate(ii - 1) is the last date of the run that just
                                        ' ended. When it equals dt1 the run is a single day, which
                                        ' is printed without the From/To wording.
                                        Dim ndt2 = CType(MinDate(ii - 1), Date)
                                        If ndt2.Date = dt1.Date Then
                                            pText = pText & dt1.ToString("dddd, dd MMM yyyy")
                                        Else
                                            pText = pText & "Από: " & dt1.ToString("dddd, dd MMM yyyy") & " Μέχρι: " & ndt2.ToString("dddd, dd MMM yyyy")
                                        End If

                                        ' When ii is still below Count another run follows. The
                                        ' code adds a separator on its own line, starts the next
                                        ' run at MinDate(ii), and counts two more rows: one for
                                        ' the separator and one for that run.
                                        If ii < MinDate.Count Then
                                            pText = pText & vbNewLine & "και" & vbNewLine
                                            dt1 = CType(MinDate(ii), Date)
                                            rowCnt = rowCnt + 2
                                        End If

                                    End While
                                End If
                                prFont = printfontRegular14
                                pWidth = e.Graphics.MeasureString(pText, prFont).Width + 30
                                x = e.MarginBounds.Left
                                format.Alignment = StringAlignment.Near
                                ' The box is 22 high per text row, so under LineLimit every line
                                ' of the grouped text fits.
                                rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 22 * rowCnt)
                                e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)
                                NextLinePosition = NextLinePosition + rect.Height
                            End If

                            ' The wording of the where-to-stay sentence follows StSex, as in the
                            ' salutation.
                            If StSex = "Α" Then  'ΑΓΟΡΙ
                                ' MALE
                                pText = "Για τη διάρκεια του παιδαγωγικού μέτρου ο μαθητής θα πρέπει να βρίσκεται στο "
                            ElseIf StSex = "Θ" Then 'ΚΟΡΙΤΣΙ
                                ' FEMALE
                                pText = "Για τη διάρκεια του παιδαγωγικού μέτρου η μαθήτρια θα πρέπει να βρίσκεται στο "
                            Else 'UNKNOWN
                                pText = "Για τη διάρκεια του παιδαγωγικού μέτρου ο μαθητής/τρια θα πρέπει να βρίσκεται στο "
                            End If

                            prFont = printfontRegular14
                            ' Adding 15 rather than 30 keeps the bold place word close to the end
                            ' of the sentence.
                            pWidth = e.Graphics.MeasureString(pText, prFont).Width + 15

                            x = e.MarginBounds.Left
                            format.Alignment = StringAlignment.Near
                            rect = New RectangleF(x, NextLinePosition, pWidth, 22)
                            e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)

                            ' SuspendHome chooses home or school as the place, drawn in bold.
                            If SuspendHome Then
                                pText = "Σπίτι"
                            Else
                                pText = "Σχολείο"
                            End If

                            prFont = printfontBold13
                            pWidth = e.Graphics.MeasureString(pText, prFont).Width + 30

                            x = x + rect.Width
                            format.Alignment = StringAlignment.Near
                            rect = New RectangleF(x, NextLinePosition, pWidth, 22)
                            e.Graphics.DrawString(pText, prFont, Brushes.Black, rect, format)
                            NextLinePosition = NextLinePosition + rect.Height

                        End If
                    End If

                    ' Adds a blank row, using whatever rectangle was drawn last.
                    NextLinePosition = NextLinePosition + rect.Height

                    'Offence of the student
                    If PrintOptions = 1 Then
                        ' With PrintOptions 1 this section prints the offence name and lateness
                        ' details. PrintOptions 2 prints the comments box instead, and any other
                        ' value prints neither.
                        x = e.MarginBounds.Left
                        format.Alignment = StringAlignment.Near
                        rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 22)
                        e.Graphics.DrawString("Παράπτωμα: ", printfontRegular14, Brushes.Black, rect, format)

                        NextLinePosition = NextLinePosition + rect.Height

                        prFont = printfontBold13
                        x = e.MarginBounds.Left
                        format.Alignment = StringAlignment.Near
                        rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 22)
                        e.Graphics.DrawString(OffenceName, prFont, Brushes.Black, rect, format)
                        NextLinePosition = NextLinePosition + rect.Height

                        'Absences data
                        Dim sqlAb As String = "SELECT * FROM Absence WHERE AbsenceID IN (SELECT AbsenceID FROM tblOffences_Students JOIN Absence_Delay_Punishments" &
                                                    " ON tblOffences_Students.of_st_OffenceID=Absence_Delay_Punishments.OffenceID WHERE ofStudentID=" & OfStd.Rows(0)("ofStudentID") & " AND of_st_OffenceID=" & OfStd.Rows(0)("of_st_OffenceID") & ") ORDER BY AbDate, Period"
                        ' Fetches the Absence rows linked to this student's offence through
                        ' Absence_Delay_Punishments, ordered by date and then period.
                        Dim AbTblDel2 As DataTable = RunSqlAccessR(sqlAb)
                        If AbTblDel2.Rows.Count > 0 Then

                            NextLinePosition = NextLinePosition + rect.Height

                            x = e.MarginBounds.Left
                            format.Alignment = StringAlignment.Near
                            rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 22)
                            e.Graphics.DrawString("Λεπτομέρειες: ", printfontRegular14, Brushes.Black, rect, format)
                            NextLinePosition = NextLinePosition + rect.Height
                            Dim sumDel = 0
                            Dim lines As String = ""
                            Dim tCnt As Integer
                            tCnt = AbTblDel2.Rows.Count
                            ' At most the first 6 rows are listed. Left cuts each line to 76
                            ' characters so it fits the width.
                            For jj = 0 To Math.Min(6, tCnt) - 1
                                Dim ar = AbTblDel2.Rows(jj)
                                Dim singleline As String = "Ημ.: " & CType(ar("AbDate"), Date).ToString("ddd, dd/MM/yyyy") & " - Περ.: " & ar("Period") & " - Λεπτά: " + ar("Delay").ToString + " - Μάθημα: " + ar("Subject").ToString
                                Dim singlelineCutted As String = Microsoft.VisualBasic.Left(singleline, 76)
                                lines = lines + singlelineCutted + vbNewLine

                            Next

                            For Each row In AbTblDel2.Rows
                                ' The total minutes count every row, not only the listed ones. For
                                ' example, 9 rows give a count of 9 and a sum over all 9, with 6
                                ' lines shown.
                                sumDel = sumDel + row("Delay")
                            Next

                            Dim StLimit = " που έγιναν όπως φαίνεται πιο κάτω: "

                            Dim AbTblDel2Limit = Math.Min(6, tCnt)
                            ' The closing phrase switches to the first-six wording only when more
                            ' than 6 rows exist.
                            If AbTblDel2Limit < tCnt Then
                                StLimit = ". Οι 6 πρώτες εμφανίζονται πιο κάτω: "
                            End If
                            prFont = printfontRegular14
                            x = e.MarginBounds.Left
                            format.Alignment = StringAlignment.Near
                            ' The 66-unit height holds three 14-point lines for the summary
                            ' sentence.
                            rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 66)
                            e.Graphics.DrawString("Ο μαθητής/τρια καθυστερεί συστηματικά" + " να μπει στην τάξη. Η καταγγελία αφορά συνολικά " + AbTblDel2.Rows.Count.ToString + " καθυστερήσεις και " + sumDel.ToString + " λεπτά καθυστέρησης" & StLimit, prFont, Brushes.Black, rect, format)
                            NextLinePosition = NextLinePosition + rect.Height

                            prFont = printfontRegular14
                            x = e.MarginBounds.Left
                            format.Alignment = StringAlignment.Near
                            ' The box is 22 high per listed line, so at most 132.
                            rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, AbTblDel2Limit * 22)
                            e.Graphics.DrawString(lines, prFont, Brushes.Black, rect, format)
                            NextLinePosition = NextLinePosition + rect.Height
                        End If

                        ' rect is reset to 22 so the following gap is one row, whatever the height
                        ' of the box above.
                        rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 22)
                        NextLinePosition = NextLinePosition + rect.Height

                        x = e.MarginBounds.Left
                        format.Alignment = StringAlignment.Near
                        rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 44)
                        e.Graphics.DrawString("Παρακαλώ να ενεργήσετε και εσείς και να συνεργαστείτε μαζί μας, έτσι ώστε να υπάρξει συμμόρφωση του παιδιού σας με τους σχολικούς κανονισμούς.", printfontRegular14, Brushes.Black, rect, format)
                        NextLinePosition = NextLinePosition + rect.Height


                    ElseIf PrintOptions = 2 Then
                        x = e.MarginBounds.Left
                        format.Alignment = StringAlignment.Near
                        rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 22)
                        e.Graphics.DrawString("Λεπτομέρειες: ", printfontRegular14, Brushes.Black, rect, format)
                        NextLinePosition = NextLinePosition + rect.Height
                        prFont = printfontRegular14
                        x = e.MarginBounds.Left
                        format.Alignment = StringAlignment.Near
                        ' Near starts the comments at the top of the 330-high bordered box. The
                        ' line after restores Center, because the same format object serves the
                        ' rest of the page.
                        format.LineAlignment = StringAlignment.Near
                        rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 330)
                        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                        e.Graphics.DrawString(OfStd.Rows(0)("ofPun_Comments").ToString(), prFont, Brushes.Black, rect, format)
                        format.LineAlignment = StringAlignment.Center 'for the rest of the page

                        NextLinePosition = NextLinePosition + rect.Height
                    End If


                    ' PrintDirectorSign is read from the first Settings row. A null value leaves
                    ' it False.
                    Dim PrintDirSign As Boolean = False
                    sqlquery = "SELECT PrintDirectorSign FROM Settings"
                    ds = RunSqlAccessR(sqlquery)
                    If Not IsDBNull(ds.Rows(0).Item("PrintDirectorSign")) Then
                        PrintDirSign = ds.Rows(0).Item("PrintDirectorSign")
                    End If
                    ' The signature area has three columns, each a third of the margin width: the
                    ' date on the left, the principal in the middle and the assistant director on
                    ' the right.
                    x = e.MarginBounds.Left
                    format.Alignment = StringAlignment.Center
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width / 3, 22)
                    e.Graphics.DrawString("Ημερομηνία", printfontRegular12, Brushes.Black, rect, format)
                    ' Moving down 66 to draw the date and then back up the same 66 leaves
                    ' NextLinePosition on the label row. The middle and right columns therefore
                    ' start level with the date label.
                    NextLinePosition = NextLinePosition + 3 * rect.Height
                    x = e.MarginBounds.Left
                    format.Alignment = StringAlignment.Center
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width / 3, 22)
                    ' The printed date comes from GetDateTimeFromSQLServer, formatted with the
                    ' short day name.
                    e.Graphics.DrawString(GetDateTimeFromSQLServer.ToString("ddd, dd/MM/yyyy"), printfontRegular12, Brushes.Black, rect, format)
                    NextLinePosition = NextLinePosition - 3 * rect.Height


                    If PrintDirSign Then

                        ' This query only decides whether a name is drawn. The name and the
                        ' gendered title come from getPrincipalName's first row.
                        Dim MainPrincims = From u In tblUsers_
                                Where u("userPrivilages") = 2
                                Select userLastName = u("userLastName"), userFirstName = u("userFirstName")

                        Dim MainpPrincim = ""
                        Dim PrinDirLabel As String = "Ο/Η Διευθυντής/τρια"
                        Dim dTable = getPrincipalName()
                        Dim FullString As String = ""
                        If dTable.Rows.Count > 0 Then
                            FullString = dTable.Rows(0)("userLastName") & " " & dTable.Rows(0)("userFirstName")
                            ' dtClass picks the gendered title. When there is no row or the value
                            ' is anything else, the combined form stays.
                            Select Case dTable.Rows(0)("dtClass")
                                Case "Άνδρας"
                                    PrinDirLabel = "Ο Διευθυντής"
                                Case "Γυναίκα"
                                    PrinDirLabel = "Η Διευθύντρια"
                                Case Else
                                    PrinDirLabel = "Ο/Η Διευθυντής/τρια"
                            End Select
                        End If


                        x = e.MarginBounds.Left
                        x = e.MarginBounds.Left + e.MarginBounds.Width / 3
                        format.Alignment = StringAlignment.Center
                        rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width / 3, 22)
                        e.Graphics.DrawString(PrinDirLabel, printfontRegular12, Brushes.Black, rect, format)
                        NextLinePosition = NextLinePosition + rect.Height

                        x = e.MarginBounds.Left
                        x = e.MarginBounds.Left + e.MarginBounds.Width / 3
                        format.Alignment = StringAlignment.Center
                        rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width / 3, 44)
                        ' If no user in tblUsers_ has userPrivilages 2, the name space stays blank
                        ' even when getPrincipalName returned a row.
                        If MainPrincims.Count > 0 Then
                            e.Graphics.DrawString(FullString, printfontRegular12, Brushes.Black, rect, format)
                        End If

                        ' rect is reset to 22 so the two steps below move 44, whatever height the
                        ' name box had.
                        rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width / 3, 22)
                        NextLinePosition = NextLinePosition + rect.Height
                        NextLinePosition = NextLinePosition + rect.Height

                        x = e.MarginBounds.Left
                        x = e.MarginBounds.Left + e.MarginBounds.Width / 3
                        format.Alignment = StringAlignment.Center
                        rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width / 3, 22)
                        e.Graphics.DrawString("___________________________________________", printfontRegular12, Brushes.Black, rect, format)
                        NextLinePosition = NextLinePosition + rect.Height
                        ' This column moved down 22 + 44 + 22 = 88, and subtracting 4 x 22 returns
                        ' it to the label row, so the right-hand column lines up with it.
                        NextLinePosition = NextLinePosition - (4 * rect.Height)

                    End If

                    x = e.MarginBounds.Left
                    ' The right-hand column starts at Left + 2/3 of the width. When PrintDirSign
                    ' is off, the middle column stays empty and this column starts on the date
                    ' label row.
                    x = e.MarginBounds.Left + (2 * e.MarginBounds.Width) / 3
                    format.Alignment = StringAlignment.Center
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width / 3, 22)
                    e.Graphics.DrawString("Ο/Η Β.Διευθυντής/ντρια", printfontRegular12, Brushes.Black, rect, format)
                    NextLinePosition = NextLinePosition + rect.Height

                    x = e.MarginBounds.Left
                    x = e.MarginBounds.Left + (2 * e.MarginBounds.Width) / 3
                    format.Alignment = StringAlignment.Center
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width / 3, 44)
                    ' The 44-high box lets a long name wrap to two lines. rect is then reset to
                    ' 22, so the spacing below is two rows.
                    e.Graphics.DrawString(DirectorName, printfontRegular12, Brushes.Black, rect, format)
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width / 3, 22)
                    NextLinePosition = NextLinePosition + rect.Height
                    NextLinePosition = NextLinePosition + rect.Height

                    x = e.MarginBounds.Left
                    x = e.MarginBounds.Left + (2 * e.MarginBounds.Width) / 3
                    format.Alignment = StringAlignment.Center
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width / 3, 22)
                    e.Graphics.DrawString("___________________________________________", printfontRegular12, Brushes.Black, rect, format)
                    NextLinePosition = NextLinePosition + rect.Height
                    x = e.MarginBounds.Left
                    format.Alignment = StringAlignment.Center
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 22)
                    ' This full-width rule separates the school's part of the letter from the
                    ' parent's declaration below it.
                    e.Graphics.DrawString("_______________________________________________________________________________________", printfontRegular12, Brushes.Black, rect, format)
                    NextLinePosition = NextLinePosition + rect.Height
                    NextLinePosition = NextLinePosition + rect.Height

                    x = e.MarginBounds.Left
                    format.Alignment = StringAlignment.Near
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 44)
                    e.Graphics.DrawString("Δήλωση  Γονέα / Κηδεμόνα ", printfontRegular14, Brushes.Black, rect, format)
                    NextLinePosition = NextLinePosition + rect.Height

                    x = e.MarginBounds.Left
                    format.Alignment = StringAlignment.Near
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 44)
                    e.Graphics.DrawString("Ενημερώθηκα για τα παιδαγωγικά μέτρα που επιβλήθηκαν στο παιδί μου. ", printfontRegular14, Brushes.Black, rect, format)
                    NextLinePosition = NextLinePosition + rect.Height

                    x = e.MarginBounds.Left
                    format.Alignment = StringAlignment.Near
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 44)
                    e.Graphics.DrawString("Ονοματεπώνυμο : ……………………………......................................................................... ", printfontRegular14, Brushes.Black, rect, format)
                    NextLinePosition = NextLinePosition + rect.Height

                    x = e.MarginBounds.Left
                    format.Alignment = StringAlignment.Near
                    rect = New RectangleF(x, NextLinePosition, e.MarginBounds.Width, 44)
                    e.Graphics.DrawString("Υπογραφή : ………………………………………Ημερομηνία : ………………………………......", printfontRegular14, Brushes.Black, rect, format)
                    NextLinePosition = NextLinePosition + rect.Height

                    ' Counts this letter as printed. With the skip test above, the next PrintPage
                    ' call prints the following entry.
                    LastRec2 += 1

                    ' For example, with 3 entries: after position 2, LastRec2 is 3 and 3 <= 2 is
                    ' false. HasMorePages stays False and the job ends.
                    If LastRec2 <= listtblOffences_StudentsID_toPrint.Count - 1 Then
                        e.HasMorePages = True
                        Exit Sub
                    End If
                End If
            End If

            lptabCnt += 1
        Next
        Finally
            ' Runs on every exit path, including the early Exit Sub returns and exceptions from
            ' the queries or drawing.
            DisposeAll(printfont, printfontMukleio14, printfontMukleio24, printfontSmall, printfontRegular12, printfontRegular14, printfontRegular13, printfontBold13, printfontBoldUnderline, format)
        End Try
    End Sub


End Class
