' Prints a table of students absent from exams, offers a menu of printable exam reports, saves
' absence reasons edited in a grid, and prepares the absence overview printout.
' PrintStudentsAbscentList_PrintPage draws one table row per call, optionally with totals and
' column headers first. It moves the caller's x and y cursors by reference, so repeated calls
' stack rows down the page. Grid edits flow from dgvAbscentAll_CellEndEdit into
' saveReasonAndComments, which finds the subjects the student sat at that date and time and
' updates each absence record. PrintAbsentsOverview resets the form-level page and record counters
' before handing a configured PrintDocument to a print dialog or a preview.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one row of the absent list starting at the left margin and the caller's y. On return,
    ''' y sits just below the row and x is back at the left margin, so the caller can pass y
    ''' straight into the next call. With includeTitles the header block comes first and moves y
    ''' further: from a start y0, the totals row ends at y0+24, the caption starts at y0+26, the
    ''' header row at y0+48 and the data row at y0+70. That leaves y at y0+92, against y0+22 for a
    ''' plain row. RecNo is zero-based.
    ''' </summary>
    Public Sub PrintStudentsAbscentList_PrintPage(
                    ByVal e As System.Drawing.Printing.PrintPageEventArgs,
                    ByRef x As Integer,
                    ByRef y As Integer,
                    includeTitles As Boolean,
                    Subject As String,
                    StudentsTotal As Integer,
                    StudentsAbsentTotal As Integer,
                    AbscentStudent As DataRow,
                    RecNo As Integer)
        Dim AM As String
        Dim oFont_size As Integer = 10
        Dim oFont_Name As String = "Arial"
        Dim oFont_style As FontStyle = FontStyle.Bold
        Dim oFont_style2 As FontStyle = FontStyle.Regular
        Dim RectText As RectangleF
        ' The fonts, pen and StringFormat are created on each call and disposed at the end, so no
        ' drawing object outlives one row.
        Dim oFont As New Font(oFont_Name, oFont_size, oFont_style)
        Dim oFont_dynamic As New Font(oFont_Name, oFont_size, oFont_style2)
        Dim sf As New StringFormat(System.Drawing.StringFormatFlags.LineLimit)
        sf.LineAlignment = StringAlignment.Center

        Dim pen As New Pen(Color.Black)
        pen.DashStyle = Drawing2D.DashStyle.Dash

        x = e.MarginBounds.Left

        Dim AACol_width As Integer = 40
        Dim AMCol_width As Integer = 80
        Dim LastNameCol_width As Integer = 200
        Dim FirstNameCol_width As Integer = 200
        Dim ClassCol_width As Integer = 60
        Dim AbsReasonCol_width As Integer = 150
        ' The Comments column takes whatever width the six fixed columns leave. The fixed columns
        ' total 730, so a MarginBounds.Width of 1000 gives Comments 270.
        Dim CommentsCol_width As Integer = e.MarginBounds.Width - AACol_width - AMCol_width - LastNameCol_width - FirstNameCol_width - ClassCol_width - AbsReasonCol_width

        If includeTitles Then
            ' The dashed rule is drawn 2 units above the incoming y. The +4 then places the totals
            ' row 2 units below the rule.
            y = y - 2
            e.Graphics.DrawLine(pen, e.MarginBounds.Left, y, e.MarginBounds.Width + e.MarginBounds.Left, y)
            y = y + 4
            ' Resets the form-level AA2_Count each time a header block is printed.
            AA2_Count = 0
            Dim StudentsPresentTotal As Integer = StudentsTotal - StudentsAbsentTotal
            ' Print Total Students
            x = e.MarginBounds.Left
            sf.Alignment = StringAlignment.Far
            ' Each total is a pair of boxes: a 200-wide label aligned right, then a 160-wide value
            ' aligned left. The three pairs span 1080 units from the left margin, whatever the
            ' margin width.
            RectText = New RectangleF(x, y, 200, 22)
            e.Graphics.DrawString("Σύνολο Μαθητών: ", oFont, Brushes.Black, RectText, sf)
            x = RectText.Left + RectText.Width
            sf.Alignment = StringAlignment.Near
            RectText = New RectangleF(x, y, 160, 22)
            ' The Integer totals are turned into text by Visual Basic's implicit conversion before
            ' drawing.
            e.Graphics.DrawString(StudentsTotal, oFont, Brushes.Black, RectText, sf)
            ' Print Total Absent Students
            x = RectText.Left + RectText.Width
            sf.Alignment = StringAlignment.Far
            RectText = New RectangleF(x, y, 200, 22)
            e.Graphics.DrawString("Σύνολο Απόντων Μαθητών: ", oFont, Brushes.Black, RectText, sf)
            x = RectText.Left + RectText.Width
            sf.Alignment = StringAlignment.Near
            RectText = New RectangleF(x, y, 160, 22)
            e.Graphics.DrawString(StudentsAbsentTotal, oFont, Brushes.Black, RectText, sf)
            ' Print Total Present Students
            x = RectText.Left + RectText.Width
            sf.Alignment = StringAlignment.Far
            RectText = New RectangleF(x, y, 200, 22)
            e.Graphics.DrawString("Σύνολο Παρόντων Μαθητών: ", oFont, Brushes.Black, RectText, sf)
            x = RectText.Left + RectText.Width
            sf.Alignment = StringAlignment.Near
            RectText = New RectangleF(x, y, 160, 22)
            e.Graphics.DrawString(StudentsPresentTotal, oFont, Brushes.Black, RectText, sf)

            x = RectText.Left + RectText.Width
            ' y is taken from the bottom of the last totals box (its top plus 22). The following
            ' -2/+4 repeats the rule-and-gap pattern used above the totals.
            y = RectText.Top + RectText.Height
            y = y - 2
            e.Graphics.DrawLine(pen, e.MarginBounds.Left, y, e.MarginBounds.Width + e.MarginBounds.Left, y)
            y = y + 4

            ' Print Column headers
            x = e.MarginBounds.Left
            sf.Alignment = StringAlignment.Near
            ' The caption box spans the full margin width and has no border, unlike the header
            ' cells below it.
            RectText = New RectangleF(x, y, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("Ονόματα Απόντων: ", oFont, Brushes.Black, RectText, sf)
            y = RectText.Top + RectText.Height
            x = e.MarginBounds.Left
            ' Α/Α
            sf.Alignment = StringAlignment.Near
            ' Each header cell is 22 high and drawn with a border. x moves by the cell's width so
            ' the next cell starts exactly at its right edge, matching the data cells drawn later.
            RectText = New RectangleF(x, y, AACol_width, 22)
            e.Graphics.DrawString("Α/Α", oFont, Brushes.Black, RectText, sf)
            e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
            x = RectText.Left + RectText.Width
            ' AM
            sf.Alignment = StringAlignment.Near
            RectText = New RectangleF(x, y, AMCol_width, 22)
            e.Graphics.DrawString("ΑΜ", oFont, Brushes.Black, RectText, sf)
            e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
            x = RectText.Left + RectText.Width
            ' LastName
            sf.Alignment = StringAlignment.Near
            RectText = New RectangleF(x, y, LastNameCol_width, 22)
            e.Graphics.DrawString("Επώνυμο", oFont, Brushes.Black, RectText, sf)
            e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
            x = RectText.Left + RectText.Width
            ' First Name
            sf.Alignment = StringAlignment.Near
            RectText = New RectangleF(x, y, FirstNameCol_width, 22)
            e.Graphics.DrawString("Όνομα", oFont, Brushes.Black, RectText, sf)
            e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
            x = RectText.Left + RectText.Width
            ' Class
            sf.Alignment = StringAlignment.Near
            RectText = New RectangleF(x, y, ClassCol_width, 22)
            e.Graphics.DrawString("Τμήμα", oFont, Brushes.Black, RectText, sf)
            e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
            x = RectText.Left + RectText.Width
            ' Absence Reason
            sf.Alignment = StringAlignment.Near
            RectText = New RectangleF(x, y, AbsReasonCol_width, 22)
            e.Graphics.DrawString("Λόγος Απουσίας", oFont, Brushes.Black, RectText, sf)
            e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
            x = RectText.Left + RectText.Width
            ' Comments
            sf.Alignment = StringAlignment.Near
            RectText = New RectangleF(x, y, CommentsCol_width, 22)
            e.Graphics.DrawString("Σχόλια", oFont, Brushes.Black, RectText, sf)
            e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
            x = RectText.Left + RectText.Width

            y = RectText.Top + RectText.Height
            x = e.MarginBounds.Left
        End If

        ' Fields default to empty, so a Nothing AbscentStudent still prints a bordered row that
        ' holds only the sequence number.
        AM = "" : Dim AbsentLastName As String = "" : Dim AbsentFirstName As String = "" : Dim AbsentClass As String = "" : Dim AbsentReason As String = "" : Dim AbsentComments As String = ""

        If Not IsNothing(AbscentStudent) Then
            AM = AbscentStudent("AM")
            AbsentReason = AbscentStudent("AbsenceReason").ToString
            AbsentComments = AbscentStudent("AbsenceComments").ToString

            ' Surname, first name and class come from the in-memory Students_ table, matched on
            ' AM. The first match is used. When there is no match, those three cells stay empty
            ' while AM, reason and comments still print.
            Dim stList = (From st In mdCopyTablesToPublicVar.Students_
                          Where st("AM") = AM Select st).ToList()
            If stList.Count > 0 Then
                AbsentLastName = stList(0)("LastName")
                AbsentFirstName = stList(0)("FirstName")
                AbsentClass = stList(0)("Class")
            End If
        End If

        sf.Alignment = StringAlignment.Near
        RectText = New RectangleF(x, y, AACol_width, 22)
        ' Prints the one-based sequence number, so RecNo 0 prints as 1.
        e.Graphics.DrawString(RecNo + 1, oFont_dynamic, Brushes.Black, RectText, sf)
        e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
        x = RectText.Left + RectText.Width

        sf.Alignment = StringAlignment.Near
        RectText = New RectangleF(x, y, AMCol_width, 22)
        e.Graphics.DrawString(AM, oFont_dynamic, Brushes.Black, RectText, sf)
        e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
        x = RectText.Left + RectText.Width

        sf.Alignment = StringAlignment.Near
        RectText = New RectangleF(x, y, LastNameCol_width, 22)
        e.Graphics.DrawString(AbsentLastName, oFont_dynamic, Brushes.Black, RectText, sf)
        e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
        x = RectText.Left + RectText.Width

        sf.Alignment = StringAlignment.Near
        RectText = New RectangleF(x, y, FirstNameCol_width, 22)
        e.Graphics.DrawString(AbsentFirstName, oFont_dynamic, Brushes.Black, RectText, sf)
        e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
        x = RectText.Left + RectText.Width

        sf.Alignment = StringAlignment.Near
        RectText = New RectangleF(x, y, ClassCol_width, 22)
        e.Graphics.DrawString(AbsentClass, oFont_dynamic, Brushes.Black, RectText, sf)
        e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
        x = RectText.Left + RectText.Width

        sf.Alignment = StringAlignment.Near
        RectText = New RectangleF(x, y, AbsReasonCol_width, 22)
        e.Graphics.DrawString(AbsentReason, oFont_dynamic, Brushes.Black, RectText, sf)
        e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
        x = RectText.Left + RectText.Width

        sf.Alignment = StringAlignment.Near
        RectText = New RectangleF(x, y, CommentsCol_width, 22)
        e.Graphics.DrawString(AbsentComments, oFont_dynamic, Brushes.Black, RectText, sf)
        e.Graphics.DrawRectangle(Pens.Black, RectText.Left, RectText.Top, RectText.Width, RectText.Height)
        x = RectText.Left + RectText.Width

        ' y is set to the row's bottom edge, which is the value handed back to the caller through
        ' ByRef.
        y = RectText.Top + RectText.Height
        x = e.MarginBounds.Left
        pen.Dispose()
        sf.Dispose()
        oFont_dynamic.Dispose()
        oFont.Dispose()
    End Sub
    ''' <summary>
    ''' The time selector is re-enabled first and then disabled for indexes 0, 5, 6, 7, 9 and 10. It
    ''' therefore stays enabled for every other index, including 1 to 4, 8 and -1 when nothing is
    ''' selected.
    ''' </summary>
    Private Sub cbPrintWhat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPrintWhat.SelectedIndexChanged
        cbPrintWhat_Time.Enabled = True
        Select Case cbPrintWhat.SelectedIndex
            Case 0, 5, 6, 7, 9, 10
                cbPrintWhat_Time.Enabled = False
        End Select
    End Sub
    ''' <summary>
    ''' LastRec2 is cleared before any report runs, so each print starts from the first record. The
    ''' wait cursor stays on until the chosen routine returns.
    ''' </summary>
    Private Sub cmdPrintSelectedChoice_Click(sender As Object, e As EventArgs) Handles cmdPrintSelectedChoice.Click
        LastRec2 = 0
        Me.Cursor = Cursors.WaitCursor
        Select Case cbPrintWhat.SelectedIndex
            Case 0
                PrintExamTimeTable2()
            Case 1
                PrintDailyReport2()
            Case 2
                ' The ParalaviEpitropi flag must be set before the call: cases 2 and 4 share
                ' PrintParalaviParadosi and differ only in this value.
                ParalaviEpitropi = True
                PrintParalaviParadosi()
            Case 3
                PrintBlackBoardReport()
            Case 4
                ParalaviEpitropi = False
                PrintParalaviParadosi()
            Case 5
                ' That report runs only when the grid's SelectedCells is not Nothing; otherwise
                ' the click does nothing.
                If Not IsNothing(dgvExetazomena.SelectedCells) Then PrintDiefkolinseisperSubject()
            Case 6
                PrintReceiveReturn()
            Case 7
                PrintReturned()
            Case 8 'Απουσίες Μαθημάτων Περιόδου
                PrintAbsentsPerSubjectPerSelectedDate()
            Case 9
                PrintAbsentsPerSelectedSubject()
            Case 10 'Melvirel
                PrintAbsentsOverview()
            ' Reached when SelectedIndex is -1 or outside 0 to 10, and only a warning is shown.
            Case Else
                MessageBox.Show("Παρακαλώ επιλέξτε μια επιλογή από τη λίστα.", "Προειδοποίηση",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Saves the edited row's absence reason and comments. The date comes from dtAbscentDate unless
    ''' the grid has a "Ημερομηνία" column; in that case the row's own date is used. Either way the
    ''' date is formatted yyyy/MM/dd to match the ExamDate text in the query.
    ''' </summary>
    Private Sub dgvAbscentAll_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAbscentAll.CellEndEdit
        Dim AM As String = dgvAbscentAll.Rows(e.RowIndex).Cells("ΑΜ").Value
        Dim StartTime As String = dgvAbscentAll.Rows(e.RowIndex).Cells("Ώρα Έναρξης").Value
        Dim ExamDate As String = dtAbscentDate.Value.ToString("yyyy/MM/dd")
        If dgvAbscentAll.Columns.Contains("Ημερομηνία") Then ExamDate = CDate(dgvAbscentAll.Rows(e.RowIndex).Cells("Ημερομηνία").Value).ToString("yyyy/MM/dd")
        ' ToString turns empty cells into text before saving.
        Dim AbsenceReason As String = dgvAbscentAll.Rows(e.RowIndex).Cells("Λόγος Απουσίας").Value.ToString
        Dim AbsenceComments As String = dgvAbscentAll.Rows(e.RowIndex).Cells("Σχόλια").Value.ToString

        saveReasonAndComments(AM, StartTime, ExamDate, AbsenceReason, AbsenceComments)
    End Sub
    ''' <summary>
    ''' Writes one reason and comment pair to every exam subject the student sat at the given date
    ''' and start time. When no subject matches, the loop body never runs and nothing is updated.
    ''' </summary>
    Private Sub saveReasonAndComments(
                   AM As String,
                   StartTime As String,
                   ExamDate As String,
                   AbsenceReason As String,
                   AbsenceComments As String)

        ' In the free-text fields, single and double quotes are removed rather than doubled, so
        ' "it's" is stored as "its". The key values below keep their quotes, doubled for the SQL
        ' literal.
        AbsenceReason = AbsenceReason.Replace("'", "").Replace("""", "")
        AbsenceComments = AbsenceComments.Replace("'", "").Replace("""", "")
        AM = Replace(AM, "'", "''")
        StartTime = Replace(StartTime, "'", "''")
        ExamDate = Replace(ExamDate, "'", "''")
        Dim sqlq As String
        ' StartTime is matched with LIKE and wildcards on both sides, so a partial time string
        ' also matches. The JOIN limits results to subjects scheduled on ExamDate.
        sqlq = "SELECT tblExams_Students.ExamsSubject FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
  WHERE AM='" & AM & "' AND StartTime like '%" & StartTime & "%' AND ExamDate='" & ExamDate & "'"

        Dim dtExams As DataTable = RunSqlAccessR(sqlq, -10, 0)

        For Each rowSibject As DataRow In dtExams.Rows
            ' Each subject name has its quotes doubled just before use, because it comes from the
            ' database rather than from the already escaped parameters.
            Dim ExamsSubject As String = rowSibject("ExamsSubject")
            sqlq = "UPDATE tblExams_AbscentStudents SET AbsenceReason = '" & AbsenceReason & "', AbsenceComments = '" & AbsenceComments &
                            "' WHERE AM='" & AM & "' AND ExamsSubject='" & Replace(ExamsSubject, "'", "''") & "'"
            RunSqlAccessR(sqlq, -10, 0)
        Next
    End Sub
    ''' <summary>
    ''' Prints the absence overview on a fresh PrintDocument. All shared counters are zeroed first,
    ''' so the page handler starts at page 1 and record 0.
    ''' </summary>
    Public Sub PrintAbsentsOverview()

        PageNo = 1 : LastRec = 0 : LastRec2 = 0 : LastRec3 = 0 : LastRec4 = 0 : AA2_Count = 0 : LastRoomRec = 0

        Dim PrintDocument1 As New System.Drawing.Printing.PrintDocument()
        AddHandler PrintDocument1.PrintPage, AddressOf PrintAbsentsOverview_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler PrintDocument1.BeginPrint, AddressOf ResetReportCounters

        Dim PDialog As New PrintDialog
        PrintDocument1.DefaultPageSettings.Landscape = False
        ' Picks the first A4 size the printer reports. If none is listed, the printer's default
        ' paper size stays in effect.
        For Index As Integer = 0 To PrintDocument1.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If PrintDocument1.DefaultPageSettings.PrinterSettings.PaperSizes(Index).Kind = PaperKind.A4 Then
                PrintDocument1.DefaultPageSettings.PaperSize = PrintDocument1.DefaultPageSettings.PrinterSettings.PaperSizes(Index)
                Exit For
            End If
        Next
        ' PrintDocument margins are in hundredths of an inch, so 54 is about 0.54 inch.
        PrintDocument1.DefaultPageSettings.Margins.Left = 54
        PrintDocument1.DefaultPageSettings.Margins.Right = 54
        PrintDocument1.DefaultPageSettings.Margins.Top = 50
        PrintDocument1.DefaultPageSettings.Margins.Bottom = 40
        PDialog.Document = PrintDocument1
        Dim PrintDialogResult As DialogResult = PDialog.ShowDialog
        ' Printing happens only on OK. Any other dialog result opens a preview of the same
        ' document instead of cancelling.
        If PrintDialogResult = Windows.Forms.DialogResult.OK Then
            PrintDocument1.Print()
        Else
            Dim PrintPview As New PrintPreviewDialog With {.Document = PrintDocument1}
            PrintPview.ShowDialog()
            PrintPview.Dispose()
        End If
        ' Only the PrintPage handler is removed explicitly. The document is disposed right after,
        ' which ends its use together with the BeginPrint handler.
        RemoveHandler PrintDocument1.PrintPage, AddressOf PrintAbsentsOverview_PrintPage
        PDialog.Dispose()
        PrintDocument1.Dispose()
    End Sub
End Class
