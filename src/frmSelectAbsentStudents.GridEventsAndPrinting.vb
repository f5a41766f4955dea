' Keeps the absence checkboxes of the student grid in step with one another, shows the total,
' present and absent counts, saves through background workers, and prints or exports the list. A
' click in the Απών column toggles that cell. SetChkBoxes then reconciles the row whose ΑΜ is
' AM_Kanenas, which the code expects to be the last row, with the student rows above it, and
' UpdateCounters recounts from the bound DataTable. Printing uses a PrintDocument whose PrintPage
' handler draws one page per call and carries its position between calls in the shared PageNo and
' LastRec. PrintStudentCatalog resets that state before each job, and the handler resets it after
' the last page. The delete worker must finish before the save worker runs, and the save worker
' polls until it does.
Imports System.ComponentModel
Imports System.Drawing.Printing

Partial Public Class frmSelectAbsentStudents
    Inherits System.Windows.Forms.Form

#Region "Event Handlers"




    ''' <summary>
    ''' Wired to both CellClick and CellDoubleClick, so the cell is toggled once for each of those
    ''' events that fires.
    ''' </summary>
    Private Sub DataGridView2_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellClick, DataGridView2.CellDoubleClick

        ' Header row clicks arrive with RowIndex -1 and are ignored, and clicks outside the Απών
        ' column change nothing.
        If e.RowIndex < 0 Then Exit Sub

        Dim idx_Apon As Integer = DataGridView2.Columns("Απών").Index

        If e.ColumnIndex = idx_Apon Then
            Dim dgC = DataGridView2.Rows(e.RowIndex).Cells(idx_Apon)
            ' Flips the stored value directly, then SetChkBoxes commits the edit and recomputes
            ' the AM_Kanenas row.
            dgC.Value = Not CBool(dgC.Value)

            SetChkBoxes()

        End If

    End Sub
    ''' <summary>
    ''' Works on column 0 and treats the last row as the AM_Kanenas row. Choosing that row sets
    ''' every other row to the opposite of its value. Choosing any other row sets the last row to
    ''' True only when none of the rows above it is checked. With no current row it derives the same
    ''' last-row value by a running AND. With no rows at all it reports that no students exist,
    ''' worded by UserPrivilages(), and closes the form. Counters are refreshed in every case.
    ''' </summary>
    Private Sub SetChkBoxes()

        DataGridView2.EndEdit()
        If Not IsNothing(DataGridView2.CurrentRow) Then
            Dim rowIdx = DataGridView2.CurrentRow.Index
            If DataGridView2.Item(1, rowIdx).Value = AM_Kanenas Then
                ' RowCount - 2 stops before the last row, so only student rows are set.
                For i = 0 To DataGridView2.RowCount - 2
                    DataGridView2.Item(0, i).Value = Not DataGridView2.Item(0, rowIdx).Value
                Next
            Else
                Dim lastRowIdx As Integer = DataGridView2.RowCount - 1
                ' Enumerable.Range(0, lastRowIdx) yields indices 0 to lastRowIdx - 1. With 3
                ' students plus the AM_Kanenas row, RowCount is 4 and rows 0, 1 and 2 are checked;
                ' if row 1 is True, the last row becomes False.
                Dim presentRowExists As Boolean = Enumerable.Any(
                    Enumerable.Range(0, lastRowIdx),
                    Function(r) DataGridView2.Item(0, r).Value)
                DataGridView2.Item(0, lastRowIdx).Value = Not presentRowExists

            End If

        Else
            If DataGridView2.RowCount > 0 Then
                DataGridView2.Item(0, DataGridView2.RowCount - 1).Value = True
                For i = 0 To DataGridView2.RowCount - 2
                    ' Running AND starting from True, so the last row stays True only if every row
                    ' before it is False. For example, values False then True give True, then True
                    ' And Not True = False.
                    DataGridView2.Item(0, DataGridView2.RowCount - 1).Value =
                    Not (DataGridView2.Item(0, i).Value) And DataGridView2.Item(0, DataGridView2.RowCount - 1).Value

                Next

            Else
                If UserPrivilages() = 0 Then
                    MsgBox("Δεν υπάρχουν μαθητές καταχωρημένοι στη βάση δεδομένων ή η εισαγωγή δεδομένων ήταν ανεπιτυχής" & vbNewLine _
                           & "Δοκιμάστε να εισαγάγετε ξανά τους μαθητές. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με το " _
                           & "διαχειριστή του προγράμματος", MsgBoxStyle.Information, "Δεν υπάρχουν μαθητές")
                Else
                    MsgBox("Δεν υπάρχουν μαθητές καταχωρημένοι στη βάση δεδομένων" & vbNewLine _
                           & "Δοκιμάστε ξανά και αν το πρόβλημα συνεχιστεί επικοινωνήστε με το " _
                           & "διαχειριστή του προγράμματος", MsgBoxStyle.Information, "Δεν υπάρχουν μαθητές")
                End If

                Me.Close()
            End If

        End If
        UpdateCounters()

    End Sub


    ''' <summary>
    ''' Counts come from the bound DataTable, not from the grid rows, and leave out the AM_Kanenas
    ''' row. Example: 20 students with 3 flagged Απών give 20 total, 17 present and 3 absent.
    ''' </summary>
    Private Sub UpdateCounters()
        Dim MyTable As New DataTable
        Dim sFilter As String = Nothing
        Dim FoundRows() As DataRow

        ' Pending checkbox edits are committed and focus moves to cmdSave before counting, so the
        ' DataTable already holds the newest values when Select runs.
        DataGridView2.CommitEdit(DataGridViewDataErrorContexts.Commit)
        DataGridView2.EndEdit()
        cmdSave.Focus()

        'Total Students
        MyTable = DataGridView2.DataSource

        ' The DataSource must be a DataTable for this cast. This filter keeps every row except the
        ' AM_Kanenas one, and the same exclusion is added to the present and absent filters below.
        sFilter = "ΑΜ <> " & AM_Kanenas & ""
        FoundRows = MyTable.Select(sFilter)
        lblTotStudents.Text = CStr(FoundRows.Count)

        'present students
        MyTable = DataGridView2.DataSource

        ' A row whose Απών is null matches neither the present nor the absent filter, so present
        ' plus absent can come out lower than the total.
        sFilter = "Απών = False AND " & "ΑΜ <> " & AM_Kanenas & ""
        FoundRows = MyTable.Select(sFilter)
        lblPresentStudents.Text = CStr(FoundRows.Count)

        'absent students
        MyTable = DataGridView2.DataSource

        sFilter = "Απών = True AND " & "ΑΜ <> " & AM_Kanenas & ""
        FoundRows = MyTable.Select(sFilter)
        lblAbsentStudents.Text = CStr(FoundRows.Count)


    End Sub

    ''' <summary>
    ''' Saves, clears is_Dirty and then closes, so by the time the form closes is_Dirty already
    ''' reports no unsaved changes.
    ''' </summary>
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        Me.Cursor = Cursors.WaitCursor
        SaveAbsents()
        is_Dirty = False
        Me.Close()
        Me.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Runs on every rebind, so each new data source gets Fill column sizing.
    ''' </summary>
    Private Sub DataGridView2_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView2.DataSourceChanged
        'AutoSizeColumnsMode
        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub

    Private Sub BwSaveAbsents_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwSaveAbsents.DoWork

        ' Polls until the delete worker is done, so the save statement runs only after the delete;
        ' DoEvents is called on each pass of the loop.
        While bwDeleteAbsents.IsBusy
            System.Windows.Forms.Application.DoEvents()
        End While

        ' The SQL text arrives as the argument given to RunWorkerAsync.
        Dim MyString As String = CType(e.Argument, String)
        Dim iRowsAffected As Integer = -10
        Call RunSqlAccessR(MyString, iRowsAffected, TblType.noDataTable)
        ' iRowsAffected returns with the number of records affected

    End Sub


    Private Sub BwDeleteAbsents_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwDeleteAbsents.DoWork

        ' The save worker waits for this one, so this one does not wait for the save: each waiting
        ' on the other would never end. The delete runs first.
        Dim MyString As String = CType(e.Argument, String)
        Dim iRowsAffected As Integer = -10
        Call RunSqlAccessR(MyString, iRowsAffected, TblType.noDataTable)

        ' iRowsAffected returns with the number of records affected

    End Sub

    ''' <summary>
    ''' Shared by the print and export buttons; sender is late bound and told apart by its Name.
    ''' </summary>
    Private Sub Print_Click(sender As Object, e As EventArgs) Handles cmdExportToExcel.Click, cmdPrint.Click
        Me.Cursor = Cursors.WaitCursor
        ' A disabled grid is taken to have no data to print or export.
        If DataGridView2.Enabled Then

            ' The Απών column and the last row, the AM_Kanenas row, are hidden while printing or
            ' exporting and shown again afterwards. CurrentCell is cleared first so that neither
            ' hidden part holds the current cell.
            DataGridView2.Columns("Απών").Visible = False
            DataGridView2.CurrentCell = Nothing
            DataGridView2.Rows(DataGridView2.Rows.Count - 1).Visible = False
            If sender.name = "cmdPrint" Then
                PrintStudentCatalog()
            ElseIf sender.name = "cmdExportToExcel" Then
                Call ExportExcel.ExportDGVtoExcel(DataGridView2)
            End If

            DataGridView2.Columns("Απών").Visible = True
            DataGridView2.Rows(DataGridView2.Rows.Count - 1).Visible = True

        Else
            MsgBox("Δεν υπάρχουν δεδομένα για εκτύπωση.", MsgBoxStyle.Information, "Δεν υπάρχουν δεδομένα")
        End If
        Me.Cursor = Cursors.Default
    End Sub
#End Region


#Region "Print Catalog"
    ''' <summary>
    ''' Called once per page by the PrintDocument. Every page repeats the school header and the
    ''' column header, and page 1 also adds the title and the class line. Rows are then drawn from
    ''' LastRec onward until the next row would pass the bottom margin. Each row is 30 high, with
    ''' its text drawn 4 below the top in a 22-high box.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim xPos As Single = e.MarginBounds.Left
        Dim yPos As Single = e.MarginBounds.Top
        Dim rec As RectangleF

        Dim PointSize As Integer = 12
        Dim FontName As String = "Arial"
        Dim FS_Reg As FontStyle = FontStyle.Regular
        Dim FS_Bold As FontStyle = FontStyle.Bold
        Dim FS_BoldUnder As FontStyle = FontStyle.Bold Or FontStyle.Underline

        Dim MediumFont As New Font(FontName, PointSize, FS_Bold)
        Dim TitleFont As New Font(FontName, PointSize + 10, FS_BoldUnder)
        Dim HeaderFont As New Font(FontName, PointSize, FS_BoldUnder)
        Dim DataFont As New Font(FontName, PointSize, FS_Reg)
        Dim smallFont As New Font(FontName, PointSize - 3, FS_Reg)
        Dim tinyFont As New Font(FontName, 8, FS_Reg)
        Dim DataBrush As Brush = Brushes.Black
        Dim lineXofY As Integer = 1
        Dim strFormat As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
        strFormat.Trimming = StringTrimming.EllipsisCharacter
        ' Only the first entry of Settings_ supplies the school name and year.
        Dim SchoolSettings = (From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"))

        ' With no settings the page stays blank: fonts are freed and the handler returns without
        ' setting HasMorePages.
        If SchoolSettings.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf _
                   & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε",
                   MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(MediumFont, TitleFont, HeaderFont, DataFont, smallFont, tinyFont, strFormat)
            Exit Sub
        End If
        '-------------------------------------------------------------------------
        '  region to print the school details
        '------------------------------------------------------------------------
        strFormat.Alignment = StringAlignment.Near
        ' School name goes in the left half and the school year, right-aligned, in the right half,
        ' both on one 22-high line.
        rec = New RectangleF(xPos, yPos, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString(CStr(SchoolSettings(0).SchoolName), smallFont, Brushes.Black, rec, strFormat)

        xPos = xPos + rec.Width

        strFormat.Alignment = StringAlignment.Far
        rec = New RectangleF(xPos, yPos, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolSettings(0).SchoolYear, smallFont, Brushes.Black, rec, strFormat)


        xPos = e.MarginBounds.Left
        yPos = yPos + rec.Height


        ' Title and class line appear only on the first page; later pages start their table right
        ' under the school header.
        If PageNo = 1 Then

            strFormat.Alignment = StringAlignment.Center
            rec = New RectangleF(xPos, yPos, e.MarginBounds.Width, 44)
            e.Graphics.DrawString("Κατάλογος Μαθητών", TitleFont, Brushes.Black, rec, strFormat)

            yPos = yPos + rec.Height
            strFormat.Alignment = StringAlignment.Near
            rec = New RectangleF(xPos, yPos, 180, lineXofY * 22)
            e.Graphics.DrawString("Τμήμα/Συνδιδασκαλία:", DataFont, Brushes.Black, rec, strFormat)

            xPos = xPos + rec.Width

            ' Width runs from xPos to the right margin. With Left 54 and a margin width of 719,
            ' xPos is 234 and the width is 719 - 234 + 54 = 539, ending at 773.
            rec = New RectangleF(xPos, yPos, e.MarginBounds.Width - xPos + e.MarginBounds.Left, lineXofY * 22)
            e.Graphics.DrawString(lnk_lblTmhmaSyndidaskalia.Text, MediumFont, Brushes.Black, rec, strFormat)

            xPos = e.MarginBounds.Left
            yPos = yPos + rec.Height
            ' Added twice to leave an empty line before the table.
            yPos = yPos + rec.Height
        End If
        '------------------------------------------------------------------------------
        '  region to show headers at the top of table
        '------------------------------------------------------------------------------

        rec = New RectangleF(xPos, yPos, 40, lineXofY * 30)
        ' Header cells are filled gray and outlined 30 high, and their labels are white in a
        ' 22-high box 4 below the top. Widths 40, 50, 180, 180 and 60 must match the data cells
        ' drawn below.
        e.Graphics.FillRectangle(Brushes.Gray, rec)
        e.Graphics.DrawRectangle(Pens.Black, rec.Left, rec.Top, rec.Width, rec.Height)

        strFormat.Alignment = StringAlignment.Center
        rec = New RectangleF(xPos, yPos + 4, 40, lineXofY * 22)
        e.Graphics.DrawString("A/A", MediumFont, Brushes.White, rec, strFormat)

        strFormat.Alignment = StringAlignment.Center

        xPos = xPos + rec.Width
        rec = New RectangleF(xPos, yPos, 50, lineXofY * 30)
        e.Graphics.FillRectangle(Brushes.Gray, rec)
        e.Graphics.DrawRectangle(Pens.Black, rec.Left, rec.Top, rec.Width, rec.Height)

        rec = New RectangleF(xPos, yPos + 4, 50, lineXofY * 22)
        e.Graphics.DrawString("ΑΜ", MediumFont, Brushes.White, rec, strFormat)

        xPos = xPos + rec.Width

        rec = New RectangleF(xPos, yPos, 180, lineXofY * 30)
        e.Graphics.FillRectangle(Brushes.Gray, rec)
        e.Graphics.DrawRectangle(Pens.Black, rec.Left, rec.Top, rec.Width, rec.Height)

        rec = New RectangleF(xPos, yPos + 4, 180, lineXofY * 22)
        e.Graphics.DrawString("Επίθετο", MediumFont, Brushes.White, rec, strFormat)

        xPos = xPos + rec.Width

        rec = New RectangleF(xPos, yPos, 180, lineXofY * 30)
        e.Graphics.FillRectangle(Brushes.Gray, rec)
        e.Graphics.DrawRectangle(Pens.Black, rec.Left, rec.Top, rec.Width, rec.Height)

        rec = New RectangleF(xPos, yPos + 4, 180, lineXofY * 22)
        e.Graphics.DrawString("Όνομα", MediumFont, Brushes.White, rec, strFormat)

        xPos = xPos + rec.Width

        rec = New RectangleF(xPos, yPos, 60, lineXofY * 30)
        e.Graphics.FillRectangle(Brushes.Gray, rec)
        e.Graphics.DrawRectangle(Pens.Black, rec.Left, rec.Top, rec.Width, rec.Height)

        rec = New RectangleF(xPos, yPos + 4, 60, lineXofY * 22)
        e.Graphics.DrawString("Τμήμα", MediumFont, Brushes.White, rec, strFormat)

        Dim NoOfColumns As Integer = 3
        ' xPos is still at the start of the Τμήμα column here, so the three blank columns share
        ' what is left between the end of the 60-wide Τμήμα column and the right margin. Worked
        ' with A4 (827 wide) and margins of 54: MarginBounds.Right = 773 and xPos = 54 + 450 = 504,
        ' so (773 - 504 - 60) / 3 = 69.67, which is floored to 69.
        Dim ColXwidth As Integer = Math.Floor((e.MarginBounds.Right - xPos - rec.Width) / NoOfColumns)
        ' The first pass adds the Τμήμα width, and later passes add ColXwidth.
        For i = 1 To NoOfColumns
            xPos = xPos + rec.Width

            rec = New RectangleF(xPos, yPos, ColXwidth, lineXofY * 30)
            e.Graphics.FillRectangle(Brushes.Gray, rec)
            e.Graphics.DrawRectangle(Pens.Black, rec.Left, rec.Top, rec.Width, rec.Height)
        Next


        '------------------------------------------------------------------------------
        '  region to print the students
        '------------------------------------------------------------------------------
        xPos = e.MarginBounds.Left
        ' A 30-high rectangle is set only so the next line moves yPos past the header row.
        rec = New RectangleF(xPos, yPos, 30, lineXofY * 30)
        yPos = yPos + rec.Height

        ' Numbering continues from where the previous page stopped, since rows before LastRec were
        ' printed already.
        Dim RecordCounter As Integer = LastRec

        For Each MyRow As DataGridViewRow In DataGridView2.Rows
            ' Rows already printed on earlier pages are passed over.
            If MyRow.Index < LastRec Then Continue For
            If MyRow.Cells("ΑΜ").Value <> AM_Kanenas Then
                ' If this row would cross the bottom margin, its index is saved in LastRec so the
                ' next page starts with it, and this page ends.
                If yPos + lineXofY * 30 > e.MarginBounds.Bottom Then
                    LastRec = MyRow.Index
                    PageNo = PageNo + 1
                    e.HasMorePages = True
                    Exit For
                End If
                RecordCounter = RecordCounter + 1

                rec = New RectangleF(xPos, yPos, 40, lineXofY * 30)
                e.Graphics.DrawRectangle(Pens.Black, rec.Left, rec.Top, rec.Width, rec.Height)

                ' The running number is right-aligned, ΑΜ is centered in the tiny font, and the
                ' names are left-aligned.
                strFormat.Alignment = StringAlignment.Far
                rec = New RectangleF(xPos, yPos + 4, 40, lineXofY * 22)
                e.Graphics.DrawString(CStr(RecordCounter), DataFont, Brushes.Black, rec, strFormat)

                strFormat.Alignment = StringAlignment.Center


                xPos = xPos + rec.Width
                rec = New RectangleF(xPos, yPos, 50, lineXofY * 30)
                e.Graphics.DrawRectangle(Pens.Black, rec.Left, rec.Top, rec.Width, rec.Height)

                rec = New RectangleF(xPos, yPos + 4, 50, lineXofY * 22)
                e.Graphics.DrawString(CStr(MyRow.Cells("ΑΜ").Value), tinyFont, Brushes.Black, rec, strFormat)

                strFormat.Alignment = StringAlignment.Near

                xPos = xPos + rec.Width

                rec = New RectangleF(xPos, yPos, 180, lineXofY * 30)
                e.Graphics.DrawRectangle(Pens.Black, rec.Left, rec.Top, rec.Width, rec.Height)

                rec = New RectangleF(xPos, yPos + 4, 180, lineXofY * 22)

                e.Graphics.DrawString(CStr(MyRow.Cells("Επίθετο").Value), DataFont, Brushes.Black, rec, strFormat)

                xPos = xPos + rec.Width

                rec = New RectangleF(xPos, yPos, 180, lineXofY * 30)
                e.Graphics.DrawRectangle(Pens.Black, rec.Left, rec.Top, rec.Width, rec.Height)

                rec = New RectangleF(xPos, yPos + 4, 180, lineXofY * 22)

                e.Graphics.DrawString(CStr(MyRow.Cells("Όνομα").Value), DataFont, Brushes.Black, rec, strFormat)

                strFormat.Alignment = StringAlignment.Center
                xPos = xPos + rec.Width

                rec = New RectangleF(xPos, yPos, 60, lineXofY * 30)
                e.Graphics.DrawRectangle(Pens.Black, rec.Left, rec.Top, rec.Width, rec.Height)

                rec = New RectangleF(xPos, yPos + 4, 60, lineXofY * 22)
                e.Graphics.DrawString(CStr(MyRow.Cells("Τμήμα").Value), DataFont, Brushes.Black, rec, strFormat)

                ' The three extra columns are outlined empty, with no fill.
                For i = 1 To NoOfColumns
                    xPos = xPos + rec.Width

                    rec = New RectangleF(xPos, yPos, ColXwidth, lineXofY * 30)
                    e.Graphics.DrawRectangle(Pens.Black, rec.Left, rec.Top, rec.Width, rec.Height)
                Next

                xPos = e.MarginBounds.Left
                ' Reset to a 30-high rectangle so the yPos step below moves down by exactly one
                ' row.
                rec = New RectangleF(xPos, yPos, 30, lineXofY * 30)

            End If
            ' Also runs for the AM_Kanenas row, which is not drawn, so that row still moves yPos
            ' down by one row height.
            yPos = yPos + rec.Height

        Next

        ' After the last page the state is reset, so a print started from the preview begins at
        ' the first page again.
        If Not e.HasMorePages Then
            PageNo = 1
            LastRec = 0
        End If
        DisposeAll(MediumFont, TitleFont, HeaderFont, DataFont, smallFont, tinyFont, strFormat)

    End Sub
    ''' <summary>
    ''' Starts one print job: it resets the page state the handler shares, picks A4 if the printer
    ''' offers it, sets the margins and shows the print dialog. OK prints, and any other result
    ''' opens a preview of the same document instead.
    ''' </summary>
    Public Sub PrintStudentCatalog()

        Dim RetVal As DialogResult
        Dim printPreviewDialog1 As PrintPreviewDialog
        PageNo = 1
        LastRec = 0
        Dim printDocument1 As New PrintDocument()
        ' Define the event handler.
        AddHandler printDocument1.PrintPage, AddressOf Me.PrintDocument2_PrintPage
        Dim myPrintDialog As New PrintDialog()
        ' Takes the first A4 entry in the printer's list; if there is none, the printer's default
        ' size stays.
        For i = 0 To printDocument1.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            'if (Current paper size is A4) then select A4 as Default paper size
            If printDocument1.DefaultPageSettings.PrinterSettings. _
               PaperSizes.Item(i).Kind = PaperKind.A4 Then

                printDocument1.DefaultPageSettings.PaperSize = printDocument1. _
                  DefaultPageSettings.PrinterSettings.PaperSizes.Item(i)

                Exit For
            End If
        Next
        ' Margins are in hundredths of an inch, so 54 is about 0.54 inch.
        printDocument1.DefaultPageSettings.Margins.Left = 54
        printDocument1.DefaultPageSettings.Margins.Right = 54
        printDocument1.DefaultPageSettings.Margins.Top = 50
        printDocument1.DefaultPageSettings.Margins.Bottom = 50

        'Assign printDocument object to PrintDialog's Document property
        'to specify which PrintDoucmet's print settings are configured via PrintDialog
        'Exceptions thrown if this property value is not set
        myPrintDialog.Document = printDocument1

        RetVal = myPrintDialog.ShowDialog()

        If RetVal = DialogResult.OK Then
            printDocument1.Print()
        Else
            printPreviewDialog1 = New PrintPreviewDialog()

            printPreviewDialog1.Document = printDocument1

            ' Call the PrintPreviewDialog.ShowDialog method to display the 
            '  PrintPreviewDialog at run time.
            printPreviewDialog1.ShowDialog()
            printPreviewDialog1.Dispose()
        End If
        ' Both the dialog and the document are disposed once printing or the preview has ended.
        myPrintDialog.Dispose()
        printDocument1.Dispose()


    End Sub

#End Region

End Class
