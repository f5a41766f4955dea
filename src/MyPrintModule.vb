' Draws school records onto printed pages with System.Drawing.Printing: a paged dump of any
' DataGridView, a daily absence report per date, an absence list per offence record, class student
' lists, per-class delay tables and per-class punishment lists. Each public entry point stores its
' input in module fields, resets the paging counters, builds an A4 PrintDocument with 50-unit
' margins, and attaches its PrintPage handler and a BeginPrint reset. It then shows a PrintDialog,
' printing on OK and opening a preview otherwise. The framework calls a PrintPage handler once per
' page, so each handler rebuilds its locals, resumes from module-level counters and sets
' HasMorePages before returning when more remains. The report routines share LastRec1 to LastRec4,
' PageNo, bParam1 and stPrintList, so only one report can be rendering at a time.
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Collections
Imports System.Windows.Forms
Imports System.Data
Imports System.Drawing.Text
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Linq
Imports Microsoft.VisualBasic

''' <summary>
''' Every field below lives for the whole program run, so a report's counters keep their values
''' after it ends until the next entry point or BeginPrint handler resets them.
''' </summary>
Module MyPrintModule
    'ΙΔΙΑ ΡΟΥΤΙΝΕΣ ΜΕ ΤΙΣ ΤΟΥ PrintModule.vb. ΑΠΕΚΟΛΛΗΘΗΚΑΝ ΓΙΑ NA ΜΗΝ ΥΠΑΡΧΟΥΝ CONFLICTS
    'Printing Bits
    Public dgv2Print As DataGridView
    ''' <summary>
    ''' Drawn across the margin width above the column headers on the first page of each column
    ''' strip and on every page a row break starts; it must be set together with dgv2Print before
    ''' dgvPrint runs.
    ''' </summary>
    Public dgv2Print_Title As String
    ''' <summary>
    ''' Next row to draw. The value -1 marks a header pass: cell lookups clamp it to row 0, and the
    ''' pass's own increment then brings it to 0, the first data row.
    ''' </summary>
    Dim mRow As Integer = 0
    ''' <summary>
    ''' Column the inner loop is on; set back to sCol after every row so each row of a strip starts
    ''' at the same column.
    ''' </summary>
    Dim mCol As Integer = 0
    ''' <summary>
    ''' Last column actually drawn on the most recent row; once every row of a strip is done, a
    ''' value below the last column index means another strip of columns must follow.
    ''' </summary>
    Dim dCol As Integer = 0
    ''' <summary>
    ''' First column of the current strip: 0 for the first strip, then the column after the previous
    ''' strip's dCol.
    ''' </summary>
    Dim sCol As Integer = 0
    ''' <summary>
    ''' True makes the next pass draw the title and column headers in place of cell values; set
    ''' again on each page break and for each new strip.
    ''' </summary>
    Dim newpage As Boolean = True
    ''' <summary>
    ''' PrintPage handler for dgvPrint. It lays the grid out in vertical strips: rows go down the
    ''' page until the bottom margin, columns go across until the right margin, and once every row
    ''' of a strip is printed the next strip starts at the column after dCol on a new page. Each
    ''' page's first pass draws the title and headers, then data rows follow; all position is kept
    ''' in the module fields so the next call resumes where this one stopped.
    ''' </summary>
    Public Sub PrintDocument1_PrintPage(ByVal sender As Object, _
        ByVal e As Printing.PrintPageEventArgs)

        Dim dgv As DataGridView
        Dim oBounds As Single
        Dim localBounds As Single
        ' LineLimit draws only lines that fit whole in the cell rectangle, and EllipsisCharacter
        ' ends cut text with an ellipsis, so long values stay inside their cells.
        Dim fmt As New StringFormat(StringFormatFlags.LineLimit)
        fmt.LineAlignment = StringAlignment.Center
        fmt.Trimming = StringTrimming.EllipsisCharacter

        ' dgv2Print must be set before printing; a Nothing grid fails with a
        ' NullReferenceException at the first RowCount read.
        dgv = dgv2Print

        ' oBounds is the running top edge of the next line, starting at the top margin on every
        ' page.
        oBounds = e.MarginBounds.Top

        While mRow < dgv.RowCount

            Dim r As DataGridViewRow
            r = dgv.Rows(If(mRow < 0, 0, mRow))

            Dim cBounds As RectangleF

            ' left restarts at the margin for every line, and height collects the tallest cell
            ' drawn on that line.
            Dim left As Single = e.MarginBounds.Left
            Dim height As Single = 0

            ' Print the title with the column headers.
            If newpage = True Then
                ' The title box spans the margin width and is its measured text height plus 10
                ' units of padding; text measuring 18 high gets a 28-high box.
                Dim myrect As New RectangleF(left, oBounds, e.MarginBounds.Width, e.Graphics.MeasureString(dgv2Print_Title, dgv.Font).Height + 10)
                e.Graphics.DrawString(dgv2Print_Title, _
                    dgv.Font, Brushes.Black, myrect, fmt)

                'Adjust the y boundary    
                height = Math.Max(height, myrect.Height)
                ' Moving oBounds below the title and clearing height keeps the title's height out
                ' of the header line's own height.
                oBounds = oBounds + height
                height = 0
            End If

            While mCol < dgv.Columns.Count
                Dim c As DataGridViewCell
                ' Clamping to row 0 lets the header pass at mRow -1 look up a real cell, which
                ' supplies the column index and the visibility test.
                c = dgv2Print.Item(mCol, If(mRow < 0, 0, mRow))
                ' A cell is drawn only if both its column and its row are visible; otherwise left
                ' does not move, so hidden columns take no space and a hidden row adds no height.
                If c.OwningColumn.Visible And c.OwningRow.Visible Then
                    Dim cWidth As Single
                    If newpage Then
                        ' Header cells take the header cell's size and data cells the cell's own
                        ' size, both widened by 5%: a 100-wide column prints 105 wide, so printed
                        ' widths follow the on-screen layout.
                        cBounds = New RectangleF(left, oBounds, dgv2Print.Columns.Item(c.ColumnIndex).HeaderCell.Size.Width * 1.05, dgv2Print.Columns.Item(c.ColumnIndex).HeaderCell.Size.Height)
                    Else
                        'Set the cell bounds  
                        cBounds = New RectangleF(left, oBounds, c.Size.Width * 1.05, c.Size.Height)
                    End If
                    ' Every drawn cell gets a black border, headers and data alike.
                    e.Graphics.DrawRectangle(Pens.Black, cBounds.Left, cBounds.Top, cBounds.Width, cBounds.Height)
                    If newpage Then
                        'Draw the cell   
                        e.Graphics.DrawString(dgv2Print.Columns.Item(c.ColumnIndex).HeaderText, _
                                          dgv.Font, Brushes.Black, cBounds, fmt)
                    Else
                        ' Formatted text "True" prints as Ναι and "False" as Όχι; every other
                        ' value prints as its formatted text, so the grid's own formatting carries
                        ' over to paper.
                        e.Graphics.DrawString(If(dgv2Print.Rows(c.RowIndex).Cells(c.ColumnIndex).FormattedValue.ToString = "True", "Ναι", If(dgv2Print.Rows(c.RowIndex).Cells(c.ColumnIndex).FormattedValue.ToString = "False", "Όχι", dgv2Print.Rows(c.RowIndex).Cells(c.ColumnIndex).FormattedValue.ToString)), _
                                              dgv.Font, Brushes.Black, cBounds, fmt)
                    End If

                    'Increate the left margin.
                    left = left + cBounds.Width

                    ' Adjust the y boundary.
                    height = Math.Max(height, cBounds.Height)

                    ' Updated as each cell is drawn, so when the row ends dCol holds the rightmost
                    ' column reached in this strip.
                    dCol = mCol
                    ' Change boundaries for next cell in this row    
                    If left + cBounds.Width > e.MarginBounds.Right Then
                        ' The fit test assumes the next cell is as wide as this one: with the
                        ' right margin at 777, left at 700 and this cell 105 wide, 805 exceeds 777
                        ' and the row stops here even if the next column is narrower. mCol is not
                        ' advanced on this exit, so dCol stays on this column.
                        Exit While
                    End If

                End If
                ' Advanced for hidden columns too, so they are passed over without being drawn.
                mCol = mCol + 1
            End While
            ' Each row of the strip restarts at the strip's first column.
            mCol = sCol
            ' After the first pass of a page only data rows follow on that page.
            newpage = False
            ' The line advances by its tallest cell, so one tall cell pushes the whole next row
            ' down.
            oBounds = oBounds + height

            ' Increment to the next row.
            mRow = mRow + 1

            ' Adjust oBounds for next row
            If oBounds + height > e.MarginBounds.Bottom Then
                ' The page ends when another line as tall as this one would cross the bottom
                ' margin; oBounds already includes this line, so the test looks one line ahead.
                e.HasMorePages = True
                ' Stepping back one row undoes the increment the next page's header pass will
                ' make, so printing resumes at the first unprinted row: after row 11 mRow is 12,
                ' it is set back to 11, and the header pass on the next page (checking row 11's
                ' visibility) brings it to 12 again.
                mRow = mRow - 1
                newpage = True

                Exit Sub
            End If
        End While
        ' Every row of this strip is done; mRow is cleared before deciding whether another strip
        ' follows.
        mRow = 0
        ' Columns remain to the right of the last one drawn: with 12 columns and a strip ending at
        ' column 7, the next strip starts at column 8 on a new page.
        If dCol < dgv2Print.Columns.Count - 1 Then
            e.HasMorePages = True
            ' As in dgvPrint, the header pass of the next set of columns takes one step, so the
            ' first data row is row 0.
            mRow = -1
            mCol = dCol + 1
            ' sCol stays fixed for the whole new strip, so every row returns to this column.
            sCol = mCol
            newpage = True
        Else
            ' No strips remain: HasMorePages keeps its False value and the document ends after
            ' this page.
            dgv = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Entry point for grid printing; any PageOrientation other than "Landscape" prints in
    ''' portrait.
    ''' </summary>
    Public Sub dgvPrint(Optional PageOrientation As String = "Landscape")
        ' With no rows nothing is printed and only a message is shown.
        If dgv2Print.Rows.Count > 0 Then
            ' Counters are reset so the first PrintPage call starts with the header pass of the
            ' first strip.
            mRow = -1
            mCol = 0
            dCol = 0
            sCol = 0
            newpage = True


            Dim dgvPrint_PD As New System.Drawing.Printing.PrintDocument()
            AddHandler dgvPrint_PD.PrintPage, AddressOf PrintDocument1_PrintPage
            ' Also reset at the start of each rendering, so printing from the preview starts again
            ' with the title, the first set of columns and the first row.
            AddHandler dgvPrint_PD.BeginPrint, Sub(s, ev)
                                                   mRow = -1
                                                   mCol = 0
                                                   dCol = 0
                                                   sCol = 0
                                                   newpage = True
                                               End Sub
            Dim PD_dialog As New PrintDialog
            Dim dg_results As DialogResult

            'Define the size of the paper. 
            Dim x As Integer
            ' Looks for an A4 entry among the printer's paper sizes; when there is none, the
            ' document keeps the printer's default paper size.
            For x = 0 To dgvPrint_PD.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If dgvPrint_PD.DefaultPageSettings.PrinterSettings.PaperSizes(x).Kind = Drawing.Printing.PaperKind.A4 Then
                    dgvPrint_PD.DefaultPageSettings.PaperSize = dgvPrint_PD.DefaultPageSettings.PrinterSettings.PaperSizes(x)
                    Exit For
                End If
            Next
            If PageOrientation = "Landscape" Then
                dgvPrint_PD.DefaultPageSettings.Landscape = True
            Else
                dgvPrint_PD.DefaultPageSettings.Landscape = False
            End If

            ' PrintDocument measures margins in hundredths of an inch, so 50 is half an inch on
            ' each side; the handler's MarginBounds are derived from these values.
            dgvPrint_PD.DefaultPageSettings.Margins.Left = 50
            dgvPrint_PD.DefaultPageSettings.Margins.Right = 50
            dgvPrint_PD.DefaultPageSettings.Margins.Top = 50
            dgvPrint_PD.DefaultPageSettings.Margins.Bottom = 50

            PD_dialog.Document = dgvPrint_PD 'adds the document to the dialog box.
            dg_results = PD_dialog.ShowDialog
            ' vbOK and DialogResult.OK share the value 1, so this test passes only when the dialog
            ' returns OK.
            If dg_results = vbOK Then 'If the user clicks ok on the dialog box and sends the print job perform the following.
                dgvPrint_PD.Print()
            Else 'If the user clicks cancel on the dialog box print preview moves forward
                ' Cancelling or closing the print dialog still opens a preview, which renders the
                ' whole document again through BeginPrint and PrintPage.
                Dim preview As New PrintPreviewDialog()
                preview.Document = dgvPrint_PD
                preview.ShowDialog()
            End If
        Else
            MsgBox("Δεν υπάρχουν δεδομένα για εκτύπωση.", MsgBoxStyle.Information, "Δεν υπάρχουν δεδομένα")
        End If
    End Sub

    ' Absence Reports
    Dim iPrintList As List(Of Integer)
    ''' <summary>
    ''' Dates for PrintAbsenceReport; each date produces its own report, starting on a new page.
    ''' </summary>
    Dim dtPrintList As List(Of Date)
    ''' <summary>
    ''' Flag handed to the data loaders: LoadAbsenceReport in the absence report and GetStudentsOptB
    ''' in the delay summary.
    ''' </summary>
    Dim bParam1 As Boolean
    ''' <summary>
    ''' First table of the absence report, listed in its second section; like the next two tables,
    ''' it is loaded once per date and kept across pages so saved row counts stay valid.
    ''' </summary>
    Dim sqlTable1 As DataTable
    ''' <summary>
    ''' Second table of the absence report, listed in its third section with 44-high rows and
    ''' strikeout for flagged rows.
    ''' </summary>
    Dim sqlTable2 As DataTable
    ''' <summary>
    ''' Third table of the absence report, listed in its last section.
    ''' </summary>
    Dim sqlTable3 As DataTable
    ''' <summary>
    ''' Index, in the current report's list, of the next item to print; each report moves it past an
    ''' item once that item is complete.
    ''' </summary>
    Dim LastRec1 As Integer = 0
    ''' <summary>
    ''' Second-level resume point whose meaning differs per report: rows of sqlTable1 done in the
    ''' absence report, next absence row in the offence list, next student row in the catalogue,
    ''' first column of the current strip in the delay summary, next student in the punishment
    ''' overview.
    ''' </summary>
    Dim LastRec2 As Integer = 0
    ''' <summary>
    ''' Third-level resume point: rows of sqlTable2 done in the absence report, first row to draw in
    ''' the delay summary, next punishment of the current student in the punishment overview.
    ''' </summary>
    Dim LastRec3 As Integer = 0
    ''' <summary>
    ''' Rows of sqlTable3 already printed; read and written only by the absence report.
    ''' </summary>
    Dim LastRec4 As Integer = 0
    ''' <summary>
    ''' Page counter for the reports that print page numbers: the absence report writes it at each
    ''' break, the delay summary at the foot of every page.
    ''' </summary>
    Dim PageNo As Integer = 1

    ''' <summary>
    ''' PrintPage handler for PrintAbsenceReport. Each date gets a title and date line, the
    ''' absent-teacher list, and three bordered tables fed by sqlTable1 to sqlTable3, each sized to
    ''' fill the margin width. LastRec2, LastRec3 and LastRec4 count the rows of each table already
    ''' printed; after a page break the section in progress resumes under a continuation caption,
    ''' finished sections are skipped, and a page number is written under the last row. A finished
    ''' date clears the counters and tables and asks for a new page if dates remain.
    ''' </summary>
    Private Sub PrintAbsenceReport_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Where on the page to put the title, top, left, right, and bottom margins
        Dim leftX As Single = e.MarginBounds.Left
        Dim fFontSize As Integer = 12
        Dim myFontName As String = "Arial"
        Dim myFontStyleRegular As FontStyle = FontStyle.Regular
        Dim myFontStyleBold As FontStyle = FontStyle.Bold
        Dim myFontStyleStrikeOut As FontStyle = FontStyle.Strikeout
        Dim myFontStyleBoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim myFontStyleBoldItalic As FontStyle = FontStyle.Bold Or FontStyle.Italic
        Dim topY As Single = e.MarginBounds.Top

        Dim myRectangle As RectangleF
        Dim oBounds As Single = 0
        Dim mSizeF As New SizeF
        Dim oMaxSize As SizeF
        Dim myFontBold As New Font(myFontName, fFontSize, myFontStyleBold)
        Dim myFontBoldUnderline As New Font(myFontName, fFontSize, myFontStyleBoldUnderline)
        Dim myFontRegular As New Font(myFontName, 12, myFontStyleRegular)
        Dim myFontStrikeOut As New Font(myFontName, 12, myFontStyleStrikeOut)
        Dim myFontItaBold As New Font(myFontName, 8, myFontStyleBoldItalic)
        Dim myFontSmall As New Font(myFontName, 6, myFontStyleBold)
        Dim myFontTitle As New Font(myFontName, 14, myFontStyleBold)
        Dim intY As Integer
        Dim myBrush As Brush = Brushes.Black
        Dim myFormat As New StringFormat(StringFormatFlags.LineLimit)
        ' myFormat is shared by every text block below, so each block sets its own Alignment
        ' before drawing.
        myFormat.LineAlignment = StringAlignment.Center
        myFormat.Alignment = StringAlignment.Center
        myFormat.Trimming = StringTrimming.EllipsisCharacter
        Dim dashedPen As New Pen(Color.Black)
        dashedPen.DashPattern = {1.0F, 2.0F}

        Dim UseBorder As Boolean() = New Boolean(3) {}

        'Return settings
        Dim SchoolSettings = From Settings In mdCopyTablesToPublicVar.Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

        ' The school settings are copied into dt7; only its first row is printed, and an empty
        ' table stops the page.
        Dim dt7 As DataTable = New DataTable
        dt7.Columns.Add("SchoolName", Type.GetType("System.String"))
        dt7.Columns.Add("SchoolYear", Type.GetType("System.String"))

        For Each Setting In SchoolSettings
            Dim row As DataRow = dt7.NewRow
            row.Item("SchoolName") = Setting.SchoolName
            row.Item("SchoolYear") = Setting.SchoolYear
            dt7.Rows.Add(row)
        Next
        If dt7.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf _
                                & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            ' With no settings the page stays blank and HasMorePages stays False, so the document
            ' ends; the message appears again on each rendering, preview included.
            Exit Sub
        End If
        myFormat.Alignment = StringAlignment.Near
        ' School name and school year share one line: the name sits left in a 400-wide box, the
        ' year right-aligned across the full margin width.
        myRectangle = New RectangleF(leftX, topY, 400, 22)
        e.Graphics.DrawString(dt7.Rows(0)("SchoolName"), myFontRegular, Brushes.Black, myRectangle, myFormat)
        myFormat.Alignment = StringAlignment.Far
        myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dt7.Rows(0)("SchoolYear"), myFontRegular, Brushes.Black, myRectangle, myFormat)
        ' This school line is drawn at the top of every page, before any resumed content.
        topY = topY + myRectangle.Height

        ' Rendering resumes at the date LastRec1 points to.
        Dim startIdx As Integer = LastRec1
        ' Although this is a loop, a finished date exits with HasMorePages when more dates remain,
        ' so each date begins on a fresh page.
        For intIdx = startIdx To dtPrintList.Count - 1
            Dim dt As Date = dtPrintList(intIdx)
            leftX = e.MarginBounds.Left


            'SINTAKTIS
            If LastRec2 = 0 Then
                myFormat.Alignment = StringAlignment.Center
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("Αναφορά Απουσιών", myFontTitle, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height
                leftX = e.MarginBounds.Left
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("Ημερομηνία: " & dt.ToLongDateString, myFontRegular, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height
            End If

            ' The teacher list is loaded on every page of the date, though it is drawn only while
            ' LastRec2 is 0.
            Dim sAbsentTeachers As StringBuilder = frmDailyAbsenceReport.LoadAbsentTeachers(dt)
            ' Each table is loaded only while it is empty, so a date's rows are fetched on its
            ' first page and reused on later pages, keeping the saved row counts valid; an empty
            ' result is fetched again on each page.
            sqlTable1 = If(sqlTable1.Rows.Count > 0, sqlTable1, frmDailyAbsenceReport.LoadNoAbsence(dt))
            sqlTable2 = If(sqlTable2.Rows.Count > 0, sqlTable2, frmDailyAbsenceReport.LoadAbsenceReport(dt, bParam1))
            sqlTable3 = If(sqlTable3.Rows.Count > 0, sqlTable3, frmDailyAbsenceReport.LoadPunishments(dt))
            'ΜΕΡΟΣ 1ο ΑΠΟΥΣΙΕΣ ΚΑΘΗΓΗΤΩΝ
            If LastRec2 = 0 Then
                ' Counts CR LF pairs in the list; text without one is treated as no absent
                ' teachers and gets the single shaded line instead.
                Dim numLines As Integer = Regex.Matches(sAbsentTeachers.ToString, Environment.NewLine).Count
                If numLines = 0 Then
                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                    e.Graphics.FillRectangle(Brushes.LightGray, _
                                             myRectangle.Left, _
                                             myRectangle.Top, _
                                             myRectangle.Width, _
                                             myRectangle.Height)
                    e.Graphics.DrawRectangle(Pens.Black, _
                         myRectangle.X, _
                         myRectangle.Y, _
                         myRectangle.Width, _
                         myRectangle.Height)

                    e.Graphics.DrawString("Δεν απουσίαζε κανένας καθηγητής.", myFontRegular, Brushes.Black, myRectangle, myFormat)
                    topY = topY + myRectangle.Height
                Else
                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                    e.Graphics.FillRectangle(Brushes.LightGray, _
                                             myRectangle.Left, _
                                             myRectangle.Top, _
                                             myRectangle.Width, _
                                             myRectangle.Height)
                    e.Graphics.DrawRectangle(Pens.Black, _
                         myRectangle.X, _
                         myRectangle.Y, _
                         myRectangle.Width, _
                         myRectangle.Height)

                    e.Graphics.DrawString("Καθηγητές που απουσίαζαν 1 ή περισσότερες περιόδους:", myFontRegular, Brushes.Black, myRectangle, myFormat)

                    topY = topY + myRectangle.Height
                    ' Measured without a width limit, so the height covers every line of the list
                    ' and the box below holds all of it.
                    mSizeF = e.Graphics.MeasureString(sAbsentTeachers.ToString, myFontRegular)


                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, mSizeF.Height)
                    e.Graphics.DrawRectangle(Pens.Black, _
                     myRectangle.X, _
                     myRectangle.Y, _
                     myRectangle.Width, _
                     myRectangle.Height)
                    e.Graphics.DrawString(sAbsentTeachers.ToString, myFontRegular, Brushes.Black, myRectangle, myFormat)
                    topY = topY + myRectangle.Height

                End If
            End If
            ' ΑΝΑΦΟΡΑ ΑΡΙΘΜΗΣΕΩΝ ΑΠΟΥΣΙΩΝ
            If LastRec2 = 0 Then
                ' The fresh caption comes with the date's first page; the continuation caption
                ' marks a page that resumes after sqlTable1 rows were counted but before any
                ' sqlTable2 row was; once sqlTable2 rows have started there is no caption here.
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.FillRectangle(Brushes.LightGray, _
                                         myRectangle.Left, _
                                         myRectangle.Top, _
                                         myRectangle.Width, _
                                         myRectangle.Height)
                e.Graphics.DrawRectangle(Pens.Black, _
                     myRectangle.X, _
                     myRectangle.Y, _
                     myRectangle.Width, _
                     myRectangle.Height)
                e.Graphics.DrawString("Περίοδοι για τις οποίες δεν λήφθηκαν παρουσίες:", myFontRegular, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height
            ElseIf LastRec3 = 0 Then
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.FillRectangle(Brushes.LightGray, _
                                         myRectangle.Left, _
                                         myRectangle.Top, _
                                         myRectangle.Width, _
                                         myRectangle.Height)
                e.Graphics.DrawRectangle(Pens.Black, _
                     myRectangle.X, _
                     myRectangle.Y, _
                     myRectangle.Width, _
                     myRectangle.Height)
                e.Graphics.DrawString("Περίοδοι για τις οποίες δεν λήφθηκαν παρουσίες (συνέχεια):", myFontRegular, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height
            End If
            mSizeF = New SizeF
            ' Column sizes start as the measured size of each header text; cell texts then widen
            ' any column they exceed.
            Dim oColsSM(sqlTable1.Columns.Count - 1) As SizeF
            For Each Col As DataColumn In sqlTable1.Columns
                mSizeF = e.Graphics.MeasureString(Col.ColumnName, myFontRegular)
                oColsSM(Col.Ordinal) = mSizeF
            Next


            'Loop all rows
            For Each ROW As DataRow In sqlTable1.Rows
                'Loop all columns
                For Each COL As DataColumn In sqlTable1.Columns
                    mSizeF = e.Graphics.MeasureString(ROW(COL), myFontRegular)
                    ' The whole SizeF is replaced, so a column keeps the size of its widest text,
                    ' height included.
                    If mSizeF.Width > oColsSM(COL.Ordinal).Width Then oColsSM(COL.Ordinal) = mSizeF
                Next
            Next

            ' One unit of width per step, used both to grow and to shrink columns.
            Dim oStep As SizeF = New SizeF(1, 0)
            oMaxSize = New SizeF

            Dim Ci As Integer
            For Ci = 0 To oColsSM.Length - 1
                oMaxSize += oColsSM(Ci)
            Next

            ' Grows every column by 1 per round until the total reaches the margin width,
            ' spreading spare room evenly: four columns totalling 997.5 against a width of 1000
            ' grow to 1001.5 in one round.
            While oMaxSize.Width < e.MarginBounds.Width
                For Ci = 0 To oColsSM.Length - 1
                    oColsSM(Ci) += oStep
                Next
                oMaxSize = New SizeF
                For Ci = 0 To oColsSM.Length - 1
                    oMaxSize += oColsSM(Ci)
                Next
            End While


            ' Shrinks only columns 1 and 3, by 1 each per round and with no floor, until the total
            ' is no wider than the margins, so the table needs at least four columns. Continuing
            ' the example, 1001.5 becomes 999.5.
            While oMaxSize.Width > e.MarginBounds.Width
                oColsSM(1) -= oStep ' 2 στήλες όπου μπορεί να μειωθεί το πλάτος τους
                oColsSM(3) -= oStep
                oMaxSize = New SizeF
                For Ci = 0 To oColsSM.Length - 1
                    oMaxSize += oColsSM(Ci)
                Next
            End While
            ' Column 0 takes the remaining difference so the columns end exactly at the right
            ' margin: in the example the total is 0.5 short, so column 0 widens by 0.5.
            oColsSM(0).Width -= oMaxSize.Width - e.MarginBounds.Width 'προσαρμογή για να γεμίσει όλο το πλάτος του περιθωρίου

            ' The sqlTable1 header row is drawn on every page until sqlTable2 rows have started,
            ' so a page that resumes inside this table repeats its headers.
            If LastRec3 = 0 Then
                'LOOP FOR PREPARING HEADER COLUMNS
                For Each col As DataColumn In sqlTable1.Columns
                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, oColsSM(col.Ordinal).Width, 22)
                    e.Graphics.FillRectangle(Brushes.LightGray, _
                                             myRectangle.Left, _
                                             myRectangle.Top, _
                                             myRectangle.Width, _
                                             myRectangle.Height)
                    e.Graphics.DrawRectangle(Pens.Black, _
                     myRectangle.X, _
                     myRectangle.Y, _
                     myRectangle.Width, _
                     myRectangle.Height)
                    e.Graphics.DrawString(col.ColumnName, _
                                     myFontRegular, Brushes.Black, _
                                     myRectangle, myFormat)
                    leftX = leftX + myRectangle.Width
                Next
                topY = topY + myRectangle.Height
            End If

            'PREPARE BODY ROWS
            Dim lR As Integer = 0
            ' lR counts every row seen; rows below LastRec2 were printed on earlier pages and are
            ' only counted, not drawn.
            For Each ROW As DataRow In sqlTable1.Rows

                If lR >= LastRec2 Then
                    lR = lR + 1

                    leftX = e.MarginBounds.Left
                    For Each COL As DataColumn In sqlTable1.Columns
                        myFormat.Alignment = StringAlignment.Near
                        myRectangle = New RectangleF(leftX, topY, oColsSM(COL.Ordinal).Width, 22)
                        e.Graphics.DrawRectangle(Pens.Black, _
                         myRectangle.X, _
                         myRectangle.Y, _
                         myRectangle.Width, _
                         myRectangle.Height)
                        e.Graphics.DrawString(ROW(COL), myFontRegular, Brushes.Black, myRectangle, myFormat)
                        leftX = leftX + myRectangle.Width
                    Next
                    topY = topY + myRectangle.Height
                    'CHECK TO BREAK PAGE
                    If topY >= e.MarginBounds.Height Then
                        ' Comparing with MarginBounds.Height rather than Bottom ends the table one
                        ' top margin (50 units) above the bottom margin, which leaves room for the
                        ' page number drawn under it. LastRec2 includes the row just drawn, so the
                        ' next page starts with the row after it.
                        LastRec2 = lR
                        myFormat.Alignment = StringAlignment.Far
                        leftX = e.MarginBounds.Left
                        myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                        ' Page number right-aligned on the line below the last row; only pages
                        ' that end in a break get one, so a date's final page carries none.
                        e.Graphics.DrawString(PageNo, myFontRegular, Brushes.Black, myRectangle, myFormat)
                        PageNo = PageNo + 1
                        e.HasMorePages = True
                        Exit Sub
                    End If
                Else
                    lR = lR + 1
                End If
            Next

            ' After the loop LastRec2 equals sqlTable1's row count, so on later pages a nonzero
            ' value marks this section as finished; an empty sqlTable1 leaves it 0.
            LastRec2 = lR


            leftX = e.MarginBounds.Left
            ' Same caption rule one level down: fresh caption before any sqlTable2 row was
            ' counted, continuation caption while sqlTable3 has none counted, no caption once the
            ' last section has started.
            If LastRec3 = 0 Then
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.FillRectangle(Brushes.LightGray, _
                                         myRectangle.Left, _
                                         myRectangle.Top, _
                                         myRectangle.Width, _
                                         myRectangle.Height)
                e.Graphics.DrawRectangle(Pens.Black, _
                     myRectangle.X, _
                     myRectangle.Y, _
                     myRectangle.Width, _
                     myRectangle.Height)
                e.Graphics.DrawString("Απουσίες όπως έχουν καταχωρηθεί απο τους καθηγητές:", myFontRegular, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height
            ElseIf LastRec4 = 0 Then
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.FillRectangle(Brushes.LightGray, _
                                         myRectangle.Left, _
                                         myRectangle.Top, _
                                         myRectangle.Width, _
                                         myRectangle.Height)
                e.Graphics.DrawRectangle(Pens.Black, _
                     myRectangle.X, _
                     myRectangle.Y, _
                     myRectangle.Width, _
                     myRectangle.Height)
                e.Graphics.DrawString("Απουσίες όπως έχουν καταχωρηθεί απο τους καθηγητές (συνέχεια):", myFontRegular, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height
            End If
            leftX = e.MarginBounds.Left
            mSizeF = New SizeF
            'EKTIMISI MEGETHOUS STILIS

            Dim oCols(sqlTable2.Columns.Count - 1) As SizeF
            ' Widths for sqlTable2 are measured the same way as for sqlTable1: header size first,
            ' then any wider cell text.
            For Each Col As DataColumn In sqlTable2.Columns
                mSizeF = e.Graphics.MeasureString(Col.ColumnName, myFontRegular)
                oCols(Col.Ordinal) = mSizeF
            Next

            'Loop all rows
            For Each ROW As DataRow In sqlTable2.Rows
                'Loop all columns
                For Each COL As DataColumn In sqlTable2.Columns
                    mSizeF = e.Graphics.MeasureString(ROW(COL), myFontRegular)
                    If mSizeF.Width > oCols(COL.Ordinal).Width Then oCols(COL.Ordinal) = mSizeF
                Next
            Next


            oStep = New SizeF(1, 0)
            oMaxSize = New SizeF
            Dim i As Integer
            For i = 0 To oCols.Length - 1
                oMaxSize += oCols(i)
            Next


            ' Same even growth as for the first table, one unit per column per round.
            While oMaxSize.Width < e.MarginBounds.Width
                For i = 0 To oCols.Length - 1
                    oCols(i) += oStep
                Next
                oMaxSize = New SizeF
                For i = 0 To oCols.Length - 1
                    oMaxSize += oCols(i)
                Next
            End While
            ' Shrinking continues while the total is too wide and at least one listed column is
            ' above its floor; every round either narrows a column or clears doITerate, so the
            ' loop ends. Indexing up to column 14 needs at least fifteen columns.
            Dim doITerate As Boolean = True
            While oMaxSize.Width > e.MarginBounds.Width And doITerate = True
                doITerate = False
                ' Only columns 1, 2, 3, 5, 6 and 10 to 14 may narrow, each down to its own floor:
                ' 80, 90, 60, 80, 80, then 70 for the last five.
                If oCols(1).Width > 80 Then
                    oCols(1) -= oStep ' 2 στήλες όπου μπορεί να μειωθεί το πλάτος τους
                    doITerate = True
                End If
                If oCols(2).Width > 90 Then
                    oCols(2) -= oStep ' 2 στήλες όπου μπορεί να μειωθεί το πλάτος τους
                    doITerate = True
                End If
                If oCols(3).Width > 60 Then
                    oCols(3) -= oStep ' 2 στήλες όπου μπορεί να μειωθεί το πλάτος τους
                    doITerate = True
                End If
                If oCols(5).Width > 80 Then
                    oCols(5) -= oStep ' 2 στήλες όπου μπορεί να μειωθεί το πλάτος τους
                    doITerate = True
                End If
                If oCols(6).Width > 80 Then
                    oCols(6) -= oStep ' 2 στήλες όπου μπορεί να μειωθεί το πλάτος τους
                    doITerate = True
                End If
                If oCols(10).Width > 70 Then
                    oCols(10) -= oStep ' 2 στήλες όπου μπορεί να μειωθεί το πλάτος τους
                    doITerate = True
                End If
                If oCols(11).Width > 70 Then
                    oCols(11) -= oStep ' 2 στήλες όπου μπορεί να μειωθεί το πλάτος τους
                    doITerate = True
                End If
                If oCols(12).Width > 70 Then
                    oCols(12) -= oStep ' 2 στήλες όπου μπορεί να μειωθεί το πλάτος τους
                    doITerate = True
                End If
                If oCols(13).Width > 70 Then
                    oCols(13) -= oStep ' 2 στήλες όπου μπορεί να μειωθεί το πλάτος τους
                    doITerate = True
                End If
                If oCols(14).Width > 70 Then
                    oCols(14) -= oStep ' 2 στήλες όπου μπορεί να μειωθεί το πλάτος τους
                    doITerate = True
                End If
                oMaxSize = New SizeF
                For i = 0 To oCols.Length - 1
                    oMaxSize += oCols(i)
                Next
            End While
            ' Column 0 settles the difference either way: it widens by any shortfall, or, if the
            ' floors stopped the loop at a total of 1030 against 1000, it narrows by 30.
            oCols(0).Width -= oMaxSize.Width - e.MarginBounds.Width 'προσαρμογή για να γεμίσει όλο το πλάτος του περιθωρίου

            'prepare headers, if the columns are only some
            If LastRec4 = 0 Then
                ' sqlTable2 headers repeat on every page until sqlTable3 rows have started.
                For Each col As DataColumn In sqlTable2.Columns
                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, oCols(col.Ordinal).Width, 22)
                    e.Graphics.FillRectangle(Brushes.LightGray, _
                                             myRectangle.Left, _
                                             myRectangle.Top, _
                                             myRectangle.Width, _
                                             myRectangle.Height)
                    e.Graphics.DrawRectangle(Pens.Black, _
                     myRectangle.X, _
                     myRectangle.Y, _
                     myRectangle.Width, _
                     myRectangle.Height)

                    e.Graphics.DrawString(col.ColumnName, _
                                     myFontRegular, Brushes.Black, _
                                     myRectangle, myFormat)
                    leftX = leftX + myRectangle.Width
                Next
                topY = topY + myRectangle.Height
            End If
            ' ROWIdx counts every row seen; rows below LastRec3 were printed on earlier pages.
            Dim ROWIdx As Integer = 0
            For Each ROW As DataRow In sqlTable2.Rows
                If ROWIdx < LastRec3 Then
                    ROWIdx = ROWIdx + 1
                Else
                    ROWIdx = ROWIdx + 1
                    leftX = e.MarginBounds.Left
                    Dim f As Font = myFontRegular
                    ' A row whose Στολή, Ενόχληση or Δραστηριότητα value is True is drawn in the
                    ' strikeout font; the three values are combined with Or, so each must convert
                    ' to Boolean.
                    If ROW("Στολή") Or ROW("Ενόχληση") Or ROW("Δραστηριότητα") Then f = myFontStrikeOut
                    For Each COL As DataColumn In sqlTable2.Columns
                        myFormat.Alignment = StringAlignment.Near
                        ' Rows in this table are 44 high, room for two lines of text, against 22
                        ' in the other tables.
                        myRectangle = New RectangleF(leftX, topY, oCols(COL.Ordinal).Width, 44)
                        e.Graphics.DrawRectangle(Pens.Black, _
                         myRectangle.X, _
                         myRectangle.Y, _
                         myRectangle.Width, _
                         myRectangle.Height)
                        ' Cells whose text is "False" print empty, so only set flags show; "True"
                        ' and all other values print as they are.
                        e.Graphics.DrawString(If(ROW(COL).ToString = "False", "", ROW(COL)), f, Brushes.Black, myRectangle, myFormat)
                        leftX = leftX + myRectangle.Width
                    Next


                    topY = topY + myRectangle.Height

                    If topY >= e.MarginBounds.Height Then
                        ' Same break rule as the first table: LastRec3 keeps the count including
                        ' this row, a page number is written, and the next page resumes with the
                        ' following row.
                        LastRec3 = ROWIdx
                        myFormat.Alignment = StringAlignment.Far
                        leftX = e.MarginBounds.Left
                        myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                        e.Graphics.DrawString(PageNo, myFontRegular, Brushes.Black, myRectangle, myFormat)
                        PageNo = PageNo + 1
                        e.HasMorePages = True
                        Exit Sub
                    End If
                End If
            Next
            ' LastRec3 now equals sqlTable2's row count, marking this section as finished on later
            ' pages.
            LastRec3 = ROWIdx

            leftX = e.MarginBounds.Left
            ' The last section's caption switches to the continuation text whenever sqlTable3 rows
            ' have already been counted.
            If LastRec4 = 0 Then
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.FillRectangle(Brushes.LightGray, _
                                         myRectangle.Left, _
                                         myRectangle.Top, _
                                         myRectangle.Width, _
                                         myRectangle.Height)
                e.Graphics.DrawRectangle(Pens.Black, _
                     myRectangle.X, _
                     myRectangle.Y, _
                     myRectangle.Width, _
                     myRectangle.Height)

                e.Graphics.DrawString("Αποβολές (για τις οποίες δεν έχει καταχωρηθεί απουσία από καθηγητές) όπως έχουν καταχωρηθεί από τους ΒΔ:", myFontRegular, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height
            Else
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.FillRectangle(Brushes.LightGray, _
                                         myRectangle.Left, _
                                         myRectangle.Top, _
                                         myRectangle.Width, _
                                         myRectangle.Height)
                e.Graphics.DrawRectangle(Pens.Black, _
                     myRectangle.X, _
                     myRectangle.Y, _
                     myRectangle.Width, _
                     myRectangle.Height)
                e.Graphics.DrawString("Αποβολές (για τις οποίες δεν έχει καταχωρηθεί απουσία από καθηγητές) όπως έχουν καταχωρηθεί από τους ΒΔ (συνέχεια):", myFontRegular, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height

            End If
            mSizeF = New SizeF
            'EKTIMISI MEGETHOUS STILIS



            Dim oCols3(sqlTable3.Columns.Count - 1) As SizeF
            ' Widths for sqlTable3 follow the same measure, grow and shrink steps as sqlTable1,
            ' again narrowing only columns 1 and 3 and giving the remainder to column 0.
            For Each Col As DataColumn In sqlTable3.Columns
                mSizeF = e.Graphics.MeasureString(Col.ColumnName, myFontRegular)
                oCols3(Col.Ordinal) = mSizeF
            Next

            'Loop all rows
            For Each ROW As DataRow In sqlTable3.Rows
                'Loop all columns
                For Each COL As DataColumn In sqlTable3.Columns
                    mSizeF = e.Graphics.MeasureString(ROW(COL), myFontRegular)
                    If mSizeF.Width > oCols3(COL.Ordinal).Width Then oCols3(COL.Ordinal) = mSizeF
                Next
            Next


            oStep = New SizeF(1, 0)
            oMaxSize = New SizeF
            For i = 0 To oCols3.Length - 1
                oMaxSize += oCols3(i)
            Next


            While oMaxSize.Width < e.MarginBounds.Width
                For i = 0 To oCols3.Length - 1
                    oCols3(i) += oStep
                Next
                oMaxSize = New SizeF
                For i = 0 To oCols3.Length - 1
                    oMaxSize += oCols3(i)
                Next
            End While


            While oMaxSize.Width > e.MarginBounds.Width
                oCols3(1) -= oStep ' 2 στήλες όπου μπορεί να μειωθεί το πλάτος τους
                oCols3(3) -= oStep
                oMaxSize = New SizeF
                For i = 0 To oCols3.Length - 1
                    oMaxSize += oCols3(i)
                Next
            End While
            oCols3(0).Width -= oMaxSize.Width - e.MarginBounds.Width 'προσαρμογή για να γεμίσει όλο το πλάτος του περιθωρίου

            'LOOP FOR PREPARING HEADER COLUMNS
            For Each col As DataColumn In sqlTable3.Columns
                ' These headers are drawn whenever a page reaches this section, including pages
                ' that resume inside it.
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, oCols3(col.Ordinal).Width, 22)
                e.Graphics.FillRectangle(Brushes.LightGray, _
                                         myRectangle.Left, _
                                         myRectangle.Top, _
                                         myRectangle.Width, _
                                         myRectangle.Height)


                e.Graphics.DrawRectangle(Pens.Black, _
     myRectangle.X, _
     myRectangle.Y, _
     myRectangle.Width, _
     myRectangle.Height)

                e.Graphics.DrawString(col.ColumnName, _
                                 myFontRegular, Brushes.Black, _
                                 myRectangle, myFormat)
                leftX = leftX + myRectangle.Width
            Next
            topY = topY + myRectangle.Height


            'PREPARE BODY ROWS
            lR = 0
            For Each ROW As DataRow In sqlTable3.Rows

                If lR >= LastRec4 Then
                    lR = lR + 1

                    leftX = e.MarginBounds.Left
                    For Each COL As DataColumn In sqlTable3.Columns
                        myFormat.Alignment = StringAlignment.Near
                        myRectangle = New RectangleF(leftX, topY, oCols3(COL.Ordinal).Width, 22)
                        e.Graphics.DrawRectangle(Pens.Black, _
                         myRectangle.X, _
                         myRectangle.Y, _
                         myRectangle.Width, _
                         myRectangle.Height)

                        e.Graphics.DrawString(ROW(COL), myFontRegular, Brushes.Black, myRectangle, myFormat)
                        leftX = leftX + myRectangle.Width
                    Next
                    topY = topY + myRectangle.Height
                    'CHECK TO BREAK PAGE
                    If topY >= e.MarginBounds.Height Then
                        ' A break in the last table saves its row count in LastRec4; the next page
                        ' skips the finished sections and resumes here under the continuation
                        ' caption.
                        LastRec4 = lR
                        myFormat.Alignment = StringAlignment.Far
                        leftX = e.MarginBounds.Left
                        myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                        e.Graphics.DrawString(PageNo, myFontRegular, Brushes.Black, myRectangle, myFormat)
                        PageNo = PageNo + 1
                        e.HasMorePages = True
                        Exit Sub
                    End If
                Else
                    lR = lR + 1
                End If
            Next

            LastRec4 = lR

            ' The date is complete: LastRec1 moves to the next date, the section counters return
            ' to 0, and the tables are replaced with empty ones so the next date loads its own
            ' data.
            LastRec1 = intIdx + 1
            LastRec2 = 0
            LastRec3 = 0
            LastRec4 = 0
            sqlTable1 = New DataTable
            sqlTable2 = New DataTable
            sqlTable3 = New DataTable

            ' Each remaining date starts on a new page; after the last date HasMorePages stays
            ' False and the document ends.
            If LastRec1 < dtPrintList.Count Then e.HasMorePages = True : Exit Sub

        Next

    End Sub

    ''' <summary>
    ''' Entry point for the absence report over a list of dates; DoNotDisplayKanenas is kept in
    ''' bParam1 and passed on to LoadAbsenceReport. The report prints in landscape on A4.
    ''' </summary>
    Public Sub PrintAbsenceReport(ByVal dt As List(Of Date), ByVal DoNotDisplayKanenas As Boolean)

        dtPrintList = dt
        PageNo = 1
        LastRec1 = 0
        LastRec2 = 0
        LastRec3 = 0
        LastRec4 = 0
        ' Empty tables make the first page load each table for the first date.
        sqlTable1 = New DataTable
        sqlTable2 = New DataTable
        sqlTable3 = New DataTable
        bParam1 = DoNotDisplayKanenas

        Dim printDocument1 As New System.Drawing.Printing.PrintDocument
        AddHandler printDocument1.PrintPage, AddressOf PrintAbsenceReport_PrintPage
        ' Also reset when each rendering begins, so printing from the preview starts again at the first date.
        AddHandler printDocument1.BeginPrint, Sub(s, ev)
                                                  PageNo = 1 : LastRec1 = 0 : LastRec2 = 0 : LastRec3 = 0 : LastRec4 = 0
                                              End Sub

        Dim printDialog1 As New PrintDialog

        printDocument1.DefaultPageSettings.Landscape = True
        ' A new PrinterSettings describes the default printer, whose paper list is searched for
        ' A4.
        Dim printerSettings As New PrinterSettings()
        Dim paperSizes As IEnumerable(Of PaperSize) = printerSettings.PaperSizes.Cast(Of PaperSize)()
        ' First throws InvalidOperationException when the list holds no A4 size, so this report
        ' needs a default printer offering A4; dgvPrint instead keeps the default size.
        Dim paperSize As PaperSize = paperSizes.First(Function(size) size.Kind = PaperKind.A4)
        printDocument1.DefaultPageSettings.PaperSize = paperSize
        ' Half-inch margins on every side, in hundredths of an inch.
        printDocument1.DefaultPageSettings.Margins = New Drawing.Printing.Margins(50, 50, 50, 50)
        printDialog1.Document = (printDocument1) 'add the document to the dialog box...        

        Dim result As DialogResult = printDialog1.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            printDocument1.Print()
        Else
            ' As in dgvPrint, cancelling the print dialog opens a preview instead of doing
            ' nothing.
            Dim prevw As New PrintPreviewDialog
            prevw.Document = printDocument1
            prevw.ShowDialog()
        End If
    End Sub
    'END OF ABSENCE REPORTS

    'ΙΔΙΑ ΡΟΥΤΙΝΑ ΜΕ PrintOffenceAselector_ReportForSecretary στο Offences_Report.vb
    Private Sub PrintOffenceAssignReportForSecretary_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Where on the page to put the title, top, left, right, and bottom margins
        Dim leftX As Single = e.MarginBounds.Left
        Dim fFontSize As Integer = 12
        Dim myFontName As String = "Arial"
        Dim myFontStyleBold As FontStyle = FontStyle.Bold
        Dim myFontStyleStrikeOut As FontStyle = FontStyle.Bold Or FontStyle.Strikeout
        Dim myFontStyleBoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim myFontStyleBoldItalic As FontStyle = FontStyle.Bold Or FontStyle.Italic
        Dim topY As Single = e.MarginBounds.Top

        Dim myRectangle As RectangleF
        Dim oBounds As Single = 0
        Dim mSizeF As New SizeF
        Dim oMaxSize As SizeF
        Dim myFontBold As New Font(myFontName, fFontSize, myFontStyleBold)
        Dim myFontBoldUnderline As New Font(myFontName, fFontSize, myFontStyleBoldUnderline)
        Dim myFontBoldSmall As New Font(myFontName, 8, myFontStyleBold)
        Dim myFontBoldSmallStrikeOut As New Font(myFontName, 8, myFontStyleStrikeOut)
        Dim myFontBoldItalicSmall As New Font(myFontName, 8, myFontStyleBoldItalic)
        Dim myFontSmall As New Font(myFontName, 6, myFontStyleBold)
        Dim myFontTitle As New Font(myFontName, 14, myFontStyleBold)
        Dim intY As Integer
        Dim myBrush As Brush = Brushes.Black
        Dim myFormat As New StringFormat(StringFormatFlags.LineLimit)
        myFormat.LineAlignment = StringAlignment.Center
        myFormat.Alignment = StringAlignment.Center
        myFormat.Trimming = StringTrimming.EllipsisCharacter
        Dim dashedPen As New Pen(Color.Black)
        dashedPen.DashPattern = {1.0F, 2.0F}

        Dim UseBorder As Boolean() = New Boolean(3) {}

        'Return settings
        Dim SchoolSettings = From Settings In mdCopyTablesToPublicVar.Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

        Dim dt7 As DataTable = New DataTable
        dt7.Columns.Add("SchoolName", Type.GetType("System.String"))
        dt7.Columns.Add("SchoolYear", Type.GetType("System.String"))

        For Each Setting In SchoolSettings
            Dim row As DataRow = dt7.NewRow
            row.Item("SchoolName") = Setting.SchoolName
            row.Item("SchoolYear") = Setting.SchoolYear
            dt7.Rows.Add(row)
        Next

        If dt7.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf _
                                & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If
        myFormat.Alignment = StringAlignment.Near
        myRectangle = New RectangleF(leftX, topY, 400, 22)
        ' This report prints the school line in the small bold font, unlike the absence report.
        e.Graphics.DrawString(dt7.Rows(0)("SchoolName"), myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
        myFormat.Alignment = StringAlignment.Far
        myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dt7.Rows(0)("SchoolYear"), myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
        topY = topY + myRectangle.Height

        Dim startIdx As Integer = LastRec1
        ' One offence record ID per iteration, each starting on a new page. For the ID at LastRec1
        ' it lists the Absence_Delay rows linked to it, one line per row from LastRec2 on, with
        ' teacher, weekday and date, period, subject and TmSynd; when the page fills, LastRec2
        ' keeps the next row and the next page skips the title block.
        For intIdx = startIdx To iPrintList.Count - 1
            Dim iofID As Integer = iPrintList(intIdx)

            ' The ID is an Integer, so it enters the SQL as digits; rows come ordered by date and
            ' period, the order LastRec2 indexes into.
            Dim mSQL = "SELECT * FROM Absence_Delay JOIN Students ON Students.StudentID=Absence_Delay.StudentID WHERE tblOffences_StudentsID=" & iofID & "  " & "order by AbDate, Period"

            Dim dtAbsence_Delay As DataTable = RunSqlAccessR(mSQL, -10, 0)

            ' IDs with no rows are skipped without using a page: LastRec1 and the loop index move
            ' on and the page counters reset, until a row is found or the last ID is reached.
            While dtAbsence_Delay.Rows.Count = 0 And LastRec1 < iPrintList.Count - 1
                LastRec1 = LastRec1 + 1
                intIdx = LastRec1
                PageNo = 1
                LastRec2 = 0
                LastRec3 = 0
                iofID = iPrintList(intIdx)

                mSQL = "SELECT * FROM Absence_Delay JOIN Students ON Students.StudentID=Absence_Delay.StudentID WHERE tblOffences_StudentsID=" & iofID & "  " & "order by AbDate, Period"

                dtAbsence_Delay = RunSqlAccessR(mSQL, -10, 0)
            End While

            ' Still nothing at the last ID: the message is shown only when the list held just this
            ' one ID, and the page carries only the school line.
            If dtAbsence_Delay.Rows.Count = 0 Then
                If iPrintList.Count = 1 Then MsgBox("Ο μαθητής δεν έχει τιμωρηθεί με αποβολή. Η επιστολή δεν μπορεί να εκτυπωθεί.", MsgBoxStyle.Information, "Ενημέρωση")
                LastRec1 = intIdx + 1
                If LastRec1 < iPrintList.Count Then e.HasMorePages = True : PageNo = 1 : LastRec2 = 0 : LastRec3 = 0
                Exit Sub
            End If

            ' Student details come from the first row; every row shares the same offence record
            ' ID.
            Dim sStudent1 As String = dtAbsence_Delay.Rows(0)("AM") & " " &
                                        dtAbsence_Delay.Rows(0)("Class") & " " &
                                        dtAbsence_Delay.Rows(0)("LastName") & " " &
                                        dtAbsence_Delay.Rows(0)("FirstName")
            'Prepare Sql String for the subsequent info
            mSQL = "SELECT  COALESCE((SELECT TOP(1) TeacherName from TimeTable where tmsynd=Absence_Delay.TmSynd and subject =Absence_Delay.Subject),'') AS TeacherName
,FORMAT(CAST(AbDate AS DATE), 'dddd', 'EL-gr') AS Day, AbDate 
,Period,Subject,TmSynd

  FROM Absence_Delay JOIN Students ON Students.StudentID=Absence_Delay.StudentID 
 WHERE tblOffences_StudentsID=" & iofID & " order by AbDate, Absence_Delay.Period"
            ' The second query returns the same rows in the same order, adding the teacher from
            ' the first TimeTable row with the same TmSynd and Subject (an empty string when none
            ' matches) and the weekday name from FORMAT with the el-GR culture.
            Dim dtAbsence_Delay_FUTURE As DataTable = RunSqlAccessR(mSQL, -10, 0)

            leftX = e.MarginBounds.Left


            'SINTAKTIS
            If LastRec2 = 0 Then
                ' The title block, with print date, the first row's Teacher value and the student
                ' details, is drawn only on an ID's first page.
                myFormat.Alignment = StringAlignment.Center
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("Ενημέρωση για αποβολή μαθητή", myFontTitle, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height
                leftX = e.MarginBounds.Left
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & GetDateTimeFromSQLServer.ToLongDateString, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height

                leftX = e.MarginBounds.Left
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("Όνομα Β.Δ.: " + dtAbsence_Delay.Rows(0)("Teacher"), myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height
                leftX = e.MarginBounds.Left
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("ΣΤΟΙΧΕΙΑ ΜΑΘΗΤΗ: " + sStudent1, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height
            End If

            If LastRec2 = 0 Then
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.FillRectangle(Brushes.LightGray, _
                                         myRectangle.Left, _
                                         myRectangle.Top, _
                                         myRectangle.Width, _
                                         myRectangle.Height)
                e.Graphics.DrawRectangle(Pens.Black, _
                     myRectangle.X, _
                     myRectangle.Y, _
                     myRectangle.Width, _
                     myRectangle.Height)
                e.Graphics.DrawString("Περίοδοι για τις οποίες έχει αποβληθεί ο μαθητής/τρια:", myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height
            ElseIf LastRec3 = 0 Then
                ' LastRec3 is only ever reset in this report, so every later page of an ID gets
                ' the continuation caption.
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.FillRectangle(Brushes.LightGray, _
                                         myRectangle.Left, _
                                         myRectangle.Top, _
                                         myRectangle.Width, _
                                         myRectangle.Height)
                e.Graphics.DrawRectangle(Pens.Black, _
                     myRectangle.X, _
                     myRectangle.Y, _
                     myRectangle.Width, _
                     myRectangle.Height)
                e.Graphics.DrawString("Περίοδοι για τις οποίες έχει αποβληθεί ο μαθητής/τρια (συνέχεια):", myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                topY = topY + myRectangle.Height
            End If

            ' Header cells have fixed widths of 227, 120, 80, 150 and 150, totalling 727, the
            ' margin width of portrait A4 (827 less two 50 margins); they repeat on every page.
            leftX = e.MarginBounds.Left
            myFormat.Alignment = StringAlignment.Near
            myRectangle = New RectangleF(leftX, topY, 227, 22)
            e.Graphics.FillRectangle(Brushes.LightGray, _
                                     myRectangle.Left, _
                                     myRectangle.Top, _
                                     myRectangle.Width, _
                                     myRectangle.Height)
            e.Graphics.DrawRectangle(Pens.Black, _
                 myRectangle.X, _
                 myRectangle.Y, _
                 myRectangle.Width, _
                 myRectangle.Height)
            e.Graphics.DrawString("Όνομα Διδάσκοντος", myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
            leftX = leftX + myRectangle.Width

            myFormat.Alignment = StringAlignment.Near
            myRectangle = New RectangleF(leftX, topY, 120, 22)
            e.Graphics.FillRectangle(Brushes.LightGray, _
                                     myRectangle.Left, _
                                     myRectangle.Top, _
                                     myRectangle.Width, _
                                     myRectangle.Height)
            e.Graphics.DrawRectangle(Pens.Black, _
                 myRectangle.X, _
                 myRectangle.Y, _
                 myRectangle.Width, _
                 myRectangle.Height)
            e.Graphics.DrawString("Μέρα - Ημ.", myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
            leftX = leftX + myRectangle.Width

            myFormat.Alignment = StringAlignment.Near
            myRectangle = New RectangleF(leftX, topY, 80, 22)
            e.Graphics.FillRectangle(Brushes.LightGray, _
                                     myRectangle.Left, _
                                     myRectangle.Top, _
                                     myRectangle.Width, _
                                     myRectangle.Height)
            e.Graphics.DrawRectangle(Pens.Black, _
                 myRectangle.X, _
                 myRectangle.Y, _
                 myRectangle.Width, _
                 myRectangle.Height)
            e.Graphics.DrawString("Περίοδος", myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
            leftX = leftX + myRectangle.Width

            myFormat.Alignment = StringAlignment.Near
            myRectangle = New RectangleF(leftX, topY, 150, 22)
            e.Graphics.FillRectangle(Brushes.LightGray, _
                                     myRectangle.Left, _
                                     myRectangle.Top, _
                                     myRectangle.Width, _
                                     myRectangle.Height)
            e.Graphics.DrawRectangle(Pens.Black, _
                 myRectangle.X, _
                 myRectangle.Y, _
                 myRectangle.Width, _
                 myRectangle.Height)
            e.Graphics.DrawString("Μάθημα", myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
            leftX = leftX + myRectangle.Width

            myFormat.Alignment = StringAlignment.Near
            myRectangle = New RectangleF(leftX, topY, 150, 22)
            e.Graphics.FillRectangle(Brushes.LightGray, _
                                     myRectangle.Left, _
                                     myRectangle.Top, _
                                     myRectangle.Width, _
                                     myRectangle.Height)
            e.Graphics.DrawRectangle(Pens.Black, _
                 myRectangle.X, _
                 myRectangle.Y, _
                 myRectangle.Width, _
                 myRectangle.Height)
            e.Graphics.DrawString("Τμ/Συνδ", myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
            leftX = leftX + myRectangle.Width
            topY = topY + myRectangle.Height

            ' Resumes at LastRec2, the first absence row not yet drawn for this ID.
            For x = LastRec2 To dtAbsence_Delay.Rows.Count - 1
                ' A row finds its details only when GetDayNameByDate returns the same text as the
                ' query's el-GR weekday name.
                Dim Day As String = GetDayNameByDate(dtAbsence_Delay.Rows(x)("AbDate"))
                Dim prnDay = CDate(dtAbsence_Delay.Rows(x)("AbDate")).ToString("dd/MM")
                Dim prnPeriod = CInt(dtAbsence_Delay.Rows(x)("Period"))
                Dim prnTmSynd = CStr(dtAbsence_Delay.Rows(x)("TmSynd"))
                ' Details are looked up in the second query's result by weekday, period and
                ' TmSynd, not by row position.
                Dim FutureAssign = From sql_pr In dtAbsence_Delay_FUTURE Where sql_pr("Day") = Day And sql_pr("Period") = prnPeriod And sql_pr("TmSynd") = prnTmSynd Select New With {.TeacherName = sql_pr("TeacherName"), .Day = sql_pr("Day"), .Period = sql_pr("Period"), .Subject = sql_pr("Subject"), .TmSynd = sql_pr("TmSynd")}
                ' All matches are drawn on the current line; topY moves only after this loop, so a
                ' row without a match leaves an empty line.
                For Each ROW In FutureAssign
                    leftX = e.MarginBounds.Left
                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, 227, 22)
                    e.Graphics.DrawRectangle(Pens.Black, _
                                         myRectangle.X, _
                                         myRectangle.Y, _
                                         myRectangle.Width, _
                                         myRectangle.Height)

                    e.Graphics.DrawString(ROW.TeacherName, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                    leftX = leftX + myRectangle.Width

                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, 120, 22)
                    e.Graphics.DrawRectangle(Pens.Black, _
                                         myRectangle.X, _
                                         myRectangle.Y, _
                                         myRectangle.Width, _
                                         myRectangle.Height)

                    e.Graphics.DrawString(ROW.Day & " - " & prnDay, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                    leftX = leftX + myRectangle.Width

                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, 80, 22)
                    e.Graphics.DrawRectangle(Pens.Black, _
                                         myRectangle.X, _
                                         myRectangle.Y, _
                                         myRectangle.Width, _
                                         myRectangle.Height)

                    e.Graphics.DrawString(ROW.Period, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                    leftX = leftX + myRectangle.Width

                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, 150, 22)
                    e.Graphics.DrawRectangle(Pens.Black, _
                                         myRectangle.X, _
                                         myRectangle.Y, _
                                         myRectangle.Width, _
                                         myRectangle.Height)

                    e.Graphics.DrawString(ROW.Subject, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                    leftX = leftX + myRectangle.Width

                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, 150, 22)
                    e.Graphics.DrawRectangle(Pens.Black, _
                                         myRectangle.X, _
                                         myRectangle.Y, _
                                         myRectangle.Width, _
                                         myRectangle.Height)
                    e.Graphics.DrawString(ROW.TmSynd, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)

                    leftX = leftX + myRectangle.Width

                Next
                ' Advances by the last rectangle's height, 22.
                topY = topY + myRectangle.Height
                ' LastRec2 is advanced before the break test, so the next page starts with the
                ' following row; this report draws no page number.
                LastRec2 = LastRec2 + 1
                ' As in the absence report, the limit is MarginBounds.Height, 50 units above the
                ' bottom margin with these margins.
                If topY > e.MarginBounds.Height Then
                    e.HasMorePages = True
                    Exit Sub
                End If
            Next
            ' ID complete: the next ID starts a new page with LastRec2 cleared, so its title block
            ' is drawn.
            LastRec1 = intIdx + 1
            If LastRec1 < iPrintList.Count Then e.HasMorePages = True : LastRec2 = 0 : Exit Sub
        Next
    End Sub

    ''' <summary>
    ''' Entry point for the offence-record absence list; iPL holds the record IDs, printed in order,
    ''' in portrait on A4.
    ''' </summary>
    Public Sub PrintOffenceAssignReportForSecretary(ByVal iPL As List(Of Integer))

        iPrintList = iPL
        PageNo = 1
        LastRec1 = 0
        LastRec2 = 0
        LastRec3 = 0


        Dim printDocument1 As New System.Drawing.Printing.PrintDocument
        AddHandler printDocument1.PrintPage, AddressOf PrintOffenceAssignReportForSecretary_PrintPage
        ' Also reset when each rendering begins, so printing from the preview starts again at the first record.
        AddHandler printDocument1.BeginPrint, Sub(s, ev)
                                                  PageNo = 1 : LastRec1 = 0 : LastRec2 = 0 : LastRec3 = 0
                                              End Sub

        Dim printDialog1 As New PrintDialog

        printDocument1.DefaultPageSettings.Landscape = False
        Dim printerSettings As New PrinterSettings()
        Dim paperSizes As IEnumerable(Of PaperSize) = printerSettings.PaperSizes.Cast(Of PaperSize)()
        Dim paperSize As PaperSize = paperSizes.First(Function(size) size.Kind = PaperKind.A4)
        printDocument1.DefaultPageSettings.PaperSize = paperSize
        printDocument1.DefaultPageSettings.Margins = New Drawing.Printing.Margins(50, 50, 50, 50)
        printDialog1.Document = (printDocument1) 'add the document to the dialog box...        

        Dim result As DialogResult = printDialog1.ShowDialog()

        If result = Windows.Forms.DialogResult.OK Then
            printDocument1.Print()
        Else
            Dim prevw As New PrintPreviewDialog
            prevw.Document = printDocument1
            prevw.ShowDialog()
        End If
    End Sub

    'ΡΟΥΤΙΝΑ ΜΕ PrintStudentCatalogue ΣΤΟ DesignStudentCatalogue ΓΙΑ DESIGN
    Dim stPrintList As List(Of String)
    ''' <summary>
    ''' PrintPage handler for PrintStudentCatalogue. For each class name from LastRec1 it queries
    ''' the class's students and draws a heading and a table of serial, AM, surname, first name and
    ''' class plus three empty columns. When a row would cross the bottom margin it saves the row
    ''' index in LastRec2 and breaks the page. Each class starts on a new page.
    ''' </summary>
    Private Sub PrintStudentCatalogue_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Where on the page to put the title, top, left, right, and bottom margins
        Dim leftX As Single = e.MarginBounds.Left
        Dim fFontSize As Integer = 12
        Dim myFontName As String = "Arial"
        Dim myFontStyleBold As FontStyle = FontStyle.Bold
        Dim myFontStyleStrikeOut As FontStyle = FontStyle.Bold Or FontStyle.Strikeout
        Dim myFontStyleBoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim myFontStyleBoldItalic As FontStyle = FontStyle.Bold Or FontStyle.Italic
        Dim topY As Single = e.MarginBounds.Top

        Dim myRectangle As RectangleF
        Dim oBounds As Single = 0
        Dim mSizeF As New SizeF
        Dim oMaxSize As SizeF
        Dim myFontBold As New Font(myFontName, fFontSize, myFontStyleBold)
        Dim myFontBoldUnderline As New Font(myFontName, fFontSize, myFontStyleBoldUnderline)
        Dim myFontBoldSmall As New Font(myFontName, 8, myFontStyleBold)
        Dim myFontBoldSmallStrikeOut As New Font(myFontName, 8, myFontStyleStrikeOut)
        Dim myFontBoldItalicSmall As New Font(myFontName, 8, myFontStyleBoldItalic)
        Dim myFontSmall As New Font(myFontName, 6, myFontStyleBold)
        Dim myFontTitle As New Font(myFontName, 14, myFontStyleBold)
        Dim intY As Integer
        Dim myBrush As Brush = Brushes.Black
        Dim myFormat As New StringFormat(StringFormatFlags.LineLimit)
        myFormat.LineAlignment = StringAlignment.Center
        myFormat.Alignment = StringAlignment.Center
        myFormat.Trimming = StringTrimming.EllipsisCharacter
        Dim dashedPen As New Pen(Color.Black)
        dashedPen.DashPattern = {1.0F, 2.0F}

        Dim UseBorder As Boolean() = New Boolean(3) {}

        'Return settings
        Dim SchoolSettings = From Settings In mdCopyTablesToPublicVar.Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

        Dim dt7 As DataTable = New DataTable
        dt7.Columns.Add("SchoolName", Type.GetType("System.String"))
        dt7.Columns.Add("SchoolYear", Type.GetType("System.String"))

        For Each Setting In SchoolSettings
            Dim row As DataRow = dt7.NewRow
            row.Item("SchoolName") = Setting.SchoolName
            row.Item("SchoolYear") = Setting.SchoolYear
            dt7.Rows.Add(row)
        Next
        If dt7.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf _
                                & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If
        myFormat.Alignment = StringAlignment.Near
        myRectangle = New RectangleF(leftX, topY, 400, 22)
        e.Graphics.DrawString(dt7.Rows(0)("SchoolName"), myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
        myFormat.Alignment = StringAlignment.Far
        myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dt7.Rows(0)("SchoolYear"), myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
        topY = topY + myRectangle.Height

        ' RowsNeeded scales every row height; at 1, rows are 30 high with 22-high text boxes.
        Dim RowsNeeded = 1

        For iPrint = LastRec1 To stPrintList.Count - 1
            Dim sClass As String = stPrintList(iPrint)
            Dim mSQL As String
            'new query including studen choices
            mSQL = "SELECT ROW_NUMBER() OVER (ORDER BY Επώνυμο, Όνομα) AS ΑΑ, * FROM(
SELECT 
	[AM] AS ΑΜ
      ,[LastName] AS Επώνυμο
      ,[FirstName] AS Όνομα
      
      ,[Class] AS Τμήμα
     
  FROM Students
  WHERE Class='" & Replace(sClass, "'", "''") & "'
  UNION
  SELECT 
  [AM] AS ΑΜ
      ,[LastName] AS Επώνυμο
      ,[FirstName] AS Όνομα
     
      ,[Class] AS Τμήμα
     
  FROM Students
  JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID
  WHERE Choice='" & Replace(sClass, "'", "''") & "'
) AS Set1
  ORDER BY Επώνυμο, Όνομα"
            Dim dt As DataTable
            ' Students whose Class equals the name are combined with students whose StudentChoices
            ' Choice equals it; UNION drops rows identical in every column, and ROW_NUMBER over
            ' surname and first name gives the ΑΑ serial. Doubling apostrophes keeps names
            ' containing ' inside the SQL string literal.
            dt = RunSqlAccessR(mSQL, -10, 0)

            myFormat.Alignment = StringAlignment.Center
            ' The heading box is 44 high, twice the usual line.
            myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 44)
            e.Graphics.DrawString("Κατάλογος Μαθητών", myFontBoldUnderline, Brushes.Black, myRectangle, myFormat)
            topY = topY + myRectangle.Height
            myFormat.Alignment = StringAlignment.Near
            ' Label in a 220-wide box; the class name fills the rest, the margin width less 220,
            ' since leftX then sits 220 right of the margin.
            myRectangle = New RectangleF(leftX, topY, 220, RowsNeeded * 22)
            e.Graphics.DrawString("Τμήμα/Συνδιδασκαλία:", myFontBold, Brushes.Black, myRectangle, myFormat)
            leftX = leftX + myRectangle.Width

            myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width - leftX + e.MarginBounds.Left, RowsNeeded * 22)
            e.Graphics.DrawString(sClass, myFontBold, Brushes.Black, myRectangle, myFormat)
            leftX = e.MarginBounds.Left
            topY = topY + myRectangle.Height
            ' Advancing twice leaves an empty line under the class name.
            topY = topY + myRectangle.Height

            ' Header cells are 30 high and gray, with white text in a 22-high box set 4 down, so
            ' the text centre sits at 15, the middle of the cell.
            myRectangle = New RectangleF(leftX, topY, 40, RowsNeeded * 30)
            e.Graphics.FillRectangle(Brushes.Gray, myRectangle)
            e.Graphics.DrawRectangle(Pens.Black, myRectangle.Left, myRectangle.Top, myRectangle.Width, myRectangle.Height)
            myFormat.Alignment = StringAlignment.Center
            myRectangle = New RectangleF(leftX, topY + 4, 40, RowsNeeded * 22)
            e.Graphics.DrawString("A/A", myFontBold, Brushes.White, myRectangle, myFormat)
            myFormat.Alignment = StringAlignment.Center
            leftX = leftX + myRectangle.Width

            myRectangle = New RectangleF(leftX, topY, 50, RowsNeeded * 30)
            e.Graphics.FillRectangle(Brushes.Gray, myRectangle)
            e.Graphics.DrawRectangle(Pens.Black, myRectangle.Left, myRectangle.Top, myRectangle.Width, myRectangle.Height)
            myRectangle = New RectangleF(leftX, topY + 4, 50, RowsNeeded * 22)
            e.Graphics.DrawString("ΑΜ", myFontBold, Brushes.White, myRectangle, myFormat)

            leftX = leftX + myRectangle.Width

            myRectangle = New RectangleF(leftX, topY, 180, RowsNeeded * 30)
            e.Graphics.FillRectangle(Brushes.Gray, myRectangle)
            e.Graphics.DrawRectangle(Pens.Black, myRectangle.Left, myRectangle.Top, myRectangle.Width, myRectangle.Height)

            myRectangle = New RectangleF(leftX, topY + 4, 180, RowsNeeded * 22)
            e.Graphics.DrawString("Επίθετο", myFontBold, Brushes.White, myRectangle, myFormat)

            leftX = leftX + myRectangle.Width

            myRectangle = New RectangleF(leftX, topY, 180, RowsNeeded * 30)
            e.Graphics.FillRectangle(Brushes.Gray, myRectangle)
            e.Graphics.DrawRectangle(Pens.Black, myRectangle.Left, myRectangle.Top, myRectangle.Width, myRectangle.Height)

            myRectangle = New RectangleF(leftX, topY + 4, 180, RowsNeeded * 22)
            e.Graphics.DrawString("Όνομα", myFontBold, Brushes.White, myRectangle, myFormat)

            leftX = leftX + myRectangle.Width

            myRectangle = New RectangleF(leftX, topY, 60, RowsNeeded * 30)
            e.Graphics.FillRectangle(Brushes.Gray, myRectangle)
            e.Graphics.DrawRectangle(Pens.Black, myRectangle.Left, myRectangle.Top, myRectangle.Width, myRectangle.Height)

            myRectangle = New RectangleF(leftX, topY + 4, 60, RowsNeeded * 22)
            e.Graphics.DrawString("Τμήμα", myFontBold, Brushes.White, myRectangle, myFormat)
            Dim columnsN As Integer = 3
            ' w divides what lies right of the fifth header cell's left edge by three, using its
            ' absolute x: with a left margin of 50 and width 727, leftX is 500 and w = (727 - 500)
            ' / 3 ≈ 75.7, which the Integer stores as 76.
            Dim w As Integer = (e.MarginBounds.Width - leftX) / columnsN
            ' Three empty gray header cells follow; the first pass steps past the 60-wide class
            ' cell.
            For i = 1 To columnsN
                leftX = leftX + myRectangle.Width
                myRectangle = New RectangleF(leftX, topY, w, RowsNeeded * 30)
                e.Graphics.FillRectangle(Brushes.Gray, myRectangle)
                e.Graphics.DrawRectangle(Pens.Black, myRectangle.Left, myRectangle.Top, myRectangle.Width, myRectangle.Height)
            Next
            leftX = e.MarginBounds.Left

            ' myRectangle is set to a 30-high box so the row advance below uses 30 even for a row
            ' that is not drawn.
            myRectangle = New RectangleF(leftX, topY, 30, RowsNeeded * 30)
            topY = topY + myRectangle.Height
            Dim counter As Integer = 0
            For Each ROW As DataRow In dt.Rows
                ' Rows printed on the class's earlier pages are passed over; a row that would pass
                ' the bottom margin goes on the next page, under the class's title and headers again.
                If dt.Rows.IndexOf(ROW) < LastRec2 Then Continue For
                ' Tested before drawing and against Bottom: in portrait A4 Bottom is 1119, so a
                ' row at topY 1095 would reach 1125 and moves to the next page, with LastRec2
                ' saving its index.
                If topY + RowsNeeded * 30 > e.MarginBounds.Bottom Then LastRec2 = dt.Rows.IndexOf(ROW) : e.HasMorePages = True : Exit Sub
                ' A row whose AM equals AM_Kanenas is not drawn, but topY still advances by 30
                ' after it, leaving an empty line; ΑΑ comes from the query, so the printed serials
                ' skip its number.
                If ROW("ΑΜ") <> AM_Kanenas Then
                    counter = counter + 1
                    'AA
                    myRectangle = New RectangleF(leftX, topY, 40, RowsNeeded * 30)
                    e.Graphics.DrawRectangle(Pens.Black, myRectangle.Left, myRectangle.Top, myRectangle.Width, myRectangle.Height)
                    myFormat.Alignment = StringAlignment.Far
                    myRectangle = New RectangleF(leftX, topY + 4, 40, RowsNeeded * 22)
                    ' The serial is right-aligned; alignment goes back to centre for the AM cell.
                    e.Graphics.DrawString(ROW("ΑΑ"), myFontBold, Brushes.Black, myRectangle, myFormat)
                    myFormat.Alignment = StringAlignment.Center
                    leftX = leftX + myRectangle.Width
                    'AM
                    myRectangle = New RectangleF(leftX, topY, 50, RowsNeeded * 30)
                    e.Graphics.DrawRectangle(Pens.Black, myRectangle.Left, myRectangle.Top, myRectangle.Width, myRectangle.Height)
                    myRectangle = New RectangleF(leftX, topY + 4, 50, RowsNeeded * 22)
                    ' AM is drawn in the small bold font, unlike the other cells of the row.
                    e.Graphics.DrawString(ROW("ΑΜ"), myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                    myFormat.Alignment = StringAlignment.Near
                    leftX = leftX + myRectangle.Width

                    'LastName
                    myRectangle = New RectangleF(leftX, topY, 180, RowsNeeded * 30)
                    e.Graphics.DrawRectangle(Pens.Black, myRectangle.Left, myRectangle.Top, myRectangle.Width, myRectangle.Height)

                    myRectangle = New RectangleF(leftX, topY + 4, 180, RowsNeeded * 22)
                    e.Graphics.DrawString(ROW("Επώνυμο"), myFontBold, Brushes.Black, myRectangle, myFormat)
                    leftX = leftX + myRectangle.Width
                    'FirstName
                    myRectangle = New RectangleF(leftX, topY, 180, RowsNeeded * 30)
                    e.Graphics.DrawRectangle(Pens.Black, myRectangle.Left, myRectangle.Top, myRectangle.Width, myRectangle.Height)
                    myRectangle = New RectangleF(leftX, topY + 4, 180, RowsNeeded * 22)
                    e.Graphics.DrawString(ROW("Όνομα"), myFontBold, Brushes.Black, myRectangle, myFormat)
                    myFormat.Alignment = StringAlignment.Center
                    leftX = leftX + myRectangle.Width

                    'Class
                    myRectangle = New RectangleF(leftX, topY, 60, RowsNeeded * 30)
                    e.Graphics.DrawRectangle(Pens.Black, myRectangle.Left, myRectangle.Top, myRectangle.Width, myRectangle.Height)

                    myRectangle = New RectangleF(leftX, topY + 4, 60, RowsNeeded * 22)
                    e.Graphics.DrawString(ROW("Τμήμα"), myFontBold, Brushes.Black, myRectangle, myFormat)
                    ' Empty bordered cells under the three blank header columns, each w wide.
                    For i = 1 To columnsN
                        leftX = leftX + myRectangle.Width
                        myRectangle = New RectangleF(leftX, topY, w, RowsNeeded * 30)
                        e.Graphics.DrawRectangle(Pens.Black, myRectangle.Left, myRectangle.Top, myRectangle.Width, myRectangle.Height)
                    Next
                    leftX = e.MarginBounds.Left
                    ' Reset so the advance below uses a 30-high box.
                    myRectangle = New RectangleF(leftX, topY, 30, RowsNeeded * 30)

                End If
                topY = topY + myRectangle.Height
            Next
            ' Class complete: the row counter is cleared for the next class, which starts on a new
            ' page.
            LastRec2 = 0
            LastRec1 = iPrint + 1
            If LastRec1 < stPrintList.Count Then e.HasMorePages = True : Exit Sub

        Next

    End Sub

    ''' <summary>
    ''' Entry point for class lists; stPL holds class names, printed in portrait on A4.
    ''' </summary>
    Public Sub PrintStudentCatalogue(ByVal stPL As List(Of String))

        stPrintList = stPL
        PageNo = 1
        LastRec1 = 0
        LastRec2 = 0
        LastRec3 = 0
        Dim printDocument1 As New System.Drawing.Printing.PrintDocument
        AddHandler printDocument1.PrintPage, AddressOf PrintStudentCatalogue_PrintPage
        ' Also reset when each rendering begins, so printing from the preview starts again at the first class.
        AddHandler printDocument1.BeginPrint, Sub(s, ev)
                                                  PageNo = 1 : LastRec1 = 0 : LastRec2 = 0 : LastRec3 = 0
                                              End Sub

        Dim printDialog1 As New PrintDialog

        printDocument1.DefaultPageSettings.Landscape = False
        Dim printerSettings As New PrinterSettings()
        Dim paperSizes As IEnumerable(Of PaperSize) = printerSettings.PaperSizes.Cast(Of PaperSize)()
        Dim paperSize As PaperSize = paperSizes.First(Function(size) size.Kind = PaperKind.A4)
        printDocument1.DefaultPageSettings.PaperSize = paperSize
        printDocument1.DefaultPageSettings.Margins = New Drawing.Printing.Margins(50, 50, 50, 50)
        printDialog1.Document = (printDocument1) 'add the document to the dialog box...        

        Dim result As DialogResult = printDialog1.ShowDialog()

        If result = Windows.Forms.DialogResult.OK Then
            printDocument1.Print()
        Else
            Dim prevw As New PrintPreviewDialog
            prevw.Document = printDocument1
            prevw.ShowDialog()
        End If
    End Sub
    'END OF DESIGN STUDENT CATALOGUE REPORTS


    'PrintAbsenceDelaySummary ΣΤΟ Design Absence_Delay_Report
    Private Sub PrintAbsenceDelaySummary_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Where on the page to put the title, top, left, right, and bottom margins
        Dim leftX As Single = e.MarginBounds.Left
        Dim fFontSize As Integer = 12
        Dim myFontName As String = "Arial"
        Dim myFontStyleBold As FontStyle = FontStyle.Bold
        Dim myFontStyleStrikeOut As FontStyle = FontStyle.Bold Or FontStyle.Strikeout
        Dim myFontStyleBoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim myFontStyleBoldItalic As FontStyle = FontStyle.Bold Or FontStyle.Italic
        Dim topY As Single = e.MarginBounds.Top

        Dim myRectangle As RectangleF
        Dim oBounds As Single = 0
        Dim mSizeF As New SizeF
        Dim oMaxSize As SizeF
        Dim myFontBold As New Font(myFontName, fFontSize, myFontStyleBold)
        Dim myFontBoldUnderline As New Font(myFontName, fFontSize, myFontStyleBoldUnderline)
        Dim myFontBoldSmall As New Font(myFontName, 8, myFontStyleBold)
        Dim myFontBoldSmallStrikeOut As New Font(myFontName, 8, myFontStyleStrikeOut)
        Dim myFontBoldItalicSmall As New Font(myFontName, 8, myFontStyleBoldItalic)
        Dim myFontSmall As New Font(myFontName, 6, myFontStyleBold)
        Dim myFontTitle As New Font(myFontName, 14, myFontStyleBold)
        Dim intY As Integer
        Dim myBrush As Brush = Brushes.Black
        Dim myFormat As New StringFormat(StringFormatFlags.LineLimit)
        myFormat.LineAlignment = StringAlignment.Center
        myFormat.Alignment = StringAlignment.Center
        myFormat.Trimming = StringTrimming.EllipsisCharacter
        Dim dashedPen As New Pen(Color.Black)
        dashedPen.DashPattern = {1.0F, 2.0F}

        Dim UseBorder As Boolean() = New Boolean(3) {}

        'Return settings
        Dim SchoolSettings = From Settings In mdCopyTablesToPublicVar.Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

        Dim dt7 As DataTable = New DataTable
        dt7.Columns.Add("SchoolName", Type.GetType("System.String"))
        dt7.Columns.Add("SchoolYear", Type.GetType("System.String"))

        For Each Setting In SchoolSettings
            Dim row As DataRow = dt7.NewRow
            row.Item("SchoolName") = Setting.SchoolName
            row.Item("SchoolYear") = Setting.SchoolYear
            dt7.Rows.Add(row)
        Next
        If dt7.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf _
                                & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If
        myFormat.Alignment = StringAlignment.Near
        myRectangle = New RectangleF(leftX, topY, 400, 22)
        e.Graphics.DrawString(dt7.Rows(0)("SchoolName"), myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
        myFormat.Alignment = StringAlignment.Far
        myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dt7.Rows(0)("SchoolYear"), myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
        topY = topY + myRectangle.Height

        Dim RowsNeeded = 1

        ' For the class at LastRec1 it draws AM, surname and first name on the left and, to their
        ' right, as many delay columns as fit, starting at column LastRec2. The rows of that strip
        ' run over as many pages as needed, with LastRec3 holding the row to resume at; only when
        ' every row is done does LastRec2 move to the next strip. Each page ends with a page
        ' marker, and each class begins on a new page.
        For iPrint = LastRec1 To stPrintList.Count - 1
            Dim sClass As String = stPrintList(iPrint)

            leftX = e.MarginBounds.Left
            myFormat.Alignment = StringAlignment.Center
            myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
            ' Title and print date repeat at the top of every page of the class.
            e.Graphics.DrawString("Αναφορά Καθυστερήσεων τμήματος " & sClass, myFontTitle, Brushes.Black, myRectangle, myFormat)
            topY = topY + myRectangle.Height
            leftX = e.MarginBounds.Left
            myFormat.Alignment = StringAlignment.Near
            myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & GetDateTimeFromSQLServer.ToLongDateString, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
            topY = topY + myRectangle.Height


            'get sql
            Dim dt As DataTable = frmAbsence_Delay.GetStudentsOptB(sClass, bParam1, True)

            ' Every row and header of this table is 26 high.
            Dim HeightForLine As Integer = 26
            mSizeF = New SizeF
            Dim mColsSize(dt.Columns.Count - 1) As SizeF
            'DATA GRID VIEW
            'LOOP FOR COLUMNS
            For Each col As DataColumn In dt.Columns
                Dim w As New SizeF
                w.Width = 0
                'W IS THE MAXIMUM OF EACH COLUMN'S CELL
                'LOOP FOR ROWS IN THIS COLUMN
                For Each row As DataRow In dt.Rows
                    ' Only columns whose name contains "ης Καθυστέρησης" get a width: 40, or 80
                    ' when any of their cells holds "ofID"; every other column keeps width 0.
                    mSizeF.Width = 0
                    If col.ColumnName.Contains("ης Καθυστέρησης") Then
                        mSizeF.Width = 40
                        If row(col).ToString.Contains("ofID") Then 'occupy two narrow text boxes both the length of ligos
                            mSizeF.Width = 80
                        End If
                        If w.Width < mSizeF.Width Then w.Width = mSizeF.Width
                    End If
                Next
                mColsSize(col.Ordinal) = w
            Next


            myFormat.Alignment = StringAlignment.Center
            ' Fixed left-side headers: AM 35, surname 100, first name 100, totalling 235.
            myRectangle = New RectangleF(leftX, topY, 35, HeightForLine)
            e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)

            e.Graphics.DrawString("ΑΜ".ToString, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
            leftX = leftX + myRectangle.Width

            myFormat.Alignment = StringAlignment.Center
            myRectangle = New RectangleF(leftX, topY, 100, HeightForLine)
            e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)

            e.Graphics.DrawString("Επώνυμο".ToString, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
            leftX = leftX + myRectangle.Width

            myFormat.Alignment = StringAlignment.Center
            myRectangle = New RectangleF(leftX, topY, 100, HeightForLine)
            e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)

            e.Graphics.DrawString("Όνομα".ToString, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
            leftX = leftX + myRectangle.Width

            ' LastRec2 is the first column of the current strip; 0 means a new class, whose first
            ' strip starts at column 7, after the fixed columns 0 to 6.
            LastRec2 = If(LastRec2 = 0, 7, LastRec2)

            'find the column interval for which all (?) Καθυτερήσεις fit in (in case of many (matches) there can be no space, 
            'in this case Print an xls report)
            Dim lMidLeftX As Integer = leftX
            ' lMidFromColumn ends as the last column in the range that still fit when reached;
            ' columns are tested one by one without stopping, and zero-width ones always fit. In
            ' landscape A4 the right edge is 1119 and leftX starts at 285, so twenty 40-wide
            ' columns fit (285 + 800 = 1085) and a twenty-first would reach 1125.
            Dim lMidFromColumn As Integer = 0
            For i = LastRec2 To mColsSize.Length - 1
                If lMidLeftX + mColsSize(i).Width <= e.MarginBounds.Width + e.MarginBounds.Left Then
                    lMidLeftX = lMidLeftX + mColsSize(i).Width
                    lMidFromColumn = i
                End If
            Next
            Dim lMidToColumn = System.Math.Min(lMidFromColumn, mColsSize.Count - 1)
            ' One header per column of the strip, from LastRec2 to lMidToColumn, each as wide as
            ' that column's computed width.
            For i = LastRec2 To lMidToColumn
                myFormat.Alignment = StringAlignment.Center
                myRectangle = New RectangleF(leftX, topY, mColsSize(i).Width, HeightForLine)
                e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)

                e.Graphics.DrawString("Καθ. - Ποιν".ToString, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)



                leftX = leftX + myRectangle.Width
            Next
            topY = topY + myRectangle.Height

            'EDW THA TYPWSW TA PEDIA STI SEIRA

            ' Rows printed on the earlier pages of this set of columns are passed over; a row that
            ' would reach the page number goes on the next page, under the title and headers again.
            Dim FirstRow As Integer = LastRec3
            ' FirstRow keeps where the previous page stopped; LastRec3 is cleared so it stays 0
            ' unless this page breaks, which is how the end of the strip is detected below.
            LastRec3 = 0
            For Each row As DataRow In dt.Rows
                If dt.Rows.IndexOf(row) < FirstRow Then Continue For
                ' The limit is MarginBounds.Height, 50 units above the bottom margin with these
                ' margins; the row's index is kept in LastRec3.
                If topY + HeightForLine > e.MarginBounds.Height Then LastRec3 = dt.Rows.IndexOf(row) : Exit For
                leftX = e.MarginBounds.Left

                For i = 0 To lMidToColumn
                    ' Columns 0 to 6 and the strip's own columns are drawn; among the named cases
                    ' only AM, Επίθετο and Όνομα produce a cell.
                    If i <= 6 Or i >= LastRec2 Then
                        Dim column = dt.Columns(i)
                        Select Case column.ColumnName
                            ' Empty cases draw nothing and take no width.
                            Case "ID"
                            Case "ΑΜ"
                                myFormat.Alignment = StringAlignment.Center
                                myRectangle = New RectangleF(leftX, topY, 35, HeightForLine)
                                e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)

                                e.Graphics.DrawString(row(column).ToString, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                                leftX = leftX + myRectangle.Width
                            Case "Επίθετο"
                                myFormat.Alignment = StringAlignment.Near
                                myRectangle = New RectangleF(leftX, topY, 100, HeightForLine)
                                e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)
                                e.Graphics.DrawString(row(column).ToString, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                                leftX = leftX + myRectangle.Width
                            Case "Όνομα"
                                myFormat.Alignment = StringAlignment.Near
                                myRectangle = New RectangleF(leftX, topY, 100, HeightForLine)
                                e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)
                                e.Graphics.DrawString(row(column).ToString, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                                leftX = leftX + myRectangle.Width
                            Case "Καθυστερήσεις"
                            Case "CountDelay"
                            Case "SumDelay"
                            Case Else
                                If column.ColumnName.Contains("ης Καθυστέρησης") Then
                                    If row(column).ToString.Contains("ofID") Then 'occupy two narrow text boxes both the length of ligos
                                        'get the functionality
                                        Dim rows As String() = row(column).ToString.Split(vbCr)
                                        myFormat.Alignment = StringAlignment.Near
                                        myRectangle = New RectangleF(leftX, topY, mColsSize(column.Ordinal).Width, HeightForLine)
                                        e.Graphics.FillRectangle(Brushes.LightGray, _
                                                             myRectangle.Left, _
                                                             myRectangle.Top, _
                                                             myRectangle.Width, _
                                                             myRectangle.Height)
                                        e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)

                                        e.Graphics.DrawString(rows(0).ToString, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                                        leftX = leftX + myRectangle.Width

                                    Else
                                        ' A cell without a CR LF pair gets an empty box.
                                        Dim numLines As Integer = Regex.Matches(row(column).ToString, Environment.NewLine).Count
                                        If numLines = 0 Then
                                            myFormat.Alignment = StringAlignment.Near
                                            myRectangle = New RectangleF(leftX, topY, mColsSize(column.Ordinal).Width, HeightForLine)
                                            e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)

                                            e.Graphics.DrawString("", myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                                            leftX = leftX + myRectangle.Width
                                            'next column
                                        Else
                                            ' Splitting CR LF text on CR leaves every later part
                                            ' starting with LF; the loop keeps only what follows
                                            ' the LF, so "a CR LF b CR LF c" becomes a, b, c.
                                            Dim sResults = row(column).ToString.Split(vbCr)
                                            For i2 = 0 To sResults.Count - 1
                                                If sResults(i2).Contains(vbLf) Then
                                                    Dim ix = sResults(i2).Split(vbLf)
                                                    sResults(i2) = ix(1)
                                                End If
                                            Next
                                            ' The cell shows the first part as a date in dd/MM
                                            ' form, then on a second line the third part followed
                                            ' by "η - " and the fourth part, so at least four
                                            ' parts are needed.
                                            Dim sReport As String = CDate(sResults(0)).ToString("dd/MM") & vbCrLf & sResults(2) & "η - " & sResults(3)
                                            myFormat.Alignment = StringAlignment.Near
                                            myRectangle = New RectangleF(leftX, topY, mColsSize(column.Ordinal).Width, HeightForLine)
                                            e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)

                                            e.Graphics.DrawString(sReport, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                                            leftX = leftX + myRectangle.Width
                                            'next column
                                        End If

                                    End If
                                End If
                        End Select
                    End If
                Next
                topY = topY + myRectangle.Height
            Next
            Dim sContinueMess As String = ""
            ' More remains when a row was left over in this strip or columns remain right of it.
            ' The marker reads "N/..." on the first page and ".../N/..." after, while a finished
            ' class's last page shows "N" or ".../N"; PageNo is not reset between classes.
            If LastRec3 > 0 Or lMidToColumn < mColsSize.Count - 1 Then
                If PageNo = 1 Then
                    sContinueMess = CStr(PageNo) & "/..."
                Else
                    sContinueMess = ".../" & CStr(PageNo) & "/..."
                End If
                ' The marker goes at whichever y is larger, MarginBounds.Height or the line under
                ' the last row.
                topY = Math.Max(topY, e.MarginBounds.Height)
                leftX = e.MarginBounds.Left
                myFormat.Alignment = StringAlignment.Far
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.DrawString(sContinueMess, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                PageNo = PageNo + 1
                ' Only when every row of the strip is done does the next page move on to the next
                ' strip, starting again from row 0 since LastRec3 is 0.
                If LastRec3 = 0 Then LastRec2 = lMidToColumn + 1
                e.HasMorePages = True
                Exit Sub
            Else
                If PageNo = 1 Then
                    sContinueMess = CStr(PageNo)
                Else
                    sContinueMess = ".../" & CStr(PageNo)
                End If
                topY = Math.Max(topY, e.MarginBounds.Height)

                leftX = e.MarginBounds.Left
                myFormat.Alignment = StringAlignment.Far
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                e.Graphics.DrawString(sContinueMess, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
                PageNo = PageNo + 1
            End If
            LastRec1 = iPrint + 1
            ' Class complete; LastRec2 is cleared so the next class's first strip again starts at
            ' column 7.
            If LastRec1 < stPrintList.Count Then e.HasMorePages = True : LastRec2 = 0 : Exit Sub

        Next

    End Sub

    ''' <summary>
    ''' Entry point for the per-class delay summary in landscape A4; ShowOnlyUnPunished is kept in
    ''' bParam1 and passed to GetStudentsOptB.
    ''' </summary>
    Public Sub PrintAbsenceDelaySummary(ByVal stClass As List(Of String), ByVal ShowOnlyUnPunished As Boolean)

        stPrintList = stClass
        PageNo = 1
        LastRec1 = 0
        LastRec2 = 0
        LastRec3 = 0
        bParam1 = ShowOnlyUnPunished


        Dim printDocument1 As New System.Drawing.Printing.PrintDocument
        AddHandler printDocument1.PrintPage, AddressOf PrintAbsenceDelaySummary_PrintPage
        ' Also reset when each rendering begins, so printing from the preview starts again at the first class.
        AddHandler printDocument1.BeginPrint, Sub(s, ev)
                                                  PageNo = 1 : LastRec1 = 0 : LastRec2 = 0 : LastRec3 = 0
                                              End Sub

        Dim printDialog1 As New PrintDialog

        printDocument1.DefaultPageSettings.Landscape = True
        Dim printerSettings As New PrinterSettings()
        Dim paperSizes As IEnumerable(Of PaperSize) = printerSettings.PaperSizes.Cast(Of PaperSize)()
        Dim paperSize As PaperSize = paperSizes.First(Function(size) size.Kind = PaperKind.A4)
        printDocument1.DefaultPageSettings.PaperSize = paperSize
        printDocument1.DefaultPageSettings.Margins = New Drawing.Printing.Margins(50, 50, 50, 50)
        printDialog1.Document = (printDocument1) 'add the document to the dialog box...        

        Dim result As DialogResult = printDialog1.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            printDocument1.Print()
        Else
            Dim prevw As New PrintPreviewDialog
            prevw.Document = printDocument1
            prevw.ShowDialog()
        End If
    End Sub
    'END OF PrintAbsenceDelaySummary

    'PrintClassPunishmentOverview ΣΤΟ Design Absence_Delay_Report
    'PDF PER CLASS FOR VICE DIRECTOR
    Private Sub PrintClassPunishmentOverview_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Where on the page to put the title, top, left, right, and bottom margins
        Dim leftX As Single = e.MarginBounds.Left
        Dim fFontSize As Integer = 12
        Dim myFontName As String = "Arial"
        Dim myFontStyleBold As FontStyle = FontStyle.Bold
        Dim myFontStyleStrikeOut As FontStyle = FontStyle.Bold Or FontStyle.Strikeout
        Dim myFontStyleBoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim myFontStyleBoldItalic As FontStyle = FontStyle.Bold Or FontStyle.Italic
        Dim topY As Single = e.MarginBounds.Top

        Dim myRectangle As RectangleF
        Dim oBounds As Single = 0
        Dim mSizeF As New SizeF
        Dim oMaxSize As SizeF
        Dim myFontBold As New Font(myFontName, fFontSize, myFontStyleBold)
        Dim myFontBoldUnderline As New Font(myFontName, fFontSize, myFontStyleBoldUnderline)
        Dim myFontBoldSmall As New Font(myFontName, 8, myFontStyleBold)
        Dim myFontBoldSmallStrikeOut As New Font(myFontName, 8, myFontStyleStrikeOut)
        Dim myFontBoldItalicSmall As New Font(myFontName, 8, myFontStyleBoldItalic)
        Dim myFontSmall As New Font(myFontName, 6, myFontStyleBold)
        Dim myFontTitle As New Font(myFontName, 14, myFontStyleBold)
        Dim intY As Integer
        Dim myBrush As Brush = Brushes.Black
        Dim myFormat As New StringFormat(StringFormatFlags.LineLimit)
        myFormat.LineAlignment = StringAlignment.Center
        myFormat.Alignment = StringAlignment.Center
        myFormat.Trimming = StringTrimming.EllipsisCharacter
        Dim dashedPen As New Pen(Color.Black)
        dashedPen.DashPattern = {1.0F, 2.0F}

        Dim UseBorder As Boolean() = New Boolean(3) {}

        'Return settings
        Dim SchoolSettings = From Settings In mdCopyTablesToPublicVar.Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

        Dim dt7 As DataTable = New DataTable
        dt7.Columns.Add("SchoolName", Type.GetType("System.String"))
        dt7.Columns.Add("SchoolYear", Type.GetType("System.String"))

        For Each Setting In SchoolSettings
            Dim row As DataRow = dt7.NewRow
            row.Item("SchoolName") = Setting.SchoolName
            row.Item("SchoolYear") = Setting.SchoolYear
            dt7.Rows.Add(row)
        Next
        If dt7.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf _
                                & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If
        myFormat.Alignment = StringAlignment.Near
        myRectangle = New RectangleF(leftX, topY, 400, 22)
        e.Graphics.DrawString(dt7.Rows(0)("SchoolName"), myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
        myFormat.Alignment = StringAlignment.Far
        myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dt7.Rows(0)("SchoolYear"), myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
        topY = topY + myRectangle.Height

        Dim RowsNeeded = 1

        ' For the class at LastRec1 each student from LastRec2 on gets a name line, followed by
        ' one 44-high row per punished offence from LastRec3 on. When the page fills, the next
        ' page starts again at the same student, repeating the name line, and continues with the
        ' saved offence. Each class starts on a new page.
        For iPrint = LastRec1 To stPrintList.Count - 1
            Dim sClass As String = stPrintList(iPrint)

            leftX = e.MarginBounds.Left
            myFormat.Alignment = StringAlignment.Center
            myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("Αναφορά Καταγγελιών τμήματος " & sClass, myFontTitle, Brushes.Black, myRectangle, myFormat)
            topY = topY + myRectangle.Height
            leftX = e.MarginBounds.Left
            myFormat.Alignment = StringAlignment.Near
            myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & GetDateTimeFromSQLServer.ToLongDateString, myFontBoldSmall, Brushes.Black, myRectangle, myFormat)
            topY = topY + myRectangle.Height

            ' Students of the class ordered by surname, first name and AM; the serial printed is
            ' the student's position in this order plus one, so it stays the same on continuation
            ' pages.
            Dim mSQL As String = "SELECT * FROM Students WHERE Class='" & Replace(sClass, "'", "''") & "' ORDER BY LastName, FirstName, AM"
            Dim dt As DataTable = RunSqlAccessR(mSQL, -10, 0)


            For i = LastRec2 To dt.Rows.Count - 1 ' για κάθε μαθητή του τμήματος
                Dim row As DataRow = dt.Rows(i) ' τρέχων μαθητής
                Dim sSerial As String = i + 1 & "."
                Dim sAM As String = row("AM")
                Dim sLN As String = row("LastName")
                Dim sFN As String = row("FirstName")

                Dim serialColWidth As Integer = 40
                Dim AMColWidth As Integer = 50
                ' The name takes all margin width left after the 40-wide serial and the 50-wide
                ' AM.
                Dim nameColWidth As Integer = e.MarginBounds.Width - serialColWidth - AMColWidth

                leftX = e.MarginBounds.Left
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, e.MarginBounds.Width, 22)
                ' One border surrounds the whole student line; the serial, AM and name boxes
                ' inside it have none.
                e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)
                'sSerial
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, serialColWidth, 22)
                e.Graphics.DrawString(sSerial, myFontBold, Brushes.Black, myRectangle, myFormat)
                leftX = leftX + myRectangle.Width
                'sAM
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, AMColWidth, 22)
                e.Graphics.DrawString(sAM, myFontBold, Brushes.Black, myRectangle, myFormat)
                leftX = leftX + myRectangle.Width
                'sLN & sFN
                myFormat.Alignment = StringAlignment.Near
                myRectangle = New RectangleF(leftX, topY, nameColWidth, 22)
                e.Graphics.DrawString(sLN & " " & sFN, myFontBold, Brushes.Black, myRectangle, myFormat)
                leftX = leftX + myRectangle.Width

                topY = topY + myRectangle.Height

                Dim iStudentID As Integer = row("StudentID")
                ' Only offence rows with ofPun_Punished = 1 are listed, oldest first; the
                ' StudentID is an Integer and enters the SQL as digits.
                mSQL = "SELECT * FROM tblOffences_Students JOIN tblOffences ON tblOffences.OffenceID=tblOffences_Students.of_st_OffenceID WHERE ofStudentID=" & iStudentID & " and ofPun_Punished=1 ORDER BY ofDate"

                Dim dtPunishments As DataTable = RunSqlAccessR(mSQL, -10, 0)
                ' Resumes at LastRec3 for the student the previous page stopped at; for every
                ' other student LastRec3 is 0.
                For ix = LastRec3 To dtPunishments.Rows.Count - 1
                    ' Saved before the fit test, so a break leaves LastRec3 on the offence not yet
                    ' drawn and the next page draws it after the repeated student line.
                    LastRec3 = ix
                    If topY > e.MarginBounds.Height Then e.HasMorePages = True : Exit Sub
                    Dim currRow = dtPunishments.Rows(ix)

                    ' Offence numbering restarts at 1 for each student.
                    Dim sASN As String = ix + 1 & "."
                    Dim sofID As Integer = currRow("OffenceID")
                    Dim sofDate As Date = currRow("ofDate")
                    Dim sofTeacherName As String = currRow("ofTeacherName")
                    Dim sOffenceName As String = currRow("OffenceName")
                    Dim sofPun_Punishment As String = currRow("ofPun_Punishment")

                    Dim serialColWidthASN As Integer = 30
                    Dim ofIDColWidth As Integer = 50
                    Dim ofDateColWidth As Integer = 80
                    Dim ofTeacherNameColWidth As Integer = 230
                    Dim OffenceNameColWidth As Integer = 370
                    Dim ofPun_PunishmentColWidth As Integer = 280
                    ' The row widths 20 (indent), 30, 50, 80, 230, 370 and 280 total 1060, within
                    ' the 1069 margin width of landscape A4.
                    Dim rectHeight As Integer = 44

                    leftX = e.MarginBounds.Left
                    myFormat.Alignment = StringAlignment.Near
                    ' An empty 20-wide indent sets the offence rows off from the student line.
                    myRectangle = New RectangleF(leftX, topY, 20, rectHeight)
                    e.Graphics.DrawString(" ", myFontBold, Brushes.Black, myRectangle, myFormat)
                    leftX = leftX + myRectangle.Width
                    'sASN
                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, serialColWidthASN, rectHeight)
                    e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)
                    e.Graphics.DrawString(sASN, myFontBold, Brushes.Black, myRectangle, myFormat)
                    leftX = leftX + myRectangle.Width
                    'sofID
                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, ofIDColWidth, rectHeight)
                    e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)
                    e.Graphics.DrawString(sofID, myFontBold, Brushes.Black, myRectangle, myFormat)
                    leftX = leftX + myRectangle.Width
                    'sofDate
                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, ofDateColWidth, rectHeight)
                    e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)
                    e.Graphics.DrawString(sofDate.ToString("dd/MM/yy"), myFontBold, Brushes.Black, myRectangle, myFormat)
                    leftX = leftX + myRectangle.Width

                    'sofTeacherName
                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, ofTeacherNameColWidth, rectHeight)
                    e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)
                    e.Graphics.DrawString(sofTeacherName, myFontBold, Brushes.Black, myRectangle, myFormat)
                    leftX = leftX + myRectangle.Width

                    'sOffenceName
                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, OffenceNameColWidth, rectHeight)
                    e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)
                    e.Graphics.DrawString(sOffenceName, myFontBold, Brushes.Black, myRectangle, myFormat)
                    leftX = leftX + myRectangle.Width


                    'sofPun_Punishment 
                    myFormat.Alignment = StringAlignment.Near
                    myRectangle = New RectangleF(leftX, topY, ofPun_PunishmentColWidth, rectHeight)
                    e.Graphics.DrawRectangle(Pens.Black, myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)
                    e.Graphics.DrawString(sofPun_Punishment, myFontBold, Brushes.Black, myRectangle, myFormat)

                    leftX = leftX + myRectangle.Width

                    topY = topY + myRectangle.Height
                Next
                ' Nothing assigned to an Integer gives 0, so the next student starts at its first
                ' offence.
                LastRec3 = Nothing
                ' Student complete; a break here starts the next page at the next student.
                LastRec2 = i + 1
                If topY > e.MarginBounds.Height Then e.HasMorePages = True : Exit Sub
            Next
            ' Class complete: LastRec2 returns to 0 and the next class begins on a new page.
            LastRec2 = Nothing
            LastRec1 = iPrint + 1
            If LastRec1 < stPrintList.Count Then e.HasMorePages = True : Exit Sub

        Next

    End Sub

    ''' <summary>
    ''' Entry point for the per-class punishment overview, printed in landscape on A4.
    ''' </summary>
    Public Sub PrintClassPunishmentOverview(ByVal stClass As List(Of String))

        stPrintList = stClass
        PageNo = 1
        LastRec1 = 0
        LastRec2 = 0
        LastRec3 = 0
        Dim printDocument1 As New System.Drawing.Printing.PrintDocument
        AddHandler printDocument1.PrintPage, AddressOf PrintClassPunishmentOverview_PrintPage
        ' Also reset when each rendering begins, so printing from the preview starts again at the first class.
        AddHandler printDocument1.BeginPrint, Sub(s, ev)
                                                  PageNo = 1 : LastRec1 = 0 : LastRec2 = 0 : LastRec3 = 0
                                              End Sub

        Dim printDialog1 As New PrintDialog

        printDocument1.DefaultPageSettings.Landscape = True
        Dim printerSettings As New PrinterSettings()
        Dim paperSizes As IEnumerable(Of PaperSize) = printerSettings.PaperSizes.Cast(Of PaperSize)()
        Dim paperSize As PaperSize = paperSizes.First(Function(size) size.Kind = PaperKind.A4)
        printDocument1.DefaultPageSettings.PaperSize = paperSize
        printDocument1.DefaultPageSettings.Margins = New Drawing.Printing.Margins(50, 50, 50, 50)
        printDialog1.Document = (printDocument1) 'add the document to the dialog box...

        Dim result As DialogResult = printDialog1.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            printDocument1.Print()
        Else
            Dim prevw As New PrintPreviewDialog
            prevw.Document = printDocument1
            prevw.ShowDialog()
        End If
    End Sub
    'END OF PrintClassPunishmentOverview
End Module
