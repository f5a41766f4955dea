' Shows and prints the taught material for the class/subject pairs a teacher picks in
' dgvTmhmaSyndidaskalia. On_Load fills that grid from the timetable, or from students joined to
' the timetable when chkEidikiAgogi is checked, and sets the date pickers. FillDgvYlh then joins
' the selected pairs with TaughtMaterial rows, filters them by the picker range and binds the
' result to dgvYlh. Printing reads dgvYlh back row by row across pages, and PageNo and LastRec
' carry the page position between PrintPage calls.
Imports System.Drawing.Printing
Imports System.Windows.Forms
Public Class frmYlh
    'Printing
    Dim PageNo As Integer = 1
    ''' <summary>
    ''' Number of dgvYlh rows already printed on earlier pages; PrintPage skips every row whose
    ''' running count is not above it.
    ''' </summary>
    Private LastRec As Integer = 0
    '
    Private Sub FrmYlh_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call On_Load()
    End Sub
    ''' <summary>
    ''' The grid is passed as sender, not the form, so FillDgvYlh keeps the user's dtpFrom instead
    ''' of moving it to the earliest lesson.
    ''' </summary>
    Private Sub DgvTmhmaSyndidaskalia_SelectionChanged(sender As Object, e As EventArgs) Handles dgvTmhmaSyndidaskalia.SelectionChanged
        Call FillDgvYlh(dgvTmhmaSyndidaskalia)
    End Sub
    ''' <summary>
    ''' Builds a key table (Subject, TmSynd, Teacher) from the selected rows and joins it with the
    ''' material rows on all three keys, newest date and period first. It adds the weekday name and
    ''' keeps only rows inside dtpFrom..dtpTo, then binds to dgvYlh. When sender is a Form, dtpFrom
    ''' is first moved to the oldest matching date.
    ''' </summary>
    Private Sub FillDgvYlh(sender As Object)
        ' With an empty grid nothing is rebuilt, and dgvYlh and lblNoData keep their previous
        ' state.
        If dgvTmhmaSyndidaskalia.Rows.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            Dim dt As DataTable
            Dim SelectedDT As New DataTable
            With SelectedDT
                .Columns.Add("Subject", Type.GetType("System.String"))
                .Columns.Add("TmSynd", Type.GetType("System.String"))
                .Columns.Add("Teacher", Type.GetType("System.String"))
            End With
            Dim SelectedDR As DataRow
            For Each dr As DataGridViewRow In dgvTmhmaSyndidaskalia.SelectedRows
                SelectedDR = SelectedDT.NewRow
                SelectedDR("Subject") = dr.Cells("Μάθημα").Value
                SelectedDR("TmSynd") = dr.Cells("Τμήμα/Συνδιδασκαλία").Value
                ' In the chkEidikiAgogi mode the grid carries a Καθηγητής column per row;
                ' otherwise every key uses the logged-in TeacherName, so only that teacher's
                ' material can match.
                If chkEidikiAgogi.Checked Then
                    SelectedDR("Teacher") = dr.Cells("Καθηγητής").Value
                Else
                    SelectedDR("Teacher") = TeacherName
                End If
                SelectedDT.Rows.Add(SelectedDR)
            Next
            ' The cached TaughtMaterial_ is the default source, but the checked mode re-reads the
            ' whole table so that other teachers' rows can join.
            dt = TaughtMaterial_
            If chkEidikiAgogi.Checked Then
                Dim s As String = "SELECT * FROM TaughtMaterial"
                dt = RunSqlAccessR(s, -10, 0)
            End If

            Dim MyDT As DataTable
            ' The VB Join with And requires TmSynd, Subject and Teacher to be equal together; a
            ' material row matching several selected keys appears once per match.
            Dim myagg = From TaughtMaterial In dt.AsEnumerable
                        Join sel In SelectedDT.AsEnumerable
                On TaughtMaterial("TmSynd") Equals sel("TmSynd") And
                    TaughtMaterial("Subject") Equals sel("Subject") And
                   TaughtMaterial("Teacher") Equals sel("Teacher")
            Order By TaughtMaterial("Dte") Descending, TaughtMaterial("Period") Descending Select Ημερομηνία = TaughtMaterial("Dte"),
                    Περίοδος = TaughtMaterial("Period"),
                    Ύλη = TaughtMaterial("Content")

            MyDT = New DataTable
            With MyDT
                .Columns.Add("Ημερομηνία", Type.GetType("System.DateTime"))
                .Columns.Add("Μέρα", Type.GetType("System.String"))
                .Columns.Add("Περίοδος", Type.GetType("System.String"))
                .Columns.Add("Ύλη", Type.GetType("System.String"))
            End With
            Dim DateContent As DateTime
            Dim ylhRow As DataRow
            For Each drtax In myagg
                ylhRow = MyDT.NewRow
                DateContent = drtax.Ημερομηνία
                ylhRow("Ημερομηνία") = DateContent
                ' "dddd" gives the full weekday name in the current culture, e.g. a Monday date
                ' yields that culture's name for Monday.
                ylhRow("Μέρα") = DateContent.ToString("dddd")
                ylhRow("Περίοδος") = drtax.Περίοδος
                ylhRow("Ύλη") = drtax.Ύλη
                MyDT.Rows.Add(ylhRow)
            Next
            ' The date filter runs only when the join produced rows; otherwise the empty
            ' four-column MyDT from above is bound as is.
            If MyDT.Rows.Count > 0 Then
                ' Only the call from On_Load passes a Form. Because rows are sorted descending,
                ' the last row holds the oldest date. The picker handler is detached so this
                ' assignment does not start a nested refill.
                If TypeOf sender Is Form Then
                    RemoveHandler dtpFrom.ValueChanged, AddressOf Dtp_ValueChanged
                    dtpFrom.Value = MyDT.Rows(MyDT.Rows.Count - 1).Item("Ημερομηνία")
                    AddHandler dtpFrom.ValueChanged, AddressOf Dtp_ValueChanged
                End If
                ' DataTable.Select compares the DateTime column with the picker dates written as
                ' yyyy/MM/dd literals, so the time of day in the pickers is dropped from the
                ' bounds.
                Dim strExp2 As String = "Ημερομηνία >= " & "'" & dtpFrom.Value.ToString("yyyy/MM/dd") & "'" & " And Ημερομηνία <= " & "'" & dtpTo.Value.ToString("yyyy/MM/dd") & "'"
                Dim SelectedRows() As DataRow = MyDT.Select(strExp2)
                If SelectedRows.Count > 0 Then
                    ' CopyToDataTable loses the LINQ ordering guarantee, so the sort is put back
                    ' on DefaultView, which the grid displays.
                    MyDT = SelectedRows.CopyToDataTable
                    MyDT.DefaultView.Sort = "Ημερομηνία DESC, Περίοδος DESC"
                Else
                    ' An empty table with the same four columns is needed because the column
                    ' settings below index dgvYlh.Columns by name and need all four columns to
                    ' exist.
                    MyDT = New DataTable
                    With MyDT
                        .Columns.Add("Ημερομηνία", Type.GetType("System.DateTime"))
                        .Columns.Add("Μέρα", Type.GetType("System.String"))
                        .Columns.Add("Περίοδος", Type.GetType("System.String"))
                        .Columns.Add("Ύλη", Type.GetType("System.String"))
                    End With
                End If
            End If
            If MyDT.Rows.Count > 0 Then
                lblNoData.Visible = False
            Else
                lblNoData.Visible = True
            End If
            ' The column sizing must follow the DataSource assignment, since binding recreates the
            ' grid's columns.
            dgvYlh.DataSource = MyDT
            dgvYlh.Columns("Ημερομηνία").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            dgvYlh.Columns("Μέρα").FillWeight = 20
            dgvYlh.Columns("Μέρα").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgvYlh.Columns("Περίοδος").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            dgvYlh.Columns("Ύλη").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgvYlh.Columns("Ύλη").DefaultCellStyle.WrapMode = DataGridViewTriState.True
            dgvYlh.AutoResizeRows()
            Me.Cursor = Cursors.Default
        End If
    End Sub
    Private Sub CmdExport2Excel_Click(sender As Object, e As EventArgs) Handles cmdExport2Excel.Click
        Call ExportExcel.ExportDGVtoExcel(dgvYlh)
    End Sub

    ''' <summary>
    ''' Either picker triggers a refill; the sender is a DateTimePicker, so dtpFrom is not
    ''' overwritten by the earliest date.
    ''' </summary>
    Private Sub Dtp_ValueChanged(sender As Object, e As EventArgs) Handles dtpTo.ValueChanged, dtpFrom.ValueChanged
        Call FillDgvYlh(sender)
    End Sub
    Private Sub CmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        Me.Cursor = Cursors.WaitCursor
        Call PrintYlh()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs once per printed page. Each page gets the school name/year band above the margin, page
    ''' 1 also gets the title block, every page gets column headers, and then rows after LastRec are
    ''' drawn until the bottom limit. Measurements are in the page units of e.Graphics, matching
    ''' MarginBounds.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim iLeftMargin As Single, iTopMargin As Single

        Dim iFontHeight As Integer
        Dim iFontName As String
        Dim iPrintFontStyle As FontStyle

        'Properties of the paper
        iLeftMargin = e.MarginBounds.Left
        iTopMargin = e.MarginBounds.Top

        iFontName = "Arial"
        iFontHeight = 12

        iPrintFontStyle = FontStyle.Regular

        'Other font faces

        'Bold Printing
        Dim BoldFont As Font = New Font(iFontName, iFontHeight, FontStyle.Bold)
        Dim TitleFont As Font = New Font(iFontName, iFontHeight + 10, FontStyle.Bold Or FontStyle.Underline)
        Dim TableTitleFont As Font = New Font(iFontName, iFontHeight, FontStyle.Bold Or FontStyle.Underline)
        Dim regularPrinterFont As Font = New System.Drawing.Font(iFontName, iFontHeight, iPrintFontStyle)
        Dim SmallRegularFont As Font = New Font(iFontName, iFontHeight - 3, iPrintFontStyle)
        Dim SmallBoldFont As Font = New Font(iFontName, iFontHeight - 3, FontStyle.Bold)
        Try
        Dim TableTitleBrush As Brush
        TableTitleBrush = Brushes.Black

        Dim orginRect As RectangleF
        Dim numberOfLines As Integer = 1
        Dim RightMargin_16chars As Integer

        'Titles/Στοιχεία σχολείου(Όνομα σχολείου & σχολική χρονιά)
        'The alignment is changed to Near for the titles and set back to Center afterwards
        Dim sf As New StringFormat(StringFormatFlags.LineLimit) With {
        .Trimming = StringTrimming.EllipsisCharacter,
        .LineAlignment = StringAlignment.Center
        }
        ' Only the first Settings_ row is used for the school name and year.
        Dim SchoolDT = Settings_.AsEnumerable().Select(Function(Settings) New With {.SchoolName = Settings("SchoolName"), .SchoolYear = Settings("SchoolYear")})
        '
        If SchoolDT.Count = 0 Then
            Call MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If
        sf.Alignment = StringAlignment.Near
        ' The band sits 30 units above the top margin and splits the margin width in two halves.
        ' With the 50 top margin from PrintYlh it spans y 20 to 42. The school name is
        ' near-aligned in the left half and the year far-aligned in the right half.
        orginRect = New RectangleF(iLeftMargin, e.MarginBounds.Top - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString(SchoolDT(0).SchoolName, SmallRegularFont, Brushes.Black, orginRect, sf)
        iLeftMargin += orginRect.Width
        sf.Alignment = StringAlignment.Far
        orginRect = New RectangleF(iLeftMargin, e.MarginBounds.Top - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolDT(0).SchoolYear, SmallRegularFont, Brushes.Black, orginRect, sf)

        iLeftMargin = e.MarginBounds.Left
        '
        If PageNo = 1 Then 'this after 1st page printing does not get title any more.
            'Print Title
            'Five lines, each in a rectangle
            Dim tmpteacherName As String = TeacherName

            Dim SelectedDT As New DataTable
            With SelectedDT
                .Columns.Add("Subject", Type.GetType("System.String"))
                .Columns.Add("TmSynd", Type.GetType("System.String"))
                .Columns.Add("Teacher", Type.GetType("System.String"))
            End With
            Dim SelectedDR As DataRow
            For Each dr As DataGridViewRow In dgvTmhmaSyndidaskalia.SelectedRows
                SelectedDR = SelectedDT.NewRow
                SelectedDR("Subject") = dr.Cells("Μάθημα").Value
                SelectedDR("TmSynd") = dr.Cells("Τμήμα/Συνδιδασκαλία").Value
                If chkEidikiAgogi.Checked Then
                    SelectedDR("Teacher") = dr.Cells("Καθηγητής").Value
                    ' tmpteacherName ends as the teacher of the last row iterated, so a
                    ' multi-teacher selection prints only one name.
                    tmpteacherName = dr.Cells("Καθηγητής").Value
                Else
                    SelectedDR("Teacher") = TeacherName
                    tmpteacherName = TeacherName
                End If
                SelectedDT.Rows.Add(SelectedDR)
            Next

            ' Duplicates are removed before joining, so two selected subjects in the same class
            ' print that class once, as "A, B" style lists.
            Dim SelectedClasses = SelectedDT.AsEnumerable().Select(Function(sel) CStr(sel("TmSynd"))).Distinct.ToArray
            Dim SelectedClassesStr = Join(SelectedClasses, ", ")
            '
            Dim SelectedSubjects = SelectedDT.AsEnumerable().Select(Function(sel) CStr(sel("Subject"))).Distinct.ToArray
            Dim SelectedSubjectsstr = Join(SelectedSubjects, ", ")
            '
            sf.Alignment = StringAlignment.Center
            orginRect = New RectangleF(iLeftMargin, iTopMargin, e.MarginBounds.Width, 44)
            e.Graphics.DrawString("Διδαχθείσα Ύλη", TitleFont, Brushes.Black, orginRect, sf)
            iTopMargin += orginRect.Height
            'Όνομα Καθηγητή
            sf.Alignment = StringAlignment.Near
            ' Each title line uses a fixed-width label and a value box that fills the rest of the
            ' margin width. On A4 (827 wide) with the 54 side margins, Left is 54 and Width 719.
            ' After the 160 label the value box is 719 - 214 + 54 = 559 wide.
            orginRect = New RectangleF(iLeftMargin, iTopMargin, 160, numberOfLines * 22)
            e.Graphics.DrawString("Όνομα Καθηγητή: ", regularPrinterFont, Brushes.Black, orginRect, sf)
            iLeftMargin += orginRect.Width
            orginRect = New RectangleF(iLeftMargin, iTopMargin, e.MarginBounds.Width - iLeftMargin + e.MarginBounds.Left, numberOfLines * 22)
            e.Graphics.DrawString(tmpteacherName, BoldFont, Brushes.Black, orginRect, sf)
            iLeftMargin = e.MarginBounds.Left
            iTopMargin += orginRect.Height
            'Τμήμα/Συνδιδασκαλία
            sf.Alignment = StringAlignment.Near
            orginRect = New RectangleF(iLeftMargin, iTopMargin, 180, numberOfLines * 22)
            e.Graphics.DrawString("Τμήμα/Συνδιδασκαλία: ", regularPrinterFont, Brushes.Black, orginRect, sf)
            iLeftMargin += orginRect.Width
            orginRect = New RectangleF(iLeftMargin, iTopMargin, e.MarginBounds.Width - iLeftMargin + e.MarginBounds.Left, numberOfLines * 22)
            e.Graphics.DrawString(SelectedClassesStr, BoldFont, Brushes.Black, orginRect, sf)
            iLeftMargin = e.MarginBounds.Left
            iTopMargin += orginRect.Height
            'Μάθημα
            orginRect = New RectangleF(iLeftMargin, iTopMargin, 80, 22)
            e.Graphics.DrawString("Μάθημα: ", regularPrinterFont, Brushes.Black, orginRect, sf)
            iLeftMargin += orginRect.Width
            orginRect = New RectangleF(iLeftMargin, iTopMargin, e.MarginBounds.Width - iLeftMargin + e.MarginBounds.Left, 22)
            e.Graphics.DrawString(SelectedSubjectsstr, BoldFont, Brushes.Black, orginRect, sf)
            iLeftMargin = e.MarginBounds.Left
            iTopMargin += orginRect.Height
            'Περίοδος
            orginRect = New RectangleF(iLeftMargin, iTopMargin, 90, numberOfLines * 22)
            e.Graphics.DrawString("Περίοδος: ", regularPrinterFont, Brushes.Black, orginRect, sf)
            iLeftMargin += orginRect.Width
            orginRect = New RectangleF(iLeftMargin, iTopMargin, e.MarginBounds.Width - iLeftMargin + e.MarginBounds.Left, numberOfLines * 22)
            e.Graphics.DrawString("Από: " & dtpFrom.Value.ToString("dddd, dd MMMM yyyy") & ", Μέχρι: " & dtpTo.Value.ToString("dddd, dd MMMM yyyy"), BoldFont, Brushes.Black, orginRect, sf)
            ' Advancing the top twice leaves one empty 22-unit line between the title block and
            ' the table.
            iLeftMargin = e.MarginBounds.Left
            iTopMargin += orginRect.Height
            iLeftMargin = e.MarginBounds.Left
            iTopMargin += orginRect.Height
        End If

        'Column headers
        orginRect = New RectangleF(iLeftMargin, iTopMargin, 40, numberOfLines * 22)
        e.Graphics.FillRectangle(Brushes.Gray, orginRect)
        e.Graphics.DrawRectangle(Pens.Black, orginRect.Left, orginRect.Top, orginRect.Width, orginRect.Height)
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Α/Α", BoldFont, Brushes.White, orginRect, sf)
        iLeftMargin += orginRect.Width
        orginRect = New RectangleF(iLeftMargin, iTopMargin, 110, numberOfLines * 22)
        e.Graphics.FillRectangle(Brushes.Gray, orginRect)
        e.Graphics.DrawRectangle(Pens.Black, orginRect.Left, orginRect.Top, orginRect.Width, orginRect.Height)
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Ημερομηνία", BoldFont, Brushes.White, orginRect, sf)
        sf.Alignment = StringAlignment.Center


        iLeftMargin += orginRect.Width
        orginRect = New RectangleF(iLeftMargin, iTopMargin, 100, numberOfLines * 22)
        e.Graphics.FillRectangle(Brushes.Gray, orginRect)
        e.Graphics.DrawRectangle(Pens.Black, orginRect.Left, orginRect.Top, orginRect.Width, orginRect.Height)
        e.Graphics.DrawString("Μέρα", BoldFont, Brushes.White, orginRect, sf)
        iLeftMargin += orginRect.Width
        orginRect = New RectangleF(iLeftMargin, iTopMargin, 40, numberOfLines * 22)
        e.Graphics.FillRectangle(Brushes.Gray, orginRect)
        e.Graphics.DrawRectangle(Pens.Black, orginRect.Left, orginRect.Top, orginRect.Width, orginRect.Height)
        e.Graphics.DrawString("Περ", BoldFont, Brushes.White, orginRect, sf)
        iLeftMargin += orginRect.Width
        ' The remainder width is kept in RightMargin_16chars because the row loop uses it both for
        ' the Ύλη cell and to estimate line wrapping.
        RightMargin_16chars = e.MarginBounds.Width - iLeftMargin + e.MarginBounds.Left
        orginRect = New RectangleF(iLeftMargin, iTopMargin, RightMargin_16chars, numberOfLines * 22)
        e.Graphics.FillRectangle(Brushes.Gray, orginRect)
        e.Graphics.DrawRectangle(Pens.Black, orginRect.Left, orginRect.Top, orginRect.Width, orginRect.Height)
        e.Graphics.DrawString("Ύλη", BoldFont, Brushes.White, orginRect, sf)

        iLeftMargin = e.MarginBounds.Left
        iTopMargin += orginRect.Height
        ' RowCount counts every grid row, including skipped ones, so its value matches LastRec and
        ' the printed Α/Α number equals the row's position in dgvYlh.
        Dim RowCount As Integer = 0
        'End of column headers 
        'Values
        For Each row As DataGridViewRow In dgvYlh.Rows
            RowCount += 1
            If LastRec < RowCount Then
                Dim result() As String

                result = Split(row.Cells("Ύλη").Value, vbCrLf)
                numberOfLines = result.Count

                For Each value As String In result
                    'Estimating the size occupied on the sheet of paper
                    If e.Graphics.MeasureString(value, regularPrinterFont).Width > RightMargin_16chars Then
                        numberOfLines += e.Graphics.MeasureString(value, regularPrinterFont).Width \ RightMargin_16chars
                    End If
                Next
                'Column values
                sf.Alignment = StringAlignment.Center
                orginRect = New RectangleF(iLeftMargin, iTopMargin, 40, numberOfLines * 22)
                e.Graphics.DrawRectangle(Pens.Black, orginRect.Left, orginRect.Top, orginRect.Width, orginRect.Height)
                ' RowCount and the cell values reach DrawString through VB's implicit conversion
                ' to String.
                e.Graphics.DrawString(RowCount, regularPrinterFont, Brushes.Black, orginRect, sf)
                '
                sf.Alignment = StringAlignment.Center
                iLeftMargin += orginRect.Width
                orginRect = New RectangleF(iLeftMargin, iTopMargin, 110, numberOfLines * 22)
                e.Graphics.DrawRectangle(Pens.Black, orginRect.Left, orginRect.Top, orginRect.Width, orginRect.Height)
                e.Graphics.DrawString(row.Cells("Ημερομηνία").Value, regularPrinterFont, Brushes.Black, orginRect, sf)
                '    
                sf.Alignment = StringAlignment.Near
                iLeftMargin += orginRect.Width
                orginRect = New RectangleF(iLeftMargin, iTopMargin, 100, numberOfLines * 22)
                e.Graphics.DrawRectangle(Pens.Black, orginRect.Left, orginRect.Top, orginRect.Width, orginRect.Height)
                e.Graphics.DrawString(row.Cells("Μέρα").Value, regularPrinterFont, Brushes.Black, orginRect, sf)

                '
                sf.Alignment = StringAlignment.Center
                iLeftMargin += orginRect.Width
                orginRect = New RectangleF(iLeftMargin, iTopMargin, 40, numberOfLines * 22)
                e.Graphics.DrawRectangle(Pens.Black, orginRect.Left, orginRect.Top, orginRect.Width, orginRect.Height)
                e.Graphics.DrawString(row.Cells("Περίοδος").Value, regularPrinterFont, Brushes.Black, orginRect, sf)
                '
                sf.Alignment = StringAlignment.Near
                iLeftMargin += orginRect.Width
                orginRect = New RectangleF(iLeftMargin, iTopMargin, RightMargin_16chars, numberOfLines * 22)
                e.Graphics.DrawRectangle(Pens.Black, orginRect.Left, orginRect.Top, orginRect.Width, orginRect.Height)
                e.Graphics.DrawString(row.Cells("Ύλη").Value, regularPrinterFont, Brushes.Black, orginRect, sf)
                '
                iLeftMargin = e.MarginBounds.Left
                iTopMargin += orginRect.Height
            End If
            ' The test runs after a row is drawn: once the top passes 40 above the bottom margin
            ' and rows remain, another page is requested. The count of printed rows is saved so
            ' the next call resumes at the following row. When the last row is reached no page is
            ' added even if the limit is passed.
            If iTopMargin > e.MarginBounds.Bottom - 40 And RowCount < dgvYlh.Rows.Count Then
                e.HasMorePages = True
                PageNo += 1
                LastRec = RowCount
                Return
            End If
        Next
        Finally
            DisposeAll(BoldFont, TitleFont, TableTitleFont, regularPrinterFont, SmallRegularFont, SmallBoldFont)
        End Try
    End Sub
    ''' <summary>
    ''' A new PrintDocument is built per call, so its handlers are attached only once. BeginPrint
    ''' resets PageNo and LastRec at the start of each print run, so a preview followed by printing
    ''' from the preview starts again at page 1. A4 is chosen when the printer lists it, and margins
    ''' are in hundredths of an inch. Any dialog result other than OK opens the preview instead of
    ''' printing.
    ''' </summary>
    Public Sub PrintYlh()
        Dim p As New PrintDocument
        PageNo = 1
        LastRec = 0
        AddHandler p.PrintPage, AddressOf PrintDocument2_PrintPage
        AddHandler p.BeginPrint, Sub(s As Object, ev As PrintEventArgs)
                                     PageNo = 1
                                     LastRec = 0
                                 End Sub
        Dim setDialog As New System.Windows.Forms.PrintDialog
        For x As Integer = 0 To p.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If p.DefaultPageSettings.PrinterSettings.PaperSizes(x).Kind = PaperKind.A4 Then
                p.DefaultPageSettings.PaperSize = p.DefaultPageSettings.PrinterSettings.PaperSizes(x)
                Exit For
            End If
        Next
        p.DefaultPageSettings.Margins.Left = 54
        p.DefaultPageSettings.Margins.Right = 54
        p.DefaultPageSettings.Margins.Top = 50
        p.DefaultPageSettings.Margins.Bottom = 50

        setDialog.Document = p
        Dim result As DialogResult = setDialog.ShowDialog

        If result = DialogResult.OK Then   'Check
            p.Print()
        Else
            ' подготовка предварительного просмотра документа
            Dim preViewDialog As New PrintPreviewDialog
            preViewDialog.Document = p
            ' предварительный просмотр документа
            preViewDialog.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Resets the pickers to the server date and adapts the form to small screens. It decides
    ''' whether chkEidikiAgogi is offered, binds the class/subject list for the current mode and
    ''' sets dtpFrom to a September 1 start. It then fills dgvYlh; chkEidikiAgogi_CheckedChanged
    ''' also calls it, so each toggle redoes all of this.
    ''' </summary>
    Private Sub On_Load()
        ' The dates are compared as yyyy/MM/dd strings so only the calendar day matters. The
        ' handler is detached so these resets do not each start a refill.
        If dtpFrom.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            RemoveHandler dtpFrom.ValueChanged, AddressOf Dtp_ValueChanged
            dtpFrom.Value = GetDateTimeFromSQLServer()
            AddHandler dtpFrom.ValueChanged, AddressOf Dtp_ValueChanged
        End If
        If dtpTo.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            RemoveHandler dtpTo.ValueChanged, AddressOf Dtp_ValueChanged
            dtpTo.Value = GetDateTimeFromSQLServer()
            AddHandler dtpTo.ValueChanged, AddressOf Dtp_ValueChanged
        End If
        '
        'Screen
        Dim WidthScreen As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim HeightScreen As Integer = Screen.PrimaryScreen.Bounds.Height
        ' Below 1000 x 600 the form is set to 75% of the primary screen, e.g. 800 x 600 gives 600
        ' x 450, and scrolling is enabled.
        If WidthScreen < 1000 Or HeightScreen < 600 Then
            Me.AutoScroll = True 'enable Scroll bar
            Me.Size = New System.Drawing.Size(WidthScreen * 0.75, HeightScreen * 0.75) 'set form size 75% of the primary screen
        End If
        'Teacher duties
        Dim s As String = "SELECT * FROM tblExtraDuties;"
        Dim dsDuties As DataTable = RunSqlAccessR(s, -10, 0)
        ' Only the count of duties matters here: rows for TeacherName whose dtType is one of the
        ' three listed values.
        Dim TeacherDuties = dsDuties.AsEnumerable().Where(Function(Duties) Duties("dtTeacherName") = TeacherName And (Duties("dtType") = 17 Or Duties("dtType") = 1 Or Duties("dtType") = 16)).Select(Function(Duties) New With {.dtType = Duties("dtType"), .dtClass = Duties("dtClass"), .dtApproved = Duties("dtApproved")})
        ' This only shows the checkbox; it stays unchecked until the user ticks it.
        If TeacherDuties.Count > 0 Or UserPrivilages() = 0 Then
            'Make it visible but not force to show Eidiki Agogi Teacher classes
            chkEidikiAgogi.Visible = True
        End If
        '
        Dim dt As DataTable
        If chkEidikiAgogi.Checked = False Then
            Dim Tbl As DataTable = TimeTable_
            ' In the default mode the list holds the distinct (TmSynd, Subject) pairs this teacher
            ' has in the timetable, ignoring empty subjects, sorted by class then subject.
            Dim groupDT = From TimeTable In Tbl.AsEnumerable
                          Where TimeTable("Subject") <> "" And TimeTable("TeacherName") = TeacherName
                          Group By TmSynd = TimeTable("TmSynd"), Subject = TimeTable("Subject"), TeacherName = TimeTable("TeacherName") Into Group
                          Order By TmSynd, Subject
                          From g In Group
                          Select ΤμήμαΣυνδιδασκαλία = TmSynd, Μάθημα = Subject
                          Distinct
            dt = New DataTable
            With dt
                .Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
                .Columns.Add("Μάθημα", Type.GetType("System.String"))
            End With
            Dim dr As DataRow
            For Each Subgroup In groupDT
                dr = dt.NewRow
                dr("Τμήμα/Συνδιδασκαλία") = Subgroup.ΤμήμαΣυνδιδασκαλία
                dr("Μάθημα") = Subgroup.Μάθημα
                dt.Rows.Add(dr)
            Next
        Else
            Dim Students As DataTable = Students_
            Dim Tbl As DataTable = TimeTable_
            ' In the checked mode the list holds every distinct class/subject/teacher combination
            ' from timetable classes. A class is included only when it has at least one student
            ' whose AM text is longer than AM_Length.
            Dim groupT = From st In Students.AsEnumerable
                         Join tt In Tbl.AsEnumerable On st("Class") Equals tt("TmSynd")
                         Where st("AM").ToString.Length > AM_Length
                         Order By st("Class"), tt("Subject")
                         Select ΤμήμαΣυνδιδασκαλία = st("Class"), Μάθημα = tt("Subject"), Καθηγητής = tt("TeacherName")
                         Distinct

            dt = New DataTable
            With dt
                .Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
                .Columns.Add("Μάθημα", Type.GetType("System.String"))
                .Columns.Add("Καθηγητής", Type.GetType("System.String"))
            End With
            Dim dr As DataRow
            For Each Subgroup In groupT
                dr = dt.NewRow
                dr("Τμήμα/Συνδιδασκαλία") = Subgroup.ΤμήμαΣυνδιδασκαλία
                dr("Μάθημα") = Subgroup.Μάθημα
                dr("Καθηγητής") = Subgroup.Καθηγητής
                dt.Rows.Add(dr)
            Next
        End If

        '
        RemoveHandler dgvTmhmaSyndidaskalia.SelectionChanged, AddressOf DgvTmhmaSyndidaskalia_SelectionChanged
        dgvTmhmaSyndidaskalia.DataSource = dt
        ' yr & "/9/1" is turned into a Date by implicit conversion. When dtpFrom (the server date
        ' here) is before September 1 of the server year, the start goes to September 1 of the
        ' previous year; otherwise it goes to the current year's. The picker handler is attached
        ' at this point, so a change here already refills dgvYlh once.
        Dim yr As Integer = GetDateTimeFromSQLServer.ToString("yyyy")
        If dtpFrom.Value < yr & "/9/1" Then
            dtpFrom.Value = yr - 1 & "/9/1"
        Else
            dtpFrom.Value = yr & "/9/1"
        End If

        AddHandler dgvTmhmaSyndidaskalia.SelectionChanged, AddressOf DgvTmhmaSyndidaskalia_SelectionChanged
        ' Passing the form makes FillDgvYlh move dtpFrom to the oldest lesson date found for the
        ' selection, when any exists.
        Call FillDgvYlh(Me)
        dgvTmhmaSyndidaskalia.AutoResizeColumns()
        If chkEidikiAgogi.Checked Then
            dgvTmhmaSyndidaskalia.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader
        Else
            dgvTmhmaSyndidaskalia.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End If
        Call SetSelect(Me)
    End Sub
    Private Sub chkEidikiAgogi_CheckedChanged(sender As Object, e As EventArgs) Handles chkEidikiAgogi.CheckedChanged
        ' On_Load runs first so the grid has the right columns before the layout shifts. The 250
        ' extra width makes room for the Καθηγητής column. Checked, the left grid becomes 607
        ' wide, and dgvYlh starts at 634 and is 250 narrower.
        Call On_Load()
        'Anchoring
        Dim tmp As Integer = 250
        If chkEidikiAgogi.Checked Then
            dgvTmhmaSyndidaskalia.Width = 357 + tmp
            dgvYlh.Width = Me.Width - 430 - tmp
            dgvYlh.Left = 384 + tmp
            lblNoData.Left = 497 + tmp
        Else
            dgvTmhmaSyndidaskalia.Width = 357
            dgvYlh.Width = Me.Width - 430
            dgvYlh.Left = 384
            lblNoData.Left = 497
        End If
    End Sub


End Class
