' Shows one teacher's weekly timetable in a grid and prints it as a landscape A4 page. On load, if
' the shared TimeTable_ data holds entries for TeacherName, LoadDGVTimeTable fills DataGridView1
' with one row per period (7, or 8 when the days8 setting is non-empty) and one column per
' weekday. Printing starts in cmdPrint_Click, which calls PrintTimeTable. That method resets
' PageNo and LastRec, sets up the document, and then prints or previews it. Each page is drawn by
' PrintDocument2_PrintPage, which reads its cell text back from DataGridView1, so the grid must be
' loaded before printing.
Imports System.Drawing.Printing

Public Class frmTimeTable
    ''' <summary>
    ''' PrintPage draws the title and teacher name only while this equals 1; PrintTimeTable sets it
    ''' back to 1 before each print.
    ''' </summary>
    Dim PageNo As Integer = 1 'Αριθμός σελίδας εκτύπωσης πίνακα
    ''' <summary>
    ''' Grid rows numbered up to this value are skipped by PrintPage; PrintTimeTable resets it to 0
    ''' so printing starts from the first period.
    ''' </summary>
    Dim LastRec As Integer = 0 'Αν έχουμε θέματα στην αν. γραμμή και ξεπεράσουμε το όριο μιας σελίδας.

    Private Sub frmTimeTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The grid is filled only when at least one timetable entry matches the current
        ' TeacherName; otherwise it is left untouched.
        Dim CntTimeTable = (From TimeTable In TimeTable_ Where TimeTable("TeacherName") = TeacherName Select TimeTable).Count
        If CntTimeTable > 0 Then
            Call LoadDGVTimeTable()
        End If
        Call SetSelect(Me)

    End Sub

    ''' <summary>
    ''' Builds the grid in two passes: first a DataTable of formatted cell texts from the teacher's
    ''' entries, then each text is placed at row Period-1 in the column named by Day.
    ''' </summary>
    Private Sub LoadDGVTimeTable()
        Dim TimeTableDays As Integer

        ' Only the first Settings row is read; a non-empty days8 value gives 8 period rows,
        ' otherwise 7.
        If (From Settings In Settings_ Select Settings("days8")).ElementAtOrDefault(0) <> "" Then
            TimeTableDays = 8
        Else
            TimeTableDays = 7
        End If
        ' Clearing first keeps rows from an earlier load from piling up; column 0 of each new row
        ' then gets its period number 1..N.
        DataGridView1.Rows.Clear()
        'Κάνω αρχικά όλους τους κανονικούς υπ.
        For i = 1 To TimeTableDays
            DataGridView1.Rows.Add()
            DataGridView1.Rows(i - 1).Cells(0).Value = i
        Next

        Dim LinqTimeTable = (From TimeTable In TimeTable_ Where TimeTable("TeacherName") = TeacherName Select New With {.Period = TimeTable("Period"), .Day = TimeTable("Day"), .TmSynd = TimeTable("TmSynd"), .Subject = TimeTable("Subject"), .TeacherName = TimeTable("TeacherName"), .Room = TimeTable("Room")})

        Dim dtTimeTable As New DataTable
        dtTimeTable.Columns.Add("Period", Type.GetType("System.Int32"))
        dtTimeTable.Columns.Add("Day", Type.GetType("System.String"))
        dtTimeTable.Columns.Add("TmSynd", Type.GetType("System.String"))
        dtTimeTable.Columns.Add("TeacherName", Type.GetType("System.String"))
        Dim RData As DataRow
        Dim TmSynd As String
        For Each Rec In LinqTimeTable
            RData = dtTimeTable.NewRow
            RData("Period") = Rec.Period
            RData("Day") = Rec.Day
            ' GetRightTmSynd is given today's date, so the text it returns can depend on the day
            ' the form is loaded.
            TmSynd = GetRightTmSynd(Rec.TeacherName, Today, Rec.TmSynd) 'Αν ο Καθηγητής έχει συμπληρωματικό...   
            ' Cell text is three lines: the resolved TmSynd, the subject and the room. When TmSynd
            ' resolves to empty, the whole cell is left blank, hiding subject and room too.
            RData("TmSynd") = IIf(TmSynd <> "", TmSynd & vbNewLine & Rec.Subject & vbNewLine & Rec.Room, "")
            RData("TeacherName") = Rec.TeacherName
            dtTimeTable.Rows.Add(RData)
        Next

        For Each Rec As DataRow In dtTimeTable.Rows
            ' There are only as many rows as TimeTableDays, so an entry with a higher Period is
            ' dropped; e.g. with 7 rows, Period 8 fails 7 > 7 and is not shown. Day is used as a
            ' column name, so it must match the Name of a grid column exactly.
            If DataGridView1.Rows.Count > Rec("Period") - 1 Then
                DataGridView1.Rows(Rec("Period") - 1).Cells(Rec("Day")).Value = Rec("TmSynd")
            End If
        Next
        ' The label takes the teacher name from the first built row, since every row passed the
        ' same TeacherName filter.
        If dtTimeTable.Rows.Count > 0 Then
            lblTeacher.Text = dtTimeTable.Rows(0)("TeacherName")
        Else
            'Αν έρθει εδώ, σημαίνει ότι υπάρχει Απουσία αλλά η διοίκηση όμως δεν είχε βάλει
            'κανέναν καθηγητή για απουσία, αλλά είχε βάλει ότι απουσίαζε όλο το σχολείο.
            lblTeacher.Text = "Δεν έχει οριστεί καθηγητής"
        End If

        ' Columns are made unsortable so row order keeps matching period numbers, which PrintPage
        ' relies on when it numbers rows by position.
        For Each Column As DataGridViewColumn In DataGridView1.Columns
            Column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Column.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            Column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' Rows are resized after wrapping is switched on so the three-line cells show in full; the
        ' period column is then narrowed to 20.
        DataGridView1.AutoResizeRows()
        DataGridView1.Columns(0).Width = 20
    End Sub

    ''' <summary>
    ''' Shows frmSelectTeacher modally and returns whatever text its combo box holds once the dialog
    ''' closes, whatever result the dialog ended with; the form is disposed only after that value is
    ''' read.
    ''' </summary>
    Function ShowMyDialogBox()
        Dim frm As New frmSelectTeacher()
        'ShowDialog opens the new form. The form that opens will retain focus until it closes.
        frm.ShowDialog(Me)
        'Get values
        Dim stringResult As String = frm.cmbSelectTeacher.Text
        'Close the new form
        frm.Dispose()
        Return stringResult
    End Function

    Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        ' The wait cursor covers the whole of PrintTimeTable, which blocks until the print or
        ' preview dialog is closed.
        Me.Cursor = Cursors.WaitCursor
        PrintTimeTable()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Draws one page: the school name and year in the top margin, a title and teacher name on the
    ''' first page, then a header row and one bordered row per grid row. e.HasMorePages is never
    ''' set, so the document ends after this page.
    ''' </summary>
    Sub PrintDocument2_PrintPage(sender As Object, ByVal e As Printing.PrintPageEventArgs)
        Dim TimeTableDays As Integer

        ' Repeats LoadDGVTimeTable's rule so the table height is divided by the same number of
        ' rows the grid holds.
        If (From Settings In Settings_ Select Settings("days8")).ElementAtOrDefault(0) <> "" Then
            TimeTableDays = 8
        Else
            TimeTableDays = 7
        End If

        ' Print the page  
        Dim sFont As String = "Arial"
        Dim iFontSize As Integer = 12
        Dim FontRegular As FontStyle = FontStyle.Regular
        Dim FontBold As FontStyle = FontStyle.Bold
        Dim FontUnderlineBold As FontStyle = FontStyle.Underline Or FontStyle.Bold
        Dim xPos As Single = e.MarginBounds.Left
        Dim yPos As Single = e.MarginBounds.Top
        Dim rect As RectangleF
        Dim FontSmallBold As New Font(sFont, iFontSize, FontBold)
        Dim FontTitle As New Font(sFont, iFontSize + 10, FontUnderlineBold)
        Dim FontNameTitles As New Font(sFont, iFontSize, FontUnderlineBold)
        Dim FontNamesData As New Font(sFont, iFontSize, FontRegular)
        Dim FontSchoolName As New Font(sFont, iFontSize - 3, FontRegular)
        Dim FontBrush As Brush = Brushes.Black
        Dim RectDataHeight As Integer = 1
        Dim myformat As New StringFormat(StringFormatFlags.LineLimit)

        myformat.Trimming = StringTrimming.EllipsisCharacter

        'Εισαγωγή ονόματος σχολείου και σχολικής χρονιάς
        Dim LinqSchool = From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")
        ' With no Settings row there is no school name or year, so the user is told, the fonts and
        ' format are passed to DisposeAll, and the page is left empty.
        If LinqSchool.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(FontSmallBold, FontTitle, FontNameTitles, FontNamesData, FontSchoolName, myformat)
            Return
        End If
        myformat.Alignment = StringAlignment.Near
        ' The header sits 30 units above the top margin, inside the 50-unit margin set in
        ' PrintTimeTable, and is split into two halves of the margin width: school name
        ' left-aligned, year right-aligned.
        rect = New RectangleF(xPos, e.MarginBounds.Top - 30, CSng(e.MarginBounds.Width / 2), 22)
        e.Graphics.DrawString(LinqSchool(0).SchoolName, FontSchoolName, Brushes.Black, rect, myformat)
        xPos += rect.Width
        myformat.Alignment = StringAlignment.Far
        rect = New RectangleF(xPos, e.MarginBounds.Top - 30, CSng(e.MarginBounds.Width / 2), 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & LinqSchool(0).SchoolYear, FontSchoolName, Brushes.Black, rect, myformat)
        xPos = e.MarginBounds.Left

        If PageNo = 1 Then
            'Εισαγωγή Τίτλου
            myformat.Alignment = StringAlignment.Center
            rect = New RectangleF(xPos, yPos, e.MarginBounds.Width, 44)
            e.Graphics.DrawString("Εβδομαδιαίο Πρόγραμμα Καθηγητή/τριας", FontTitle, Brushes.Black, rect, myformat)
            yPos += rect.Height

            'Εισαγωγή Ονόματος Καθηγητή
            myformat.Alignment = StringAlignment.Near
            rect = New RectangleF(xPos, yPos, 185, RectDataHeight * 22)
            e.Graphics.DrawString("Όνομα Καθηγητή/τριας: ", FontNamesData, Brushes.Black, rect, myformat)
            xPos += rect.Width
            ' The name box width is the margin width minus the 185 already used, so it ends at the
            ' right margin.
            rect = New RectangleF(xPos, yPos, e.MarginBounds.Width - xPos + e.MarginBounds.Left, RectDataHeight * 22)
            e.Graphics.DrawString(TeacherName, FontSmallBold, Brushes.Black, rect, myformat)
            xPos = e.MarginBounds.Left
            yPos += rect.Height
            yPos += rect.Height
        End If

        'Τίτλος Στηλών - Στήλη Περιόδου
        rect = New RectangleF(xPos, yPos, 60, RectDataHeight * 44)
        e.Graphics.FillRectangle(Brushes.Gray, rect)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

        myformat.Alignment = StringAlignment.Center
        rect = New RectangleF(xPos, yPos + 11, 60, RectDataHeight * 22)
        e.Graphics.DrawString("Περ.", FontSmallBold, Brushes.White, rect, myformat)
        myformat.Alignment = StringAlignment.Center
        xPos += rect.Width

        ' After the 60-wide period column, the rest of the width is split equally among five
        ' weekday columns. For example, with a MarginBounds width of 1061, TableWidth is 1001 and
        ' ColumnWidth is CInt(200.2) = 200, so the table ends 1 unit short of the right margin.
        Dim TableWidth As Integer = CInt(e.MarginBounds.Width - xPos + e.MarginBounds.Left)
        Dim ColumnWidth As Integer = CInt(TableWidth / 5)

        'Τίτλος Στηλών - Στήλη Δευτέρα
        rect = New RectangleF(xPos, yPos, ColumnWidth, RectDataHeight * 44)
        e.Graphics.FillRectangle(Brushes.Gray, rect)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        rect = New RectangleF(xPos, yPos + 11, ColumnWidth, RectDataHeight * 22)
        e.Graphics.DrawString("Δευτέρα", FontSmallBold, Brushes.White, rect, myformat)
        xPos += rect.Width

        'Τίτλος Στηλών - Στήλη Τρίτη
        rect = New RectangleF(xPos, yPos, ColumnWidth, RectDataHeight * 44)
        e.Graphics.FillRectangle(Brushes.Gray, rect)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        rect = New RectangleF(xPos, yPos + 11, ColumnWidth, RectDataHeight * 22)
        e.Graphics.DrawString("Τρίτη", FontSmallBold, Brushes.White, rect, myformat)
        xPos += rect.Width

        'Τίτλος Στηλών - Στήλη Τετάρτη
        rect = New RectangleF(xPos, yPos, ColumnWidth, RectDataHeight * 44)
        e.Graphics.FillRectangle(Brushes.Gray, rect)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        rect = New RectangleF(xPos, yPos + 11, ColumnWidth, RectDataHeight * 22)
        e.Graphics.DrawString("Τετάρτη", FontSmallBold, Brushes.White, rect, myformat)
        xPos += rect.Width

        'Τίτλος Στηλών - Στήλη Πέμπτη
        rect = New RectangleF(xPos, yPos, ColumnWidth, RectDataHeight * 44)
        e.Graphics.FillRectangle(Brushes.Gray, rect)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        rect = New RectangleF(xPos, yPos + 11, ColumnWidth, RectDataHeight * 22)
        e.Graphics.DrawString("Πέμπτη", FontSmallBold, Brushes.White, rect, myformat)
        xPos += rect.Width

        'Τίτλος Στηλών - Στήλη Παρασκευή
        rect = New RectangleF(xPos, yPos, ColumnWidth, RectDataHeight * 44)
        e.Graphics.FillRectangle(Brushes.Gray, rect)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        rect = New RectangleF(xPos, yPos + 11, ColumnWidth, RectDataHeight * 22)
        e.Graphics.DrawString("Παρασκευή", FontSmallBold, Brushes.White, rect, myformat)
        xPos = e.MarginBounds.Left

        'Εισαγωγή στηλών Περιόδου
        rect = New RectangleF(xPos, yPos, 30, RectDataHeight * 44)
        yPos += rect.Height

        ' The remaining height below the header is split evenly across the period rows. On a first
        ' page with MarginBounds top 50 and height 727, yPos here is 50+44+22+22+44 = 182,
        ' TableHeight is 595, and RowHeight is 85 for 7 rows or CInt(74.375) = 74 for 8.
        Dim TableHeight As Integer = CInt(e.MarginBounds.Height - yPos + e.MarginBounds.Top)
        Dim RowHeight As Integer = CInt(TableHeight / TimeTableDays)
        Dim RecsNo As Integer = 0
        ' RecsNo counts grid rows from 1 and is printed as the period number, so it matches column
        ' 0 only while rows stay in their loaded order.
        For Each Row As DataGridViewRow In DataGridView1.Rows
            RecsNo = RecsNo + 1

            If LastRec < RecsNo Then
                myformat.Alignment = StringAlignment.Center
                ' LineAlignment set here stays Center for the rest of the page, centring the
                ' multi-line cell text vertically; the LineLimit flag and ellipsis trimming keep
                ' overlong text inside the row height.
                myformat.LineAlignment = StringAlignment.Center

                'Εισαγωγή τιμών Περιόδου
                rect = New RectangleF(xPos, yPos, 60, RectDataHeight * RowHeight)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                e.Graphics.DrawString(CStr(RecsNo), FontNamesData, Brushes.Black, rect, myformat)
                myformat.Alignment = StringAlignment.Center
                xPos += rect.Width

                'Εισαγωγή Δευτέρας
                rect = New RectangleF(xPos, yPos, ColumnWidth, RectDataHeight * RowHeight)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                ' Cells are looked up by column name, so the grid must have columns named with
                ' these exact weekday texts.
                e.Graphics.DrawString(Row.Cells("Δευτέρα").Value, FontNamesData, Brushes.Black, rect, myformat)
                myformat.Alignment = StringAlignment.Center
                xPos += rect.Width

                'Εισαγωγή Τρίτης
                rect = New RectangleF(xPos, yPos, ColumnWidth, RectDataHeight * RowHeight)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                e.Graphics.DrawString(Row.Cells("Τρίτη").Value, FontNamesData, Brushes.Black, rect, myformat)
                myformat.Alignment = StringAlignment.Center
                xPos += rect.Width

                'Εισαγωγή Τετάρτης
                rect = New RectangleF(xPos, yPos, ColumnWidth, RectDataHeight * RowHeight)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                e.Graphics.DrawString(Row.Cells("Τετάρτη").Value, FontNamesData, Brushes.Black, rect, myformat)
                myformat.Alignment = StringAlignment.Center
                xPos += rect.Width


                'Εισαγωγή Πέμπτης
                rect = New RectangleF(xPos, yPos, ColumnWidth, RectDataHeight * RowHeight)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                e.Graphics.DrawString(Row.Cells("Πέμπτη").Value, FontNamesData, Brushes.Black, rect, myformat)
                myformat.Alignment = StringAlignment.Center
                xPos += rect.Width

                'Εισαγωγή Παρασκευής
                rect = New RectangleF(xPos, yPos, ColumnWidth, RectDataHeight * RowHeight)
                e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                e.Graphics.DrawString(Row.Cells("Παρασκευή").Value, FontNamesData, Brushes.Black, rect, myformat)
                ' xPos returns to the left margin and yPos moves down one row height for the next
                ' period.
                xPos = e.MarginBounds.Left
                yPos += rect.Height
            End If
        Next
        DisposeAll(FontSmallBold, FontTitle, FontNameTitles, FontNamesData, FontSchoolName, myformat)
    End Sub

    Sub PrintTimeTable()
        ' Both fields are reset before each print because PrintPage reads them and the same form
        ' instance can be printed more than once.
        PageNo = 1 'Αριθμός Σελίδας
        LastRec = 0

        'Δημιουργία μεταβλητής που θα περιέχει το έγγραφο που θα σταλεί για εκτύπωση
        Dim docToPrint As New Printing.PrintDocument

        'Προσθήκη της Sub που θα εκτελεστεί για κάθε σελίδα της εκτύπωσης
        AddHandler docToPrint.PrintPage, AddressOf PrintDocument2_PrintPage

        'Δημιουργία μεταβλητής παραθύρου του PrintDialog
        Dim pDialog As New Windows.Forms.PrintDialog()

        'Ορισμός ότι η εκτύπωση θα γίνει οριζόντια
        docToPrint.DefaultPageSettings.Landscape = True

        'Ορισμός για εκτύπωση σε χαρτί μεγέθους Α4
        For i = 0 To docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            ' A4 is chosen only if the current printer lists it; otherwise the printer's default
            ' paper size stays.
            If docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                docToPrint.DefaultPageSettings.PaperSize = docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next

        'Ορισμός Περιθωρίου σε όλες τις ακμές της σελίδας
        docToPrint.DefaultPageSettings.Margins.Left = 54
        docToPrint.DefaultPageSettings.Margins.Right = 54
        docToPrint.DefaultPageSettings.Margins.Top = 50
        docToPrint.DefaultPageSettings.Margins.Bottom = 50

        'Ορισμός δικού μας εγγράφου για εκτύπωση
        pDialog.Document = docToPrint

        'Εάν δοθεί εντολή στο παράθυρο της εκτύπωσης να εκτυπωθεί, τότε το έγγραφο πρέπει να εκτυπωθεί
        If pDialog.ShowDialog() = DialogResult.OK Then
            docToPrint.Print() 'Το φυσικό το έγγραφο εκτυπώνεται
        Else
            Dim PrintPreviewDialog As New Windows.Forms.PrintPreviewDialog
            PrintPreviewDialog.Document = docToPrint
            PrintPreviewDialog.ShowDialog()
            PrintPreviewDialog.Dispose()
        End If
        pDialog.Dispose()
        docToPrint.Dispose()

    End Sub


End Class
