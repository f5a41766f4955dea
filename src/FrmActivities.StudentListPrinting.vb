' Prints the participant sheet for the activity selected in dgvActivities, drawing one page per
' PrintPage call. Each call reads the school settings, the activity row and its Activities_ActAM
' records. It draws the activity details on the first page only, then a numbered student table
' with an absence column, then a second table of students flagged tstWarned, and a signature block
' on every page. Pagination is carried between calls in PageNo and LastRec: LastRec counts the
' rows already printed across both tables, and each call skips that many before drawing. PageNo
' must be 1 and LastRec 0 when a job starts, or the details and the first rows are not drawn.
Imports Melvirel.MyModule
Imports System.Data.OleDb
Partial Public Class FrmActivities
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one page and sets e.HasMorePages when rows remain. Every lookup and query is rerun on
    ''' each call, so the next page resumes by position from LastRec, and that relies on the data
    ''' staying the same between pages.
    ''' </summary>
    Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Left and Top are the drawing cursor. Left is reset to the left margin after each
        ' horizontal run of cells, and Top only grows as blocks are drawn.
        Dim Left As Single = e.MarginBounds.Left
        Dim SmallFontSize As Integer = 12
        Dim FontName As String = "Arial"
        Dim SFBold As FontStyle = FontStyle.Bold
        Dim SFNormal As FontStyle = FontStyle.Regular
        Dim SFBoldUnderline = FontStyle.Bold Or FontStyle.Underline
        Dim Top As Single = e.MarginBounds.Top
        Dim RectF As RectangleF
        Dim LinesReq As Single = 0
        ' Sizes behind the names: F10Bold is 12pt bold, F15Bold 22pt bold underlined,
        ' F12BoldUnderline 12pt bold underlined, F9Regular 9pt and F12Regular 12pt.
        Dim F10Bold As Font = New Font(FontName, SmallFontSize, SFBold)
        Dim F15Bold As Font = New Font(FontName, SmallFontSize + 10, SFBoldUnderline)
        Dim F12BoldUnderline As Font = New Font(FontName, SmallFontSize, SFBoldUnderline)
        Dim F9Regular As Font = New Font(FontName, SmallFontSize - 3, SFNormal)
        Dim F12Regular As Font = New Font(FontName, SmallFontSize, SFNormal)
        Dim Br As Brush = Brushes.Black
        ' One StringFormat is shared by every DrawString below and only its Alignment is switched,
        ' so each block sets the alignment it needs before drawing. LineLimit hides any line that
        ' would only partly fit in its rectangle.
        Dim SF As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
        Dim SettingsTmp = (From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"))
        ' Without a settings row nothing is drawn and HasMorePages stays False, so the print job
        ' ends after this blank page.
        If SettingsTmp.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Return
        End If
        SF.Alignment = StringAlignment.Near
        ' The header sits 30 units above the top margin, in the margin band. The school name fills
        ' the left half of the margin width and the right-aligned year fills the right half.
        RectF = New RectangleF(Left, e.MarginBounds.Top - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString(SettingsTmp(0).SchoolName, F9Regular, Brushes.Black, RectF, SF)
        Left += RectF.Width

        SF.Alignment = StringAlignment.Far
        RectF = New RectangleF(Left, e.MarginBounds.Top - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SettingsTmp(0).SchoolYear, F9Regular, Brushes.Black, RectF, SF)

        Left = e.MarginBounds.Left

        ' The activity is the one under the grid's current row; dr(0) below needs that ID to exist
        ' in Activities_.
        Dim dr = (From Activity In Activities_ Where Activity.Item("ActivityID") = dgvActivities.CurrentRow.Cells("ActivityID").Value Select Activity)
        Dim ActName As String = dr(0).Item("ActName")
        Dim ActDesc As String = dr(0).Item("ActDesc")
        ' ActPeriod is a ';' list and only its first and last parts are printed, so "3;4;5" shows
        ' as 3 - 5 and a single "2" as 2 - 2. Each part must convert to an Integer.
        Dim ActPeriod() As String = Split(dr(0).Item("ActPeriod"), ";")
        Dim ActPeriodFrom As Integer = ActPeriod(0)
        Dim ActPeriodTo As Integer = ActPeriod(ActPeriod.Length - 1)
        ' ActDate is also a ';' list; only its first entry is ever printed.
        Dim ActDate() As String = Split(dr(0).Item("ActDate"), ";")
        Dim ActRpt As Boolean = dr(0).Item("ActRpt")
        Dim ActRptText As String = dr(0).Item("ActRptText")
        Dim ActSupervisor As String = dr(0).Item("ActSupervisor")
        ' Syndiasmoi holds the comma-separated class names from ActTmSynd. An empty field still
        ' gives one element, an empty string, which the check before the class list treats as no
        ' classes.
        Dim Syndiasmoi() As String = Split(dr(0).Item("ActTmSynd"), ",")
        ' CLng turns the grid value into a whole number before it is joined into the query text.
        ' The result has one row per student of the activity, with that student's absent flag.
        Dim strSQL As String = "Select ActAM, actAbscent From Activities_ActAM Where ActivityID = " & CLng(dgvActivities.CurrentRow.Cells("ActivityID").Value)
        Dim Student_AMs As DataTable = RunSqlAccessR(strSQL, -10, 0)
        ' AMs lists every student of the activity and Absent only those whose actAbscent is true;
        ' both are matched against Students_.AM below.
        Dim AMs = (From res In Student_AMs Select res.Item("ActAM")).ToList
        Dim Absent = (From res In Student_AMs Where res.Item("actAbscent") Select res.Item("ActAM")).ToList

        ' Classes with a student whose AM is in Absent are dropped from the printed class list.
        Dim SelTmSyndiasmoi = (From Students In Students_ Where Absent.Contains(Students.Item("AM")) Select Students.Item("Class")).Distinct
        ' Select Case True with a single case acts as an If. Each match rebuilds the array without
        ' that class, removing every copy of it.
        For Each row In SelTmSyndiasmoi
            Select Case True
                Case Syndiasmoi.Contains(row)
                    Syndiasmoi = (From item In Syndiasmoi Where item <> row).ToArray
            End Select
        Next

        ' lngNumLines starts at 1 and changes only inside the first-page block, so later pages use
        ' one-line heights. On page 1 it keeps the value of the last measurement made there, which
        ' also sizes the student header and the absence cells.
        Dim lngNumLines As Integer = 1
        ' Text longer than its rectangle is cut off and ends with an ellipsis, which is why each
        ' rectangle height below is sized from a measured line count.
        SF.Trimming = StringTrimming.EllipsisCharacter
        ' Activity details are printed only on the first page; later pages start straight with the
        ' table.
        If PageNo = 1 Then

            '----------------------------------------------------------------------------
            '                   Δραστηριότητα - vbNewLine - ActDesc
            '----------------------------------------------------------------------------
            SF.Alignment = StringAlignment.Center
            ' The line count is the measured width integer-divided by the margin width, plus one:
            ' 1200 on a 650 margin gives 1200\650+1 = 2. The title is measured with F10Bold, drawn
            ' with F15Bold, and given 44 units of height per line.
            If e.Graphics.MeasureString(ActName, F10Bold).Width > e.MarginBounds.Width Then
                lngNumLines = e.Graphics.MeasureString(ActName, F10Bold).Width \ e.MarginBounds.Width + 1
            Else
                lngNumLines = 1
            End If
            RectF = New RectangleF(Left, Top, e.MarginBounds.Width, lngNumLines * 44)
            e.Graphics.DrawString(ActName, F15Bold, Brushes.Black, RectF, SF)
            Top += RectF.Height

            '----------------------------------------------------------------------------
            '                   Δραστηριότητα - ActDesc
            '----------------------------------------------------------------------------
            SF.Alignment = StringAlignment.Near
            ' Each paragraph of ActDesc, split on vbNewLine, is measured and sized on its own at
            ' 22 units per wrapped line, so an empty paragraph still takes one line.
            Dim LineDesc = Split(ActDesc, vbNewLine)
            For Each Item In LineDesc
                If e.Graphics.MeasureString(Item, F10Bold).Width > e.MarginBounds.Width Then
                    lngNumLines = e.Graphics.MeasureString(Item, F10Bold).Width \ e.MarginBounds.Width + 1
                Else
                    lngNumLines = 1
                End If
                RectF = New RectangleF(Left, Top, e.MarginBounds.Width, lngNumLines * 22)
                e.Graphics.DrawString(Item, F10Bold, Brushes.Black, RectF, SF)
                Top += RectF.Height
            Next


            '----------------------------------------------------------------------------
            '                   Ημερομηνία         
            '----------------------------------------------------------------------------
            If ActRpt = False Then
                ' A non-repeating activity shows only the first ActDate entry, as a long date with
                ' the current culture's day and month names; CDate needs that entry to parse.
                SF.Alignment = StringAlignment.Near
                RectF = New RectangleF(Left, Top, 150, 22)
                e.Graphics.DrawString("Ημερομηνία: ", F12Regular, Brushes.Black, RectF, SF)
                RectF = New RectangleF(Left + RectF.Width, Top, 300, 22)
                e.Graphics.DrawString(CDate(ActDate(0)).ToString("dddd, dd MMMM yyyy"), F12BoldUnderline, Brushes.Black, RectF, SF)
                Top += RectF.Height
                Left = e.MarginBounds.Left
            Else
                '----------------------------------------------------------------------------
                '                   ActRptText            
                '----------------------------------------------------------------------------
                SF.Alignment = StringAlignment.Near
                ' A repeating activity shows ActRptText instead of a date, wrapped with the same
                ' line-count rule as the title.
                If e.Graphics.MeasureString(ActRptText, F12BoldUnderline).Width > e.MarginBounds.Width Then
                    lngNumLines = e.Graphics.MeasureString(ActRptText, F12BoldUnderline).Width \ e.MarginBounds.Width + 1
                Else
                    lngNumLines = 1
                End If
                RectF = New RectangleF(Left, Top, e.MarginBounds.Width, lngNumLines * 22)
                e.Graphics.DrawString(ActRptText, F12BoldUnderline, Brushes.Black, RectF, SF)
                Top += RectF.Height
            End If


            '----------------------------------------------------------------------------
            '                   Περίοδος
            '----------------------------------------------------------------------------
            SF.Alignment = StringAlignment.Near
            ' Label and value share one row: the label is 150 wide and the 100-wide value follows
            ' right after it.
            RectF = New RectangleF(Left, Top, 150, 22)
            e.Graphics.DrawString("Περίοδος: ", F12Regular, Brushes.Black, RectF, SF)

            SF.Alignment = StringAlignment.Near
            RectF = New RectangleF(Left + RectF.Width, Top, 100, 22)
            e.Graphics.DrawString(ActPeriodFrom & " - " & ActPeriodTo, F12BoldUnderline, Brushes.Black, RectF, SF)
            Top += RectF.Height

            '----------------------------------------------------------------------------
            '                   Συμμετέχει ολόκληρο το τμήμα
            '----------------------------------------------------------------------------
            If Syndiasmoi.Count > 0 Then
                ' An empty ActTmSynd prints no class line. Neither does a list whose classes were
                ' all dropped because of absences.
                If Syndiasmoi(0) <> "" Then
                    ' TotalClasses counts the distinct classes that have at least one student with
                    ' a StudentChoices row. When Syndiasmoi has as many entries (say 12 and 12),
                    ' the whole-school sentence replaces the list. Only the counts are compared,
                    ' not the names.
                    Dim TotalClasses = (From Students In Students_ Join StudentChoices In StudentChoices_
                                        On Students.Item("StudentID") Equals StudentChoices.Item("StudentID")
                                        Select Students.Item("Class")).Distinct
                    If Syndiasmoi.Count = TotalClasses.Count Then
                        SF.Alignment = StringAlignment.Near
                        RectF = New RectangleF(Left, Top, e.MarginBounds.Width, 22)
                        e.Graphics.DrawString("Στη δραστηριότητα συμμετέχει ολόκληρο το σχολείο.", F10Bold, Brushes.Black, RectF, SF)
                    Else

                        '----------------------------------------------------------------------------
                        '                   Συμμετέχουν οι τάξεις
                        '----------------------------------------------------------------------------
                        SF.Alignment = StringAlignment.Near
                        RectF = New RectangleF(Left, Top, 350, 22)
                        e.Graphics.DrawString("Στη δραστηριότητα συμμετέχουν τα τμήματα: ", F12Regular, Brushes.Black, RectF, SF)

                        '----------------------------------------------------------------------------
                        '                   Συμμετέχουν οι τάξεις
                        '----------------------------------------------------------------------------
                        Dim tmpInt As Integer = Left + RectF.Width
                        Dim tmpWidth As Integer
                        ' Class names flow left to right after the 350-wide label, each cell
                        ' max(length*15, 40) wide: "Β1" gets 40 and "Γ12" gets 45.
                        For Each AClass In Syndiasmoi
                            tmpWidth = Math.Max(AClass.Length * 15, 40)
                            RectF = New RectangleF(tmpInt, Top, tmpWidth, 22)
                            tmpInt += RectF.Width
                            ' The running x is compared with MarginBounds.Width itself. With a
                            ' left margin of 100 and a width of 650, a class whose end would pass
                            ' 650 is redrawn at the left edge of a new 22-unit row.
                            If tmpInt > e.MarginBounds.Width Then
                                tmpInt = Left
                                Top += RectF.Height
                                RectF = New RectangleF(tmpInt, Top, tmpWidth, 22)
                                tmpInt += RectF.Width
                            End If
                            e.Graphics.DrawString(AClass, F12BoldUnderline, Brushes.Black, RectF, SF)
                        Next
                    End If
                    ' Moves Top below the last class row or below the whole-school sentence.
                    Top += RectF.Height
                End If
            End If

            '----------------------------------------------------------------------------
            '                   Συμμετέχουν οι μαθητές
            '----------------------------------------------------------------------------
        End If

        Dim selStudents = (From Students In Students_ Where AMs.Contains(Students.Item("AM")) Order By Students.Item("Class") Select Students.Item("AM"))
        ' Students of the activity, sorted by class, last name, first name and AM. Each page
        ' reruns this query and skips rows by position, so this full sort keeps a row from being
        ' printed twice or skipped across pages.
        Dim MathtesKatavoliHs = (From Students In Students_ Where AMs.Contains(Students.Item("AM")) Order By Students.Item("Class"), Students.Item("LastName"), Students.Item("FirstName"), Students.Item("AM") Select AM = Students.Item("AM"), FirstName = Students.Item("FirstName"), LastName = Students.Item("LastName"), [Class] = Students.Item("Class"))

        ' The heading appears only on page 1, and only when the activity has students.
        If PageNo = 1 And MathtesKatavoliHs.Count > 0 Then
            SF.Alignment = StringAlignment.Near
            RectF = New RectangleF(Left, Top, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("Στη δραστηριότητα συμμετέχουν οι μαθητές:", F12Regular, Brushes.Black, RectF, SF)
            Top += RectF.Height
        End If
        ' This RectF only serves to move Top down by one 22-unit gap before the table.
        RectF = New RectangleF(Left, Top, 60, 22)
        Top += RectF.Height

        SF.Alignment = StringAlignment.Near
        ' TmpRec is the 1-based position of a row across both tables. Rows with TmpRec at or below
        ' LastRec were drawn on earlier pages.
        Dim TmpRec As Integer = 0
        ' The header is drawn only while student rows remain, so a page that continues only the
        ' test list starts without it.
        If MathtesKatavoliHs.Count > LastRec Then
            ' Header cells are lngNumLines*30 tall, with the white label in a 22-high box 4 units
            ' lower. The columns are 40, 60, 50, 180 and 180 wide.
            RectF = New RectangleF(Left, Top, 40, lngNumLines * 30)
            e.Graphics.FillRectangle(Brushes.Gray, RectF)
            e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
            SF.Alignment = StringAlignment.Center
            RectF = New RectangleF(Left, Top + 4, 40, lngNumLines * 22)
            e.Graphics.DrawString("A/A", F10Bold, Brushes.White, RectF, SF)
            Left += RectF.Width

            RectF = New RectangleF(Left, Top, 60, lngNumLines * 30)
            e.Graphics.FillRectangle(Brushes.Gray, RectF)
            e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
            RectF = New RectangleF(Left, Top + 4, 60, lngNumLines * 22)
            e.Graphics.DrawString("Τμήμα", F10Bold, Brushes.White, RectF, SF)
            SF.Alignment = StringAlignment.Center
            Left += RectF.Width

            RectF = New RectangleF(Left, Top, 50, lngNumLines * 30)
            e.Graphics.FillRectangle(Brushes.Gray, RectF)
            e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
            RectF = New RectangleF(Left, Top + 4, 50, lngNumLines * 22)
            e.Graphics.DrawString("ΑΜ", F10Bold, Brushes.White, RectF, SF)
            Left += RectF.Width

            RectF = New RectangleF(Left, Top, 180, lngNumLines * 30)
            e.Graphics.FillRectangle(Brushes.Gray, RectF)
            e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
            RectF = New RectangleF(Left, Top + 4, 180, lngNumLines * 22)
            e.Graphics.DrawString("Επίθετο", F10Bold, Brushes.White, RectF, SF)
            Left += RectF.Width

            RectF = New RectangleF(Left, Top, 180, lngNumLines * 30)
            e.Graphics.FillRectangle(Brushes.Gray, RectF)
            e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
            RectF = New RectangleF(Left, Top + 4, 180, lngNumLines * 22)
            e.Graphics.DrawString("Όνομα", F10Bold, Brushes.White, RectF, SF)

            Dim columns As Integer = 3
            ' The three extra columns share what is left up to the right margin. With a margin
            ' Left of 100 and Width of 650, Left is 430 here and the name cell is 180 wide, so
            ' (650-430-180+100)/3 = 46.67, which becomes 47 when assigned to Integer.
            Dim width As Integer = (e.MarginBounds.Width - Left - RectF.Width + e.MarginBounds.Left) / columns
            For i = 1 To columns
                Left += RectF.Width
                RectF = New RectangleF(Left, Top, width, lngNumLines * 30)
                e.Graphics.FillRectangle(Brushes.Gray, RectF)
                e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                ' Only the first extra column gets a title, the absence one; the other two are
                ' drawn blank.
                If i = 1 Then
                    e.Graphics.DrawString("Απών", F10Bold, Brushes.White, RectF, SF)
                End If
            Next

            Left = e.MarginBounds.Left
            ' This RectF only carries the header height, so Top moves below the header.
            RectF = New RectangleF(Left, Top, 30, lngNumLines * 30)
            Top += RectF.Height

        End If


        For Each myrow In MathtesKatavoliHs
            TmpRec = TmpRec + 1
            ' Rows printed on earlier pages are still counted but not drawn.
            If LastRec < TmpRec Then
                Left = e.MarginBounds.Left
                SF.Alignment = StringAlignment.Center
                RectF = New RectangleF(Left, Top, 40, 22)
                e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                e.Graphics.DrawString(TmpRec, F10Bold, Brushes.Black, RectF, SF)
                Left += RectF.Width

                SF.Alignment = StringAlignment.Center
                RectF = New RectangleF(Left, Top, 60, 22)
                e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                e.Graphics.DrawString(myrow.Class, F10Bold, Brushes.Black, RectF, SF)
                Left += RectF.Width

                SF.Alignment = StringAlignment.Center
                RectF = New RectangleF(Left, Top, 50, 22)
                e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                e.Graphics.DrawString(myrow.AM, F10Bold, Brushes.Black, RectF, SF)
                Left += RectF.Width

                SF.Alignment = StringAlignment.Near
                RectF = New RectangleF(Left, Top, 180, 22)
                e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                e.Graphics.DrawString(myrow.LastName, F10Bold, Brushes.Black, RectF, SF)
                Left += RectF.Width

                SF.Alignment = StringAlignment.Near
                RectF = New RectangleF(Left, Top, 180, 22)
                e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                e.Graphics.DrawString(myrow.FirstName, F10Bold, Brushes.Black, RectF, SF)

                Dim columns As Integer = 3
                Dim width As Integer = (e.MarginBounds.Width - Left - RectF.Width + e.MarginBounds.Left) / columns
                For i = 1 To columns
                    Left += RectF.Width
                    ' The extra cells are lngNumLines*22 tall while the rest of the row is 22. On
                    ' page 1 they grow if the last measurement above gave more than one line.
                    RectF = New RectangleF(Left, Top, width, lngNumLines * 22)
                    e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)

                    If i = 1 Then
                        ' The flag is looked up again in Student_AMs by AM. absentFlags(0) takes
                        ' the first matching record, and a true flag prints an X.
                        Dim absentFlags = (From res In Student_AMs Where res.Item("ActAM") = myrow.AM Select res.Item("actAbscent"))
                        If absentFlags(0) Then
                            SF.Alignment = StringAlignment.Center
                            e.Graphics.DrawString("X", F10Bold, Brushes.Black, RectF, SF)
                            SF.Alignment = StringAlignment.Near
                        End If
                    End If
                Next


                ' Left is at the start of the third extra column here. This box runs from there to
                ' the right margin, so the row ends at the margin however width was rounded.
                RectF = New RectangleF(Left, Top, e.MarginBounds.Width - Left + e.MarginBounds.Left, 22)
                e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)

                Left += RectF.Width
                Top += RectF.Height
                ' Checked after each row: once Top passes Bottom-77 the page ends. A row drawn
                ' after a passed check ends by Bottom-55, above the signature name at Bottom-50.
                ' LastRec records how far this page got, for the next call.
                If Top > e.MarginBounds.Bottom - 77 Then
                    e.HasMorePages = True
                    PageNo += 1
                    LastRec = TmpRec
                    Exit For
                End If
            End If
        Next
        Left = e.MarginBounds.Left
        ' The test list starts only after every student row has been printed.
        If e.HasMorePages = False Then
            '----------------------------------------------------------------------------
            '                   Μαθητές με διαγώνισμα
            '----------------------------------------------------------------------------
            strSQL = "SELECT Class, AM, LastName, FirstName FROM Students where AM IN (SELECT ActAM FROM Activities_ActAM where ActivityID=" & CLng(dgvActivities.CurrentRow.Cells("ActivityID").Value) & " AND tstWarned=1) ORDER BY Class, LastName, FirstName, AM"
            Dim tblStudents As DataTable = RunSqlAccessR(strSQL, -10, 0)
            If tblStudents.Rows.Count > 0 Then
                ' One blank row separates the two tables.
                Top += RectF.Height
                ' With less than 144 units left above the bottom margin, the whole list moves to a
                ' new page. LastRec then equals the number of students, so the next call skips all
                ' of them and draws no student header.
                If Top > e.MarginBounds.Bottom - 144 Then
                    e.HasMorePages = True
                    PageNo += 1
                    LastRec = TmpRec
                Else
                    SF.Alignment = StringAlignment.Near
                    RectF = New RectangleF(Left, Top, e.MarginBounds.Width, 22)
                    e.Graphics.DrawString("Οι παρακάτω μαθητές έχουν διαγώνισμα κατά τη διάρκεια της δραστηριότητας.", F12Regular, Brushes.Black, RectF, SF)
                    Top += RectF.Height

                    ' Same header layout as the student table, but the extra columns carry no
                    ' title.
                    RectF = New RectangleF(Left, Top, 40, lngNumLines * 30)
                    e.Graphics.FillRectangle(Brushes.Gray, RectF)
                    e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                    SF.Alignment = StringAlignment.Center
                    RectF = New RectangleF(Left, Top + 4, 40, lngNumLines * 22)
                    e.Graphics.DrawString("A/A", F10Bold, Brushes.White, RectF, SF)
                    Left += RectF.Width

                    RectF = New RectangleF(Left, Top, 60, lngNumLines * 30)
                    e.Graphics.FillRectangle(Brushes.Gray, RectF)
                    e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                    RectF = New RectangleF(Left, Top + 4, 60, lngNumLines * 22)
                    e.Graphics.DrawString("Τμήμα", F10Bold, Brushes.White, RectF, SF)
                    SF.Alignment = StringAlignment.Center
                    Left += RectF.Width

                    RectF = New RectangleF(Left, Top, 50, lngNumLines * 30)
                    e.Graphics.FillRectangle(Brushes.Gray, RectF)
                    e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                    RectF = New RectangleF(Left, Top + 4, 50, lngNumLines * 22)
                    e.Graphics.DrawString("ΑΜ", F10Bold, Brushes.White, RectF, SF)
                    Left += RectF.Width

                    RectF = New RectangleF(Left, Top, 180, lngNumLines * 30)
                    e.Graphics.FillRectangle(Brushes.Gray, RectF)
                    e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                    RectF = New RectangleF(Left, Top + 4, 180, lngNumLines * 22)
                    e.Graphics.DrawString("Επίθετο", F10Bold, Brushes.White, RectF, SF)
                    Left += RectF.Width

                    RectF = New RectangleF(Left, Top, 180, lngNumLines * 30)
                    e.Graphics.FillRectangle(Brushes.Gray, RectF)
                    e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                    RectF = New RectangleF(Left, Top + 4, 180, lngNumLines * 22)
                    e.Graphics.DrawString("Όνομα", F10Bold, Brushes.White, RectF, SF)

                    Dim columns As Integer = 3
                    ' Same share-the-remainder width rule as the student header.
                    Dim width As Integer = (e.MarginBounds.Width - Left - RectF.Width + e.MarginBounds.Left) / columns
                    For i = 1 To columns
                        Left += RectF.Width
                        RectF = New RectangleF(Left, Top, width, lngNumLines * 30)
                        e.Graphics.FillRectangle(Brushes.Gray, RectF)
                        e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                    Next

                    Left = e.MarginBounds.Left
                    RectF = New RectangleF(Left, Top, 30, lngNumLines * 30)
                    Top += RectF.Height

                    ' TmpRec keeps counting past the student rows, so LastRec covers both tables.
                    ' A continuation page redraws this heading and header before the remaining
                    ' rows.
                    For Each myrow As DataRow In tblStudents.Rows
                        TmpRec = TmpRec + 1
                        If LastRec < TmpRec Then

                            Left = e.MarginBounds.Left
                            SF.Alignment = StringAlignment.Center
                            RectF = New RectangleF(Left, Top, 40, 22)
                            e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                            ' Numbering restarts at 1: with 20 students, the fifth test row has
                            ' TmpRec 25 and shows 5.
                            e.Graphics.DrawString(TmpRec - MathtesKatavoliHs.Count, F10Bold, Brushes.Black, RectF, SF)
                            Left += RectF.Width

                            SF.Alignment = StringAlignment.Center
                            RectF = New RectangleF(Left, Top, 60, 22)
                            e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                            e.Graphics.DrawString(myrow.Item("Class"), F10Bold, Brushes.Black, RectF, SF)
                            Left += RectF.Width

                            SF.Alignment = StringAlignment.Center
                            RectF = New RectangleF(Left, Top, 50, 22)
                            e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                            e.Graphics.DrawString(myrow.Item("AM"), F10Bold, Brushes.Black, RectF, SF)
                            Left += RectF.Width

                            SF.Alignment = StringAlignment.Near
                            RectF = New RectangleF(Left, Top, 180, 22)
                            e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                            e.Graphics.DrawString(myrow.Item("LastName"), F10Bold, Brushes.Black, RectF, SF)
                            Left += RectF.Width

                            SF.Alignment = StringAlignment.Near
                            RectF = New RectangleF(Left, Top, 180, 22)
                            e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                            e.Graphics.DrawString(myrow.Item("FirstName"), F10Bold, Brushes.Black, RectF, SF)

                            ' Reuses columns and width from the header above; these cells stay
                            ' empty.
                            For i = 1 To columns
                                Left += RectF.Width
                                RectF = New RectangleF(Left, Top, width, lngNumLines * 22)
                                e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)
                            Next


                            RectF = New RectangleF(Left, Top, e.MarginBounds.Width - Left + e.MarginBounds.Left, 22)
                            e.Graphics.DrawRectangle(Pens.Black, RectF.Left, RectF.Top, RectF.Width, RectF.Height)

                            Left += RectF.Width
                            Top += RectF.Height
                            ' Same page-break rule as the student rows. The next call skips
                            ' everything up to LastRec and resumes within this list.
                            If Top > e.MarginBounds.Bottom - 77 Then
                                e.HasMorePages = True
                                PageNo += 1
                                LastRec = TmpRec
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
            Left = e.MarginBounds.Left
        End If


        '----------------------------------------------------------------------------
        '                   Υπογραφή εκπαιδευτικού
        '----------------------------------------------------------------------------
        Dim Users = (From tblUsers In tblUsers_
                     Where tblUsers("xGUID") = My.Settings.xGUID
                     Select userSpecialty = tblUsers("userSpecialty"), userFirstName = tblUsers("userFirstName"), userLastName = tblUsers("userLastName"))
        ' The signature uses the user in tblUsers_ whose xGUID matches My.Settings, and Users(0)
        ' needs such a row. It is drawn on every page: the name at Bottom-50 and the signature
        ' line at the bottom margin edge.
        SF.Alignment = StringAlignment.Center
        RectF = New RectangleF(e.MarginBounds.Right - 200, e.MarginBounds.Bottom - 50, 200, 22)
        e.Graphics.DrawString(Users(0).userFirstName & " " & Users(0).userLastName, F10Bold, Brushes.Black, RectF, SF)
        Top += RectF.Height
        SF.Alignment = StringAlignment.Center
        RectF = New RectangleF(e.MarginBounds.Right - 200, e.MarginBounds.Bottom, 200, 22)
        e.Graphics.DrawString("___________________", F10Bold, Brushes.Black, RectF, SF)
        Top += RectF.Height
    End Sub

End Class
