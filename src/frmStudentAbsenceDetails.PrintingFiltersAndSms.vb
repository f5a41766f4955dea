' Prints a student's absence grid as a paged landscape report, moves two date pickers by week or
' by date range so that the grid is refreshed through ShowDGV, and writes an SMS that sums up the
' absences. PrintStudentAbsenceDetails resets PageNo and LastRec and hands a PrintDocument to
' PrintDocument2_PrintPage. That handler reads DataGridView2 and the form's labels, and uses those
' two fields to resume on each following page. The date handlers work together: rbWeek snaps
' dtpFrom to a Monday, dtpFrom_ValueChanged then sets dtpTo to the Friday, and handlers are
' detached while both pickers are set in code so the grid is not refreshed part way. The SMS
' button queries the Absence table for the shown range and opens frmSMS only when CheckNode
' reports the student's name in its contacts tree.
Partial Class frmStudentAbsenceDetails
    Inherits System.Windows.Forms.Form

    Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' Eight period columns are printed when the first settings row has a non-empty "days8"
        ' value, otherwise seven; this count drives the font size, the header loop and the per-row
        ' cell loop below.
        Dim HowManyPeriodsExist As Integer = If((From Settings In Settings_ Select Settings("days8")).ElementAtOrDefault(0) <> "", 8, 7)

        Dim MyLeft As Single = e.MarginBounds.Left
        Const NormalFontSize As Integer = 12

        Dim FontName As String = "Arial"

        'Define the FontStyle
        Const MyStyle As FontStyle = FontStyle.Regular
        Const MyStyleBold As FontStyle = FontStyle.Bold
        Const MyStyleBoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim MyTop As Single = e.MarginBounds.Top

        Dim MyRectangle As RectangleF

        Dim MyLeftPreviousCaption As Single = 0

        Dim BaseFont As New Font(FontName, NormalFontSize - 1, MyStyleBold)
        Dim TitleFont As New Font(FontName, NormalFontSize + 10, MyStyleBoldUnderline)
        Dim HeaderFont As New Font(FontName, NormalFontSize, MyStyleBoldUnderline)
        Dim SubHeadingFont As New Font(FontName, NormalFontSize, MyStyle)
        Dim TextFont As Font
        ' With eight periods each column is narrower, so the body text drops to 8pt instead of
        ' 9pt.
        If HowManyPeriodsExist = 7 Then
            TextFont = New Font(FontName, NormalFontSize - 3, MyStyle)
        Else
            TextFont = New Font(FontName, NormalFontSize - 4, MyStyle)
        End If

        Dim BorderText As New Font(FontName, NormalFontSize - 3, MyStyleBold)
        Dim FontBrush As Brush = Brushes.Black

        Dim RowHeight As Integer

        RowHeight = 1

        ' LineLimit draws only whole lines and EllipsisCharacter cuts text that overflows, so
        ' every string stays inside its fixed-size rectangle instead of spilling into the next
        ' cell; all text is centred vertically.
        Dim sF As New StringFormat(StringFormatFlags.LineLimit)
        sF.Trimming = StringTrimming.EllipsisCharacter
        sF.LineAlignment = StringAlignment.Center

        'School Name & YEAR
        Dim SchoolNameAndYear = (From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"))
        ' Without a settings row there is no school name or year to print, so the fonts are
        ' released through DisposeAll and the handler returns without setting HasMorePages, which
        ' ends printing.
        If SchoolNameAndYear.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(BaseFont, TitleFont, HeaderFont, SubHeadingFont, TextFont, BorderText)
            Exit Sub
        Else
            sF.Alignment = StringAlignment.Near
            ' The school line is drawn in the top margin, 30 units above the margin box, on every
            ' page; the left half holds the name and the right half holds the year, right-aligned.
            MyRectangle = New RectangleF(MyLeft, e.MarginBounds.Top - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString(SchoolNameAndYear(0).SchoolName, TextFont, Brushes.Black, MyRectangle, sF)
            'Move right
            MyLeft = MyLeft + MyRectangle.Width


            sF.Alignment = StringAlignment.Far
            MyRectangle = New RectangleF(MyLeft, e.MarginBounds.Top - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolNameAndYear(0).SchoolYear, TextFont, Brushes.Black, MyRectangle, sF)
        End If
        MyLeft = e.MarginBounds.Left
        ' The title, student details, totals and date range appear only on the first page; later
        ' pages start directly with the column header.
        If PageNo = 1 Then

            sF.Alignment = StringAlignment.Center

            MyRectangle = New RectangleF(MyLeft, MyTop, e.MarginBounds.Width, 44)
            e.Graphics.DrawString("ΚΑΤΑΣΤΑΣΗ ΑΠΟΥΣΙΩΝ ΜΑΘΗΤΗ", TitleFont, Brushes.Black, MyRectangle, sF)
            'Move up
            MyTop += MyRectangle.Height

            sF.Alignment = StringAlignment.Near


            'Line1 Student Details
            MyRectangle = New RectangleF(MyLeft, MyTop, 140, RowHeight * 22)
            e.Graphics.DrawString("Στοιχεία Μαθητή: ", SubHeadingFont, Brushes.Black, MyRectangle, sF)
            'Move right
            MyLeft = MyLeft + MyRectangle.Width

            Dim FullStudentDetails = lblAM.Text + " " + lblLastName.Text + " " + lblFirstName.Text + "(Τμήμα: " + lblClass.Text + ")"

            ' The width runs from the current x to the right margin, so the details take whatever
            ' space is left after the 140-unit caption.
            MyRectangle = New RectangleF(MyLeft, MyTop, e.MarginBounds.Width - MyLeft + e.MarginBounds.Left, RowHeight * 22)
            e.Graphics.DrawString(FullStudentDetails, BaseFont, Brushes.Black, MyRectangle, sF)
            MyLeft = e.MarginBounds.Left
            'Move up  

            MyTop += MyRectangle.Height

            ' When entries are limited to the current teacher, the totals are not printed and the
            ' teacher's name is shown instead.
            If Not chkCurrentTeacherOnly.Checked Then
                'Total Absences

                'Σύνολο Απουσιών (Καθυστερήσεις)
                MyRectangle = New RectangleF(MyLeft, MyTop, 340, 22)
                e.Graphics.DrawString("Σύνολο Απουσιών (Συμπ. καθυστερήσεων): ", SubHeadingFont, Brushes.Black, MyRectangle, sF)
                'Move right
                MyLeft = MyLeft + MyRectangle.Width

                MyRectangle = New RectangleF(MyLeft, MyTop, 50, 22)
                e.Graphics.DrawString(lbltotAbs.Text, BaseFont, Brushes.Black, MyRectangle, sF)
                'Move right
                MyLeft = MyLeft + MyRectangle.Width

                ' The breakdown joins each caption label with its value label, so what prints
                ' follows the captions shown on screen.
                Dim UnjSt = "(" + Label10.Text + lblUnjustified.Text + ", " + Label11.Text + lblJustified.Text
                Dim JustSt0 = Label13.Text + lblJustifyDoctor.Text
                Dim JustSt1 = Label15.Text + lblJustifyParent.Text
                Dim JustSt2 = Label14.Text + lblExpelled.Text
                Dim JustStTot = JustSt0 + " " + JustSt1 + " " + JustSt2 + ")"
                Dim NotClassSt = ", " + Label16.Text + lblNotClassified.Text + ")"

                MyRectangle = New RectangleF(MyLeft, MyTop, 100, 22)
                e.Graphics.DrawString(UnjSt, SubHeadingFont, Brushes.Black, MyRectangle, sF)
                'Move right
                MyLeft = MyLeft + MyRectangle.Width

                MyRectangle = New RectangleF(MyLeft, MyTop, 130, 22)
                e.Graphics.DrawString(JustStTot, TextFont, Brushes.Black, MyRectangle, sF)
                'Move right
                MyLeft = MyLeft + MyRectangle.Width

                MyRectangle = New RectangleF(MyLeft, MyTop, 100, 22)
                e.Graphics.DrawString(NotClassSt, SubHeadingFont, Brushes.Black, MyRectangle, sF)

                'Move up  
                MyTop += MyRectangle.Height
                'Move to the left
                MyLeft = e.MarginBounds.Left

                'Delays
                MyRectangle = New RectangleF(MyLeft, MyTop, 130, 22)
                e.Graphics.DrawString("Καθυστερήσεις: ", SubHeadingFont, Brushes.Black, MyRectangle, sF)
                'Move right
                MyLeft = MyLeft + MyRectangle.Width

                MyRectangle = New RectangleF(MyLeft, MyTop, 50, 22)
                e.Graphics.DrawString(lblTotDel.Text, BaseFont, Brushes.Black, MyRectangle, sF)

                'Move up  
                MyTop += MyRectangle.Height
                'Move to the left
                MyLeft = e.MarginBounds.Left

                'Periods not available
                MyRectangle = New RectangleF(MyLeft, MyTop, 365, 22)
                e.Graphics.DrawString("Περίοδοι για τις οποίες δεν υπάρχουν στοιχεία: ", SubHeadingFont, Brushes.Black, MyRectangle, sF)
                'Move right
                MyLeft = MyLeft + MyRectangle.Width

                MyRectangle = New RectangleF(MyLeft, MyTop, 50, 22)
                e.Graphics.DrawString(lblUnc.Text, BaseFont, Brushes.Black, MyRectangle, sF)
                'Move up  
                MyTop += MyRectangle.Height

                'Delays < min
                If lblDelay2Count.Visible Then
                    'Move to the left
                    MyLeft = e.MarginBounds.Left

                    MyRectangle = New RectangleF(MyLeft, MyTop, 365, 22)
                    e.Graphics.DrawString("Καθυστερήσεις < ορίου (δεν συμπ. πιο πάνω): ", SubHeadingFont, Brushes.Black, MyRectangle, sF)
                    'Move right
                    MyLeft = MyLeft + MyRectangle.Width

                    MyRectangle = New RectangleF(MyLeft, MyTop, 50, 22)
                    e.Graphics.DrawString(lblDelay2Count.Text, BaseFont, Brushes.Black, MyRectangle, sF)
                    'Move up  
                    MyTop += MyRectangle.Height
                End If

                'Move to the left
                MyLeft = e.MarginBounds.Left
            Else
                MyRectangle = New RectangleF(MyLeft, MyTop, 470, 22)
                e.Graphics.DrawString("Εμφανίζονται μόνο οι καταχωρήσεις που έγιναν από τον/την: ", SubHeadingFont, Brushes.Black, MyRectangle, sF)
                'Move right
                MyLeft = MyLeft + MyRectangle.Width

                MyRectangle = New RectangleF(MyLeft, MyTop, e.MarginBounds.Width - MyLeft + e.MarginBounds.Left, 22)
                e.Graphics.DrawString(TeacherName, BaseFont, Brushes.Black, MyRectangle, sF)
                'Move up  
                MyTop += MyRectangle.Height
                'Move to the left
                MyLeft = e.MarginBounds.Left

            End If
            ' Both dates of the range use the current culture's long weekday and month names with
            ' the day number and year.
            MyRectangle = New RectangleF(MyLeft, MyTop, 370, 22)
            e.Graphics.DrawString("Εμφανίζονται οι καταχωρήσεις για την περίοδο: ", SubHeadingFont, Brushes.Black, MyRectangle, sF)
            'Move right
            MyLeft = MyLeft + MyRectangle.Width


            MyRectangle = New RectangleF(MyLeft, MyTop, 270, 22)
            e.Graphics.DrawString(dtpFrom.Value.ToString("dddd, dd MMMM yyyy"), BaseFont, Brushes.Black, MyRectangle, sF)
            'Move right
            MyLeft = MyLeft + MyRectangle.Width

            MyRectangle = New RectangleF(MyLeft, MyTop, 100, 22)
            e.Graphics.DrawString(" μέχρι ", BaseFont, Brushes.Black, MyRectangle, sF)
            'Move right
            MyLeft = MyLeft + MyRectangle.Width

            MyRectangle = New RectangleF(MyLeft, MyTop, 270, 22)
            e.Graphics.DrawString(dtpTo.Value.ToString("dddd, dd MMMM yyyy"), BaseFont, Brushes.Black, MyRectangle, sF)


            'Move to the left
            MyLeft = e.MarginBounds.Left
            'Move up  
            MyTop += MyRectangle.Height
        End If

        'Draw Header

        MyRectangle = New RectangleF(MyLeft, MyTop, 35, RowHeight * 44)
        e.Graphics.FillRectangle(Brushes.Gray, MyRectangle)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        sF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Α/Α", BaseFont, Brushes.White, MyRectangle, sF)
        sF.Alignment = StringAlignment.Center
        'Move right
        MyLeft = MyLeft + MyRectangle.Width

        MyRectangle = New RectangleF(MyLeft, MyTop, 70, RowHeight * 44)
        e.Graphics.FillRectangle(Brushes.Gray, MyRectangle)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        e.Graphics.DrawString("Ημέρα", BaseFont, Brushes.White, MyRectangle, sF)
        'Move right
        MyLeft = MyLeft + MyRectangle.Width

        MyRectangle = New RectangleF(MyLeft, MyTop, 70, RowHeight * 44)
        e.Graphics.FillRectangle(Brushes.Gray, MyRectangle)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        e.Graphics.DrawString("Ημ/νία", BaseFont, Brushes.White, MyRectangle, sF)
        'Move right
        MyLeft = MyLeft + MyRectangle.Width

        ' Example: landscape A4 is 1169 hundredths of an inch wide. Taking off the 45+45 margins
        ' leaves 1079, and after 175 units for the fixed columns 904 remain, so each of 8 periods
        ' gets 113 units, or about 129 with 7.
        Dim MyRemainingWidth As Integer = e.MarginBounds.Width - MyLeft + e.MarginBounds.Left
        'Periods Header
        Dim Period As Integer
        For Period = 1 To HowManyPeriodsExist
            MyRectangle = New RectangleF(MyLeft, MyTop, MyRemainingWidth / HowManyPeriodsExist, RowHeight * 44)
            e.Graphics.FillRectangle(Brushes.Gray, MyRectangle)
            e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
            e.Graphics.DrawString(Period & "η Περ.", BaseFont, Brushes.White, MyRectangle, sF)
            'Move right
            MyLeft = MyLeft + MyRectangle.Width


        Next

        'Move to the left

        MyLeft = e.MarginBounds.Left
        'Move up  

        MyRectangle = New RectangleF(MyLeft, MyTop, 30, RowHeight * 44)
        MyTop += MyRectangle.Height

        'Absences
        Dim rec As Integer
        ' rec counts every grid row from the top on every page. Rows with rec up to LastRec were
        ' printed on earlier pages and are skipped, so drawing resumes where the last page
        ' stopped.
        rec = 0
        For Each row As DataGridViewRow In DataGridView2.Rows
            rec += 1

            If LastRec < rec Then

                sF.Alignment = StringAlignment.Center

                'Α/Α
                MyRectangle = New RectangleF(MyLeft, MyTop, 35, RowHeight * 88)
                e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
                e.Graphics.DrawString(row.Cells("A/A").Value, TextFont, Brushes.Black, MyRectangle, sF)

                sF.Alignment = StringAlignment.Near
                'Move right
                MyLeft = MyLeft + MyRectangle.Width

                'Ημέρα
                MyRectangle = New RectangleF(MyLeft, MyTop, 70, RowHeight * 88)
                e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
                e.Graphics.DrawString(row.Cells("Ημέρα").Value, TextFont, Brushes.Black, MyRectangle, sF)
                'Move right
                MyLeft = MyLeft + MyRectangle.Width

                sF.Alignment = StringAlignment.Center
                'Ημ/νίa
                MyRectangle = New RectangleF(MyLeft, MyTop, 70, RowHeight * 88)
                e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
                e.Graphics.DrawString(row.Cells("Ημ/νία").Value, TextFont, Brushes.Black, MyRectangle, sF)
                'Move right
                MyLeft = MyLeft + MyRectangle.Width
                sF.Alignment = StringAlignment.Near

                'PERIODS
                For Period = 1 To HowManyPeriodsExist
                    MyRectangle = New RectangleF(MyLeft, MyTop, MyRemainingWidth / HowManyPeriodsExist, RowHeight * 88)
                    e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
                    ' Empty period cells come back as DBNull and print as blank.
                    e.Graphics.DrawString(If(Not IsDBNull(row.Cells(Period & "η Περ.").Value), row.Cells(Period & "η Περ.").Value, ""), TextFont, Brushes.Black, MyRectangle, sF)
                    'Move right
                    MyLeft = MyLeft + MyRectangle.Width
                Next
                'Move to the left
                MyLeft = e.MarginBounds.Left
                'Move UP
                MyTop = MyTop + MyRectangle.Height

            End If

            ' After each row, if another row of the same height would pass the bottom margin and
            ' rows remain, the page is closed. The footer is drawn, HasMorePages is set, PageNo is
            ' advanced and LastRec is set to rec; for example, if 5 rows fit, LastRec becomes 5
            ' and the next page starts at row 6.
            If MyTop + MyRectangle.Height > e.MarginBounds.Bottom And row.Index < DataGridView2.RowCount - 1 Then

                ' The subject note is added only when an item other than the first is selected in
                ' cbSubject.
                If cbSubject.SelectedIndex > 0 Then
                    sF.Alignment = StringAlignment.Near
                    MyRectangle = New RectangleF(e.MarginBounds.Left, e.PageBounds.Bottom - 50, 400, RowHeight * 22)
                    e.Graphics.DrawString("Εμφανίζονται πληροφορίες μόνο για το μάθημα: " & cbSubject.Text, TextFont, Brushes.Black, MyRectangle, sF)

                End If

                sF.Alignment = StringAlignment.Far
                ' The page number sits right-aligned in a 40-unit box in the bottom margin, 50
                ' units above the paper edge.
                MyRectangle = New RectangleF(e.MarginBounds.Right - 40, e.PageBounds.Bottom - 50, 40, RowHeight * 22)
                e.Graphics.DrawString(PageNo, TextFont, Brushes.Black, MyRectangle, sF)

                e.HasMorePages = True

                PageNo += 1
                LastRec = rec
                DisposeAll(BaseFont, TitleFont, HeaderFont, SubHeadingFont, TextFont, BorderText)
                Exit Sub
            End If
        Next


        ' Reaching this point means every row has been visited, so HasMorePages stays false and
        ' this is the final page.
        sF.Alignment = StringAlignment.Far
        MyRectangle = New RectangleF(e.MarginBounds.Right - 40, e.PageBounds.Bottom - 50, 40, RowHeight * 22)
        e.Graphics.DrawString(PageNo, TextFont, Brushes.Black, MyRectangle, sF)
        DisposeAll(BaseFont, TitleFont, HeaderFont, SubHeadingFont, TextFont, BorderText)


    End Sub

    ''' <summary>
    ''' PageNo and LastRec are reset both here and in BeginPrint because the page handler resumes
    ''' from them. Without the BeginPrint reset, a second run of the same document would start from
    ''' the state the previous run's last page left behind.
    ''' </summary>
    Sub PrintStudentAbsenceDetails()
        PageNo = 1
        LastRec = 0

        Dim docToPrint As New Printing.PrintDocument

        AddHandler docToPrint.PrintPage, AddressOf PrintDocument2_PrintPage
        AddHandler docToPrint.BeginPrint, Sub(s As Object, ev As Printing.PrintEventArgs)
                                              PageNo = 1
                                              LastRec = 0
                                          End Sub

        'declare PrintDialog      
        Dim dialog As New PrintDialog

        ' Landscape gives the period columns the long side of the paper.
        docToPrint.DefaultPageSettings.Landscape = True

        Dim i As Integer
        ' The first A4 paper size the printer offers is chosen; if it offers none, the printer's
        ' default size stays.
        For i = 0 To docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1

            If docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i).Kind = Drawing.Printing.PaperKind.A4 Then
                docToPrint.DefaultPageSettings.PaperSize = docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i)
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch: 0.45 in at the sides and 0.5 in at top and bottom.
        ' This keeps the school line, drawn 30 units above the margin, and the page number, drawn
        ' 50 units above the paper edge, on the paper.
        docToPrint.DefaultPageSettings.Margins.Left = 45
        docToPrint.DefaultPageSettings.Margins.Right = 45

        docToPrint.DefaultPageSettings.Margins.Top = 50
        docToPrint.DefaultPageSettings.Margins.Bottom = 50
        dialog.Document = docToPrint
        Dim result As DialogResult = dialog.ShowDialog

        ' Cancelling the print dialog does not abort; it opens a print preview of the same
        ' document instead.
        If result = DialogResult.OK Then
            docToPrint.Print()
        Else
            Dim PrintPreview As New PrintPreviewDialog()

            PrintPreview.Document = docToPrint

            PrintPreview.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Any change of subject rebuilds the grid through ShowDGV, and the printout reads that grid.
    ''' </summary>
    Private Sub cbSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbSubject.SelectedIndexChanged
        ShowDGV()
    End Sub

    ''' <summary>
    ''' Moves dtpFrom back to a Monday. DayOfWeek counts Sunday as 0, so the offset is DayOfWeek-1
    ''' for Tuesday to Saturday and 7 + (0 - 1) = 6 for Sunday. The function returns False after
    ''' moving the date, which makes the picker raise dtpFrom_ValueChanged. On a Monday nothing
    ''' would change, so the handler is called directly and True is returned.
    ''' </summary>
    Private Function SetDtpToFirstDayOfWeek()
        If dtpFrom.Value.DayOfWeek <> DayOfWeek.Monday Then
            Dim Value = If((dtpFrom.Value.DayOfWeek - 1 > 0), (dtpFrom.Value.DayOfWeek - 1), 7 + (dtpFrom.Value.DayOfWeek - 1))

            Dim FactorToDecreaseBy = Value
            dtpFrom.Value = dtpFrom.Value.AddDays(0 - FactorToDecreaseBy)
            Return False
        Else
            If dtpFrom.Value.DayOfWeek = DayOfWeek.Monday Then
                dtpFrom_ValueChanged(Nothing, Nothing)
                Return True
            Else
                Return True
            End If
        End If


    End Function

    ''' <summary>
    ''' Entering week mode disables dtpTo, because dtpFrom_ValueChanged derives it, and enables the
    ''' week navigation buttons.
    ''' </summary>
    Private Sub rbWeek_CheckedChanged(sender As Object, e As EventArgs) Handles rbWeek.CheckedChanged
        If sender.checked Then

            SetDtpToFirstDayOfWeek()
            dtpTo.Enabled = False
            cmdPrev.Enabled = True
            cmdCurr.Enabled = True
            cmdNext.Enabled = True
        Else
            cmdPrev.Enabled = False
            cmdCurr.Enabled = False
            cmdNext.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Stepping by 7 days keeps the Monday alignment, and the ValueChanged event that follows
    ''' refreshes the range.
    ''' </summary>
    Private Sub cmdPrev_Click(sender As Object, e As EventArgs) Handles cmdPrev.Click

        dtpFrom.Value = dtpFrom.Value.AddDays(-7)

    End Sub

    Private Sub cmdNext_Click(sender As Object, e As EventArgs) Handles cmdNext.Click

        dtpFrom.Value = dtpFrom.Value.AddDays(7)


    End Sub

    ''' <summary>
    ''' Jumps to today's server date; formatting it as a date string and converting it back drops
    ''' the time part. In week mode the ValueChanged handler then snaps it to that week's Monday.
    ''' </summary>
    Private Sub cmdCurr_Click(sender As Object, e As EventArgs) Handles cmdCurr.Click

        dtpFrom.Value = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd")

    End Sub

    ''' <summary>
    ''' Both ValueChanged handlers are detached while the pickers are set to the span from the
    ''' earliest absence to today, so neither refreshes in between; ShowDGV then runs once. If the
    ''' earliest date cannot be read, the server date is used for the start as well.
    ''' </summary>
    Private Sub rbDates_CheckedChanged(sender As Object, e As EventArgs) Handles rbDates.CheckedChanged
        If sender.checked Then
            dtpTo.Enabled = True
            RemoveHandler dtpFrom.ValueChanged, AddressOf dtpFrom_ValueChanged
            RemoveHandler dtpTo.ValueChanged, AddressOf dtpTo_ValueChanged

            Try
                dtpFrom.Value = (From Absence In Absence_ Select Absence("AbDate")).Min
            Catch ex As Exception
                dtpFrom.Value = GetDateTimeFromSQLServer()
            End Try
            dtpTo.Value = GetDateTimeFromSQLServer()


            AddHandler dtpFrom.ValueChanged, AddressOf dtpFrom_ValueChanged
            AddHandler dtpTo.ValueChanged, AddressOf dtpTo_ValueChanged

            ShowDGV()
        Else
            dtpTo.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Dates are compared as yyyy/MM/dd strings, whose fixed-width, year-first form sorts in the
    ''' same order as the dates themselves. A future date is pulled back to the server date and
    ''' focus moves to the grid. Otherwise the grid is refreshed only while the picker is enabled
    ''' and the form is visible, so nothing is refreshed here in week mode or while the form is
    ''' hidden.
    ''' </summary>
    Private Sub dtpTo_ValueChanged(sender As Object, e As EventArgs) Handles dtpTo.ValueChanged
        If dtpTo.Value.ToString("yyyy/MM/dd") > GetDateTimeFromSQLServer().ToString("yyyy/MM/dd") Then
            dtpTo.Value = GetDateTimeFromSQLServer()
            DataGridView2.Focus()
        ElseIf sender.enabled Then
            If Me.Visible = True Then
                ShowDGV()
            End If
        End If
    End Sub

    Private Sub dtpFrom_ValueChanged(sender As Object, e As EventArgs) Handles dtpFrom.ValueChanged
        If rbWeek.Checked Then
            If dtpFrom.Value.DayOfWeek <> DayOfWeek.Monday Then
                ' Sunday steps back 6 days and other days step back DayOfWeek-1; for example,
                ' Thursday (4) steps back 3. The assignment raises this handler again, which then
                ' takes the Monday branch.
                dtpFrom.Value = dtpFrom.Value.AddDays(0 - If(dtpFrom.Value.DayOfWeek = DayOfWeek.Sunday, 6, dtpFrom.Value.DayOfWeek - 1))
                DataGridView2.Focus()
            Else
                If dtpFrom.Value.DayOfWeek = DayOfWeek.Monday Then
                    ' dtpTo's handler is detached so that setting the Friday does not run its
                    ' refresh. The Friday is Monday plus 4 days and is capped at the server's
                    ' current time, so the current week ends today.
                    RemoveHandler dtpTo.ValueChanged, AddressOf dtpTo_ValueChanged
                    dtpTo.Value = dtpFrom.Value.AddDays(4)
                    If dtpTo.Value > GetDateTimeFromSQLServer() Then dtpTo.Value = GetDateTimeFromSQLServer()
                    AddHandler dtpTo.ValueChanged, AddressOf dtpTo_ValueChanged


                    If Me.Visible = True Then
                        ShowDGV()
                    End If
                Else
                    SetDtpToFirstDayOfWeek()
                End If

            End If
        Else
            ' In date-range mode any change of the start date refreshes the grid while the form is
            ' visible.
            If Me.Visible = True Then
                ShowDGV()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds an SMS that lists, per day, the periods the student was absent or late in the chosen
    ''' range, followed by the totals.
    ''' </summary>
    Private Sub cmdSendSMS_Click(sender As Object, e As EventArgs) Handles cmdSendSMS.Click


        Dim StudentID As Integer
        Dim SMS As String

        SMS = ""

        SMS += "Ο μαθητής/τρια " & lblLastName.Text & " " & lblFirstName.Text & " για το διάστημα "

        SMS += dtpFrom.Value.ToString("dd/MM")
        SMS += " - "
        SMS += dtpTo.Value.ToString("dd/MM")

        SMS += " απουσίασε-καθυστέρησε να μπει στην τάξη τη(ν):" & vbCrLf

        Dim SQLString As String


        ' Single quotes in the AM are doubled for the SQL literal; Rows(0) requires that a student
        ' with this AM exists.
        SQLString = "SELECT StudentID FROM Students WHERE AM = '" & Replace(lblAM.Text, "'", "''") & "'"
        Dim StudentDetails As DataTable = RunSqlAccessR(SQLString, -10, 0)
        StudentID = StudentDetails.Rows(0).Item("StudentID")


        ' Rows flagged Uniform, Disturb or GoneToActivity are left out. Sorting by date and then
        ' period lets the loop below group the periods of one day on a single line.
        SQLString = "SELECT * FROM Absence WHERE StudentID = '" & StudentID & "' AND AbDate>= '" & dtpFrom.Value.ToString("yyyy/MM/dd") &
            "' AND AbDate<= '" & dtpTo.Value.ToString("yyyy/MM/dd") & "' AND Uniform = 0 AND Disturb = 0 AND GoneToActivity=0 ORDER BY AbDate, Period"
        Dim AbsenceDetails As DataTable = RunSqlAccessR(SQLString, -10, 0)

        Dim AbsenceDate As Date = Nothing
        For Each Ab As DataRow In AbsenceDetails.Rows

            ' AbsenceDate starts as Nothing, the lowest Date, so the first row always starts a new
            ' line; later rows with the same date extend the previous line.
            If AbsenceDate = Nothing Or AbsenceDate <> Ab.Item("AbDate") Then
                SMS += CDate(Ab.Item("AbDate")).ToString("ddd: dd/MM") & " - " & Ab.Item("Period") & "η περίοδο" & vbCrLf
            Else
                ' Removing the last 10 characters strips " περίοδο" and the line break but keeps
                ' the period's "η" suffix, so "3η περίοδο" followed by period 4 becomes "3η, 4η
                ' περίοδο".
                SMS = Strings.Left(SMS, SMS.Length - 10)
                SMS += ", " & Ab.Item("Period") & "η περίοδο" & vbCrLf
            End If
            AbsenceDate = Ab.Item("AbDate")

        Next

        ' Rows with Delay 0 count as absences and rows with a positive Delay count as late
        ' arrivals.
        SMS += "Σύνολο απουσιών περιόδου: " & AbsenceDetails.Select("Delay = 0").Count & vbCrLf
        SMS += "Σύνολο καθυστερήσεων περιόδου: " & AbsenceDetails.Select("Delay > 0").Count

        Dim frm As New frmSMS
        frm.txtSMS.Text = SMS


        ' The contacts tree must be filled before CheckNode searches it for "AM LastName
        ' FirstName". The dialog opens only when that search returns True, and the form is
        ' disposed on both paths.
        frm.TreeViewFill()

        Dim FullName = lblAM.Text + " " + lblLastName.Text + " " + lblFirstName.Text

        If CheckNode(frm.tvContacts.Nodes, FullName, False) Then
            frm.ShowDialog()
            frm.Dispose()
        Else
            frm.Dispose()
            MsgBox("Δεν υπάρχει καταχωρημένο τηλέφωνο για το μαθητή/τρια." & vbCrLf & "Η αποστολή του μηνύματος δεν μπορεί να πραγματοποιηθεί.", MsgBoxStyle.Information, "Δεν υπάρχει τηλέφωνο.")
        End If
    End Sub

    ''' <summary>
    ''' Walks the tree: a node whose text matches, that is not a root and has no children is checked
    ''' and scrolled into view. Each node's children are then passed to CheckNode.
    ''' </summary>
    Private Sub CheckNode12(nodes As System.Windows.Forms.TreeNodeCollection, NodeToCheckText As String)

        For Each n As TreeNode In nodes
            If n.Text = NodeToCheckText Then
                If n.Level > 0 Then
                    If n.Nodes.Count = 0 Then
                        n.Checked = True
                        n.EnsureVisible()
                    End If
                End If

            End If
            CheckNode(n.Nodes, NodeToCheckText, False)
        Next


    End Sub

End Class
