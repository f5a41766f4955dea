' Prints reports for the students or classes selected in the form's grids. Each routine collects
' the selected student AM values or class names into a shared array, resets the shared index
' fields, and opens an A4 portrait PrintDocument. Its PrintPage handler draws one item per call
' and sets HasMorePages until the array runs out. Because the handlers keep no local state between
' pages, they depend on those index fields, which BeginPrint resets so that a preview and a later
' print both start from the first item. The student report puts a blank page before each later
' student, and the class report fills a table with grade totals read from the database.
Imports System.Drawing.Printing

Partial Public Class FrmDDK
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works out how many 22-unit text lines string T needs when wrapped to width rWidth, within a
    ''' box as tall as the page margins. MeasureString gives the wrapped height, which is stored in
    ''' an Integer. Integer division then adds one, so a height of 50 gives 50 \ 22 + 1 = 3, and any
    ''' height under 22 gives 1.
    ''' </summary>
    Private Function NoLines(ByVal T As String, ByVal rWidth As Integer, ByVal e As PrintPageEventArgs, ByVal myFont As Font)
        Dim r As Integer
        Dim rect1 As New RectangleF(0, 0, rWidth, e.MarginBounds.Height)
        Dim drawFormat As New StringFormat
        ' No trimming, so the measured height covers all of the wrapped text up to the box height
        ' rather than an ellipsis-cut version.
        drawFormat.Trimming = StringTrimming.None
        Dim stringSize As SizeF = e.Graphics.MeasureString(T, myFont, rect1.Size, drawFormat)
        r = stringSize.Height
        Return r \ 22 + 1
    End Function

    ''' <summary>
    ''' Sets up and starts the per-student report, which PrintDocument3_PrintPage draws from
    ''' ListOfStudentsToPrint. Call it only after that array has been filled.
    ''' </summary>
    Sub PrintStudent()
        Dim PDoc As New PrintDocument()
        AddHandler PDoc.PrintPage, AddressOf PrintDocument3_PrintPage
        ' Resets the paging state at the start of every print pass, so that a preview followed by
        ' a print, or a second print from the preview window, both start again from the first
        ' student.
        AddHandler PDoc.BeginPrint, Sub(s As Object, ev As PrintEventArgs)
                                        ActivityToPrintIndx = 0
                                        StudentToPrintIndx = 0
                                        Prev_StudentToPrintIndx = 0
                                        PageToPrint = 0
                                    End Sub
        Dim PrintDialog As New PrintDialog
        PDoc.DefaultPageSettings.Landscape = False
        ' Picks the printer's A4 size if it lists one; otherwise the printer's default paper
        ' stays.
        For Ctr As Integer = 0 To PDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If PDoc.DefaultPageSettings.PrinterSettings.PaperSizes(Ctr).Kind = PaperKind.A4 Then
                PDoc.DefaultPageSettings.PaperSize = PDoc.DefaultPageSettings.PrinterSettings.PaperSizes(Ctr)
                Exit For
            End If
        Next
        ' PageSettings margins are in hundredths of an inch, so each side gets half an inch.
        PDoc.DefaultPageSettings.Margins.Left = 50
        PDoc.DefaultPageSettings.Margins.Right = 50
        PDoc.DefaultPageSettings.Margins.Top = 50
        PDoc.DefaultPageSettings.Margins.Bottom = 50

        PrintDialog.Document = PDoc
        Dim result As DialogResult = PrintDialog.ShowDialog()
        If result = DialogResult.OK Then
            ' Repeats the A4 search because the dialog may have switched to a printer with a
            ' different paper list.
            For Ctr As Integer = 0 To PDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If PDoc.DefaultPageSettings.PrinterSettings.PaperSizes(Ctr).Kind = PaperKind.A4 Then
                    PDoc.DefaultPageSettings.PaperSize = PDoc.DefaultPageSettings.PrinterSettings.PaperSizes(Ctr)
                    Exit For
                End If
            Next

            PDoc.Print()
        Else
            ' Any result other than OK opens a preview of the same document instead of printing.
            Dim PPVDoc As PrintPreviewDialog
            PPVDoc = New PrintPreviewDialog()
            PPVDoc.Document = PDoc
            PPVDoc.ShowDialog()

        End If
    End Sub

    ''' <summary>
    ''' Draws at most one student per call. It finds the student at position StudentToPrintIndx and
    ''' hands the page to PrintStudentAnalytikh. The fonts, pen and format set up here are passed to
    ''' DisposeAll in the Finally block, which also runs on each early Exit Sub.
    ''' </summary>
    Sub PrintDocument3_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim leftMargin As Single = e.MarginBounds.Left
        Dim LineNum As Integer = 0
        Dim myFont As Font
        Dim myFontSize As Integer = 12
        Dim FontName As String = "Arial"

        Dim NormalStyle = FontStyle.Regular
        Dim BoldStyle = FontStyle.Bold
        Dim BoldUnderlineStyle = FontStyle.Bold Or FontStyle.Underline

        Dim yPos As Single = e.MarginBounds.Top
        Dim TextPrefix As String
        Dim NormalFont10 As New Font(FontName, 10, NormalStyle)
        Dim NormalFont12 As New Font(FontName, 12, NormalStyle)
        Dim BoldFont12 As New Font(FontName, 12, BoldStyle)
        Dim BoldFont14 As New Font(FontName, 14, BoldStyle)
        Dim BoldUnderlineFont14 As New Font(FontName, 14, BoldStyle Or BoldUnderlineStyle)
        Dim BoldUnderlineFont12 As New Font(FontName, 12, BoldStyle Or BoldUnderlineStyle)
        Dim BoldUnderlineFont As New Font(FontName, myFontSize, BoldUnderlineStyle)
        Dim myPen As Pen = New Pen(Drawing.Color.Black)
        myPen.DashStyle = Drawing2D.DashStyle.Solid
        Dim drawFormat As New StringFormat(StringFormatFlags.LineLimit)
        drawFormat.Trimming = StringTrimming.EllipsisWord
        Try
        Dim rect1 As RectangleF
        ' PageToPrint counts every page emitted, blank ones included. The two click handlers and
        ' the document's BeginPrint reset it.
        PageToPrint += 1
        ' On an even page, if the student index moved since the last page, this page is left blank
        ' and Prev_StudentToPrintIndx catches up. With three students the pages are: 1 student
        ' one, 2 blank, 3 student two, 4 blank, 5 student three, so each student starts on an odd
        ' page.
        If (PageToPrint Mod 2 = 0) And (StudentToPrintIndx <> Prev_StudentToPrintIndx) Then
            Prev_StudentToPrintIndx = StudentToPrintIndx
            e.HasMorePages = True
            Exit Sub
        Else
            Prev_StudentToPrintIndx = StudentToPrintIndx
            Dim curBrush = Brushes.Black
            ' A 0-based position counter for the walk over the array; it is local, so it restarts
            ' on every page.
            Dim PrevStudentToPrintIndx As Integer = 0
            PrevStudentToPrintIndx = 0
            For Each pAM As Integer In ListOfStudentsToPrint
                ' Entries before StudentToPrintIndx were printed on earlier pages and are only
                ' counted. The first entry at or past it is printed, and its 1-based position is
                ' passed on.
                If StudentToPrintIndx <= PrevStudentToPrintIndx Then
                    PrevStudentToPrintIndx += 1
                    PrintStudentAnalytikh(e, pAM, PrevStudentToPrintIndx)
                    ' If students remain, the next page resumes at the position just reached.
                    ' After the last student the loop ends and HasMorePages stays False, which
                    ' ends the document.
                    If PrevStudentToPrintIndx < ListOfStudentsToPrint.Length Then
                        StudentToPrintIndx = PrevStudentToPrintIndx
                        e.HasMorePages = True
                        Exit Sub
                    End If
                Else
                    PrevStudentToPrintIndx += 1

                End If
            Next
        End If
        Finally
            DisposeAll(NormalFont10, NormalFont12, BoldFont12, BoldFont14, BoldUnderlineFont14, BoldUnderlineFont12, BoldUnderlineFont, myPen, drawFormat)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the per-student report with ForStudentToCheck False. The verify button below differs
    ''' only in setting it True. PageToPrint is cleared here too, so that the even/odd blank-page
    ''' check starts fresh.
    ''' </summary>
    Private Sub CmdPrint_Student_Symmetoxi_Click(sender As Object, e As EventArgs) Handles cmdPrint_Student_Symmetoxi.Click
        ForStudentToCheck = False
        PageToPrint = 0
        Print_Student_AnalytikhSymmetoxi()
    End Sub

    ''' <summary>
    ''' Builds ListOfStudentsToPrint from the AM cell of each selected row in dgvStudents, in the
    ''' order SelectedRows yields them. It is shared by both student-report buttons.
    ''' </summary>
    Private Sub Print_Student_AnalytikhSymmetoxi()
        ' Clearing to Nothing first means a selection left over from a previous print never
        ' carries into this one. It also marks the empty case that is checked below.
        ListOfStudentsToPrint = Nothing
        For Each Roww As DataGridViewRow In dgvStudents.SelectedRows
            If IsNothing(ListOfStudentsToPrint) Then
                ReDim ListOfStudentsToPrint(0)
                ListOfStudentsToPrint(0) = Roww.Cells("AM").Value
            Else
                ' Grows the array by one and keeps the contents, so n selected rows cost n
                ' reallocations; n is small for a manual selection.
                ReDim Preserve ListOfStudentsToPrint(ListOfStudentsToPrint.Length)
                ListOfStudentsToPrint(ListOfStudentsToPrint.Length - 1) = Roww.Cells("AM").Value
            End If
        Next
        ' Resets the paging fields before the document is created, in addition to the reset done
        ' by BeginPrint.
        ActivityToPrintIndx = 0
        StudentToPrintIndx = 0
        Prev_StudentToPrintIndx = 0

        ' With no selected rows the array is still Nothing, so a notice says that no student is
        ' selected and nothing is printed.
        If Not IsNothing(ListOfStudentsToPrint) Then
            PrintStudent()
        Else
            MessageBox.Show("Δεν έχετε επιλέξει κανένα μαθητή για εκτύπωση." + vbCrLf +
                        "Η εκτύπωση δεν μπορεί να συνεχίσει.", _
                        "Εκτύπωση",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information,
                        MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
    End Sub

    Private Sub CmdPrint_Student_SymmetoxiToVerify_Click(sender As Object, e As EventArgs) Handles cmdPrint_Student_SymmetoxiToVerify.Click
        ForStudentToCheck = True
        PageToPrint = 0
        Print_Student_AnalytikhSymmetoxi()
    End Sub

    Private Sub MnuPrint_Class_Grades_Click(sender As Object, e As EventArgs) Handles mnuPrint_Class_Grades.Click
        Print_Student_ClassGrades()
    End Sub

    ''' <summary>
    ''' Builds ListOfClassesToPrint from the Τμήμα cell of each selected dgvClasses row, in the same
    ''' way as the student list. It then opens the class report, or shows the same notice when
    ''' nothing is selected.
    ''' </summary>
    Private Sub Print_Student_ClassGrades()
        ListOfClassesToPrint = Nothing
        For Each Roww As DataGridViewRow In dgvClasses.SelectedRows
            If IsNothing(ListOfClassesToPrint) Then
                ReDim ListOfClassesToPrint(0)
                ListOfClassesToPrint(0) = Roww.Cells("Τμήμα").Value
            Else
                ReDim Preserve ListOfClassesToPrint(ListOfClassesToPrint.Length)
                ListOfClassesToPrint(ListOfClassesToPrint.Length - 1) = Roww.Cells("Τμήμα").Value
            End If
        Next
        ClassToPrintIndx = 0

        If Not IsNothing(ListOfClassesToPrint) Then
            PrintClass()
        Else
            MessageBox.Show("Δεν έχετε επιλέξει κανένα μαθητή για εκτύπωση." + vbCrLf +
                        "Η εκτύπωση δεν μπορεί να συνεχίσει.", _
                        "Εκτύπωση",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information,
                        MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Sets up the class report in the same way as PrintStudent: A4 when available, half-inch
    ''' margins, and a preview when the dialog is not confirmed. Its BeginPrint resets only
    ''' ClassToPrintIndx, because this report uses no page parity.
    ''' </summary>
    Sub PrintClass()
        Dim PDoc As New PrintDocument()
        AddHandler PDoc.PrintPage, AddressOf PrintDocument4_PrintPage
        AddHandler PDoc.BeginPrint, Sub(s As Object, ev As PrintEventArgs) ClassToPrintIndx = 0
        Dim PrintDialog As New PrintDialog
        PDoc.DefaultPageSettings.Landscape = False
        For Ctr As Integer = 0 To PDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If PDoc.DefaultPageSettings.PrinterSettings.PaperSizes(Ctr).Kind = PaperKind.A4 Then
                PDoc.DefaultPageSettings.PaperSize = PDoc.DefaultPageSettings.PrinterSettings.PaperSizes(Ctr)
                Exit For
            End If
        Next
        PDoc.DefaultPageSettings.Margins.Left = 50
        PDoc.DefaultPageSettings.Margins.Right = 50
        PDoc.DefaultPageSettings.Margins.Top = 50
        PDoc.DefaultPageSettings.Margins.Bottom = 50

        PrintDialog.Document = PDoc
        Dim result As DialogResult = PrintDialog.ShowDialog()
        If result = DialogResult.OK Then
            For Ctr As Integer = 0 To PDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If PDoc.DefaultPageSettings.PrinterSettings.PaperSizes(Ctr).Kind = PaperKind.A4 Then
                    PDoc.DefaultPageSettings.PaperSize = PDoc.DefaultPageSettings.PrinterSettings.PaperSizes(Ctr)
                    Exit For
                End If
            Next

            PDoc.Print()
        Else
            Dim PPVDoc As PrintPreviewDialog
            PPVDoc = New PrintPreviewDialog()
            PPVDoc.Document = PDoc
            PPVDoc.ShowDialog()

        End If
    End Sub

    ''' <summary>
    ''' Draws one class per page, with no blank pages between classes. It uses the same
    ''' skip-then-print walk as the student report: entries before ClassToPrintIndx are counted, and
    ''' the first entry at or past it is drawn.
    ''' </summary>
    Sub PrintDocument4_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim leftMargin As Single = e.MarginBounds.Left
        Dim TopMargin As Single = e.MarginBounds.Top
        Dim rect1 As RectangleF
        Dim LineNum As Integer = 0
        Dim myFont As Font
        Dim myFontSize As Integer = 12
        Dim FontName As String = "Arial"

        Dim NormalStyle = FontStyle.Regular
        Dim BoldStyle = FontStyle.Bold
        Dim BoldUnderlineStyle = FontStyle.Bold Or FontStyle.Underline

        Dim NormalFont10 As New Font(FontName, 10, NormalStyle)
        Dim NormalFont12 As New Font(FontName, 12, NormalStyle)
        Dim BoldFont12 As New Font(FontName, 12, BoldStyle)
        Dim BoldFont14 As New Font(FontName, 14, BoldStyle)
        Dim BoldUnderlineFont14 As New Font(FontName, 14, BoldStyle Or BoldUnderlineStyle)
        Dim BoldUnderlineFont12 As New Font(FontName, 12, BoldStyle Or BoldUnderlineStyle)
        Dim BoldUnderlineFont As New Font(FontName, myFontSize, BoldUnderlineStyle)
        Dim myPen As Pen = New Pen(Drawing.Color.Black)
        myPen.DashStyle = Drawing2D.DashStyle.Solid
        Dim drawFormat As New StringFormat(StringFormatFlags.LineLimit)
        drawFormat.Trimming = StringTrimming.EllipsisWord
        Try
        Dim curBrush = Brushes.Black
        Dim PrevClassToPrintIndx As Integer = 0
        PrevClassToPrintIndx = 0
        For Each pClass As String In ListOfClassesToPrint
            If ClassToPrintIndx <= PrevClassToPrintIndx Then
                PrevClassToPrintIndx += 1

                ' Copies SchoolName and SchoolYear from the Settings_ rows into a small DataTable.
                ' Only its first row is used for the header.
                Dim SchoolSettings = From Settings In mdCopyTablesToPublicVar.Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")
                Dim dt As DataTable = New DataTable()
                dt.Columns.Add("SchoolName", Type.GetType("System.String"))
                dt.Columns.Add("SchoolYear", Type.GetType("System.String"))

                For Each drItem In SchoolSettings
                    Dim row As DataRow
                    row = dt.NewRow()
                    row("SchoolName") = drItem.SchoolName
                    row("SchoolYear") = drItem.SchoolYear
                    dt.Rows.Add(row)
                Next drItem
                ' Without any settings row, the user is told to set the school name and year, and
                ' the page ends. HasMorePages stays False, so the document ends here as well.
                If dt.Rows.Count = 0 Then
                    MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." + vbCrLf +
                           "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
                    Exit Sub
                End If
                leftMargin = e.MarginBounds.Left
                ' The header row splits the margin width in half: the school name is left-aligned
                ' in the left half and the school year is right-aligned in the right half, both 22
                ' units tall.
                rect1 = New RectangleF(leftMargin, TopMargin, e.MarginBounds.Width / 2, 22)
                drawFormat.Alignment = StringAlignment.Near
                e.Graphics.DrawString(dt.Rows(0)("SchoolName"), NormalFont10, curBrush, rect1, drawFormat)
                leftMargin += rect1.Width
                drawFormat.Alignment = StringAlignment.Far
                rect1 = New RectangleF(leftMargin, TopMargin, e.MarginBounds.Width / 2, 22)
                e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dt.Rows(0)("SchoolYear"), NormalFont10, curBrush, rect1, drawFormat)
                leftMargin += rect1.Width
                ' TopMargin serves as the running y position; each block adds its own height
                ' before the next one is drawn.
                TopMargin += rect1.Height
                leftMargin = e.MarginBounds.Left
                drawFormat.Alignment = StringAlignment.Center
                rect1 = New RectangleF(leftMargin, TopMargin, e.MarginBounds.Width, 44)
                e.Graphics.DrawString("ΠΡΟΓΡΑΜΜΑ ΔΗΜΙΟΥΡΓΙΚΟΤΗΤΑ - ΔΡΑΣΗ - ΚΟΙΝΩΝΙΚΗ ΠΡΟΣΦΟΡΑ", BoldFont12, curBrush, rect1, drawFormat)
                TopMargin += rect1.Height

                leftMargin = e.MarginBounds.Left
                rect1 = New RectangleF(leftMargin, TopMargin, e.MarginBounds.Width, 44)
                e.Graphics.DrawString("ΑΝΑΛΥΤΙΚΗ ΚΑΤΑΣΤΑΣΗ ΑΞΙΟΛΟΓΗΣΗΣ ΤΜΗΜΑΤΟΣ", BoldFont12, curBrush, rect1, drawFormat)
                TopMargin += rect1.Height


                ' Vertical centering set here stays in force for the rest of the page, including
                ' every table cell below.
                drawFormat.LineAlignment = StringAlignment.Center
                drawFormat.Alignment = StringAlignment.Near
                leftMargin = e.MarginBounds.Left
                rect1 = New RectangleF(leftMargin, TopMargin, 80, 32)
                e.Graphics.DrawString("ΤΜΗΜΑ:", NormalFont12, curBrush, rect1, drawFormat)
                leftMargin += rect1.Width
                rect1 = New RectangleF(leftMargin, TopMargin, e.MarginBounds.Width - 80, 32)
                e.Graphics.DrawString(pClass, NormalFont12, curBrush, rect1, drawFormat)
                TopMargin += rect1.Height

                drawFormat.Alignment = StringAlignment.Near
                leftMargin = e.MarginBounds.Left
                ' Column widths are 40 for the number, 410 for the name and 100 for the points,
                ' and the grade label takes what is left. On A4 with these margins the width is
                ' 827 - 100 = 727, so the last column is 727 - 550 = 177.
                rect1 = New RectangleF(leftMargin, TopMargin, 40, 22)
                e.Graphics.FillRectangle(Brushes.LightGray, rect1.X, rect1.Y, rect1.Width, rect1.Height)
                e.Graphics.DrawRectangle(Pens.Black, rect1.X, rect1.Y, rect1.Width, rect1.Height)
                e.Graphics.DrawString("Α/Α", BoldFont12, curBrush, rect1, drawFormat)
                leftMargin += rect1.Width
                rect1 = New RectangleF(leftMargin, TopMargin, 410, 22)
                e.Graphics.FillRectangle(Brushes.LightGray, rect1.X, rect1.Y, rect1.Width, rect1.Height)
                e.Graphics.DrawRectangle(Pens.Black, rect1.X, rect1.Y, rect1.Width, rect1.Height)
                e.Graphics.DrawString("ΟΝΟΜΑ ΜΑΘΗΤΗ/ΤΡΙΑΣ:", BoldFont12, curBrush, rect1, drawFormat)

                leftMargin += rect1.Width
                drawFormat.Alignment = StringAlignment.Center

                rect1 = New RectangleF(leftMargin, TopMargin, 100, 22)
                e.Graphics.FillRectangle(Brushes.LightGray, rect1.X, rect1.Y, rect1.Width, rect1.Height)
                e.Graphics.DrawRectangle(Pens.Black, rect1.X, rect1.Y, rect1.Width, rect1.Height)
                e.Graphics.DrawString("ΜΟΝΑΔΕΣ", BoldFont12, curBrush, rect1, drawFormat)

                leftMargin += rect1.Width

                rect1 = New RectangleF(leftMargin, TopMargin, e.MarginBounds.Width - (410 + 40) - 100, 22)
                e.Graphics.FillRectangle(Brushes.LightGray, rect1.X, rect1.Y, rect1.Width, rect1.Height)
                e.Graphics.DrawRectangle(Pens.Black, rect1.X, rect1.Y, rect1.Width, rect1.Height)
                e.Graphics.DrawString("ΧΑΡΑΚΤΗΡΙΣΜΟΣ", BoldFont12, curBrush, rect1, drawFormat)
                TopMargin += rect1.Height


                drawFormat.Alignment = StringAlignment.Near
                ' The class's students, sorted by last name and then first name. The Class and AM
                ' sort keys only break ties, since Class is already fixed by the filter.
                Dim Studnts = From Student_ In mdCopyTablesToPublicVar.Students_ Where Student_("Class") = pClass Order By Student_("LastName"), Student_("FirstName"), Student_("Class"), Student_("AM") Select AM = Student_("AM"), LastName = Student_("LastName"), FirstName = Student_("FirstName"), [Class] = Student_("Class")
                Dim k As Integer = 0
                For Each StudndtBuRo In Studnts
                    k += 1
                    leftMargin = e.MarginBounds.Left
                    rect1 = New RectangleF(leftMargin, TopMargin, e.MarginBounds.Width, 30)
                    ' Each student row gets a full-width 30-unit outline, and the cells inside it
                    ' are drawn without their own borders.
                    e.Graphics.DrawRectangle(Pens.Black, rect1.X, rect1.Y, rect1.Width, rect1.Height)

                    leftMargin = e.MarginBounds.Left
                    drawFormat.Alignment = StringAlignment.Far
                    rect1 = New RectangleF(leftMargin, TopMargin, 40, 30)
                    e.Graphics.DrawString(k & ".", NormalFont12, curBrush, rect1, drawFormat)
                    leftMargin += rect1.Width

                    drawFormat.Alignment = StringAlignment.Near
                    rect1 = New RectangleF(leftMargin, TopMargin, 410, 30)
                    e.Graphics.DrawString(StudndtBuRo.AM & " " & StudndtBuRo.LastName & " " & StudndtBuRo.FirstName, NormalFont12, curBrush, rect1, drawFormat)
                    leftMargin += rect1.Width

                    drawFormat.Alignment = StringAlignment.Center
                    Dim SqlQuery As String
                    ' Sums DDKGrade over this student's activities, counting only those that are
                    ' approved and whose category has IncludeInDDK = 1. CInt turns the AM into a
                    ' number before it goes into the SQL text.
                    SqlQuery = "SELECT SUM(Activities.DDKGrade) AS TotDDKGrade " &
                               "FROM Activities_Categories JOIN Activities ON Activities_CategoryID=ActCategoryID " &
                               "JOIN Activities_ActAM ON Activities.ActivityID=Activities_ActAM.ActivityID " &
                               "JOIN Activities_ddk_Approve ON Activities.ActivityID=Activities_ddk_Approve.ActivityID " &
                               "WHERE IncludeInDDK=1 AND Activities_ActAM.ActAM=" & CInt(StudndtBuRo.AM) &
                               " AND Approved=1" &
                               " GROUP BY Activities_ActAM.ActAM"

                    Dim DataTable_ As DataTable
                    Dim dtTotDDKGrade As Integer = 0
                    DataTable_ = RunSqlAccessR(SqlQuery, -10, 0)
                    ' A student with no matching activities gets no row back, so the total stays
                    ' 0.
                    If DataTable_.Rows.Count > 0 Then dtTotDDKGrade = DataTable_.Rows(0)("TotDDKGrade")
                    Dim ΓνώσειςΚαιΔεξιότητες As String
                    ' Maps the points total to a grade label. Totals 0 to 3 give Μέτρια, 4 to 6
                    ' Ικανοποιητική, 7 to 9 Καλή, 10 to 13 Πολύ καλή, and 14 to 18 Πάρα πολύ καλή.
                    ' Anything else, including 19 and above or a negative total, gives Εξαιρετική.
                    ' For example, a total of 11 falls in 10 To 13 and prints Πολύ καλή.
                    Select Case dtTotDDKGrade
                        Case Is = 0
                            ΓνώσειςΚαιΔεξιότητες = "Μέτρια"
                        Case 1 To 3
                            ΓνώσειςΚαιΔεξιότητες = "Μέτρια"
                        Case 4 To 6
                            ΓνώσειςΚαιΔεξιότητες = "Ικανοποιητική"
                        Case 7 To 9
                            ΓνώσειςΚαιΔεξιότητες = "Καλή"
                        Case 10 To 13
                            ΓνώσειςΚαιΔεξιότητες = "Πολύ καλή"
                        Case 14 To 18
                            ΓνώσειςΚαιΔεξιότητες = "Πάρα πολύ καλή"
                        Case Else
                            ΓνώσειςΚαιΔεξιότητες = "Εξαιρετική"
                    End Select
                    rect1 = New RectangleF(leftMargin, TopMargin, 100, 30)
                    e.Graphics.DrawString(dtTotDDKGrade, NormalFont12, curBrush, rect1, drawFormat)
                    leftMargin += rect1.Width

                    drawFormat.Alignment = StringAlignment.Near

                    rect1 = New RectangleF(leftMargin, TopMargin, e.MarginBounds.Width - (410 + 40) - 100, 30)

                    e.Graphics.DrawString(ΓνώσειςΚαιΔεξιότητες, NormalFont12, curBrush, rect1, drawFormat)
                    leftMargin += rect1.Width
                    TopMargin += rect1.Height
                Next
                ' Pads the table with empty outlined rows up to 25, so short classes get a
                ' full-size table; with 25 or more students this loop does not run. The fixed
                ' parts take 22 + 44 + 44 + 32 + 22 = 164 units, and 25 rows take 750, so the page
                ' uses 914 of A4's 1069-unit margin height.
                For ll = k + 1 To 25
                    leftMargin = e.MarginBounds.Left
                    rect1 = New RectangleF(leftMargin, TopMargin, e.MarginBounds.Width, 30)
                    e.Graphics.DrawRectangle(Pens.Black, rect1.X, rect1.Y, rect1.Width, rect1.Height)
                    TopMargin += rect1.Height

                Next

                ' If classes remain, the next page resumes at the next position; after the last
                ' class HasMorePages stays False.
                If PrevClassToPrintIndx < ListOfClassesToPrint.Length Then
                    ClassToPrintIndx = PrevClassToPrintIndx
                    e.HasMorePages = True
                    Exit Sub
                End If
            Else
                PrevClassToPrintIndx += 1
            End If
        Next
        Finally
            DisposeAll(NormalFont10, NormalFont12, BoldFont12, BoldFont14, BoldUnderlineFont14, BoldUnderlineFont12, BoldUnderlineFont, myPen, drawFormat)
        End Try


    End Sub


    Private Sub CmdPrint_Student_Diploma_Click(sender As Object, e As EventArgs) Handles cmdPrint_Student_Diploma.Click
        PrintStudentDiploma()
    End Sub

    ''' <summary>
    ''' Builds ListOfStudentsToPrint from the dgvStudents selection in the same way as the
    ''' per-student report, then hands it to PrintDiploma. Only StudentToPrintIndx is reset here,
    ''' and an empty selection shows the same notice.
    ''' </summary>
    Private Sub PrintStudentDiploma()
        ListOfStudentsToPrint = Nothing
        For Each Roww As DataGridViewRow In dgvStudents.SelectedRows
            If IsNothing(ListOfStudentsToPrint) Then
                ReDim ListOfStudentsToPrint(0)
                ListOfStudentsToPrint(0) = Roww.Cells("AM").Value
            Else
                ReDim Preserve ListOfStudentsToPrint(ListOfStudentsToPrint.Length)
                ListOfStudentsToPrint(ListOfStudentsToPrint.Length - 1) = Roww.Cells("AM").Value
            End If
        Next
        StudentToPrintIndx = 0

        If Not IsNothing(ListOfStudentsToPrint) Then
            PrintDiploma()
        Else
            MessageBox.Show("Δεν έχετε επιλέξει κανένα μαθητή για εκτύπωση." + vbCrLf +
                        "Η εκτύπωση δεν μπορεί να συνεχίσει.", _
                        "Εκτύπωση",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information,
                        MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
    End Sub

End Class
