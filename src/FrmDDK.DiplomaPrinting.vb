' Prints one A4 page per student in ListOfStudentsToPrint. PrintDiploma sets up the document and
' lets the user print it or see a preview. PrintDocument5_PrintPage runs once per page and uses
' the shared field StudentToPrintIndx to know which list entry comes next. PrintStudentDiploma
' draws one page, top to bottom: an emblem, fixed heading lines, school name and year, the
' student's name and class, a performance band built from a summed grade, and the principal's
' signature block. Layout goes down the page through a running ypos.
Imports System.Data.OleDb
Partial Public Class FrmDDK
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a PrintDocument with its two handlers and sets A4 and margins. It then hands it to a
    ''' PrintDialog, so the user's printer choice lands on this same document before printing.
    ''' </summary>
    Sub PrintDiploma()
        Dim docToPrint As New Printing.PrintDocument
        AddHandler docToPrint.PrintPage, AddressOf Me.PrintDocument5_PrintPage
        ' StudentToPrintIndx must be zeroed at the start of each print run. Without this, a second
        ' run of the same document would resume at the index where the last run stopped and skip
        ' students.
        AddHandler docToPrint.BeginPrint, Sub(s, ev) StudentToPrintIndx = 0
        Dim pdi As New PrintDialog()

        docToPrint.DefaultPageSettings.Landscape = False
        ' Picks the first A4 entry in the printer's paper list. If the printer lists no A4 size,
        ' the paper size stays at its default.
        For i As Integer = 0 To docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                docToPrint.DefaultPageSettings.PaperSize = docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next i
        ' Margins are in hundredths of an inch, so 50 gives half an inch on each side.
        ' MarginBounds in the page handlers is derived from these values.
        docToPrint.DefaultPageSettings.Margins.Left = 50
        docToPrint.DefaultPageSettings.Margins.Right = 50
        docToPrint.DefaultPageSettings.Margins.Top = 50
        docToPrint.DefaultPageSettings.Margins.Bottom = 50
        pdi.Document = docToPrint

        Dim result As DialogResult = pdi.ShowDialog()
        ' Any result other than OK, including Cancel, opens a print preview of the same document
        ' instead of doing nothing.
        If result = DialogResult.OK Then
            'Print the document.
            For i As Integer = 0 To docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                    docToPrint.DefaultPageSettings.PaperSize = docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                    Exit For
                End If
            Next i
            docToPrint.Print()
        Else
            ' The preview drives the same PrintPage and BeginPrint handlers, so it shows exactly
            ' the pages a real print would produce.
            Dim ppd As PrintPreviewDialog = New PrintPreviewDialog()
            ppd.Document = docToPrint
            ppd.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Page handler. Each call prints exactly one student and tells the print system whether
    ''' another page follows.
    ''' </summary>
    Public Sub PrintDocument5_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim xpos As Single = e.MarginBounds.Left
        Dim hspace As Integer = 12
        Dim fontface As String = "Arial"
        Dim stFontStyle As FontStyle = FontStyle.Regular
        Dim stFontStyleBold As FontStyle = FontStyle.Bold
        Dim stFontStyleBoldUnderl As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim ypos As Single = e.MarginBounds.Top
        Dim NumOfStudent As Integer = 0
        Dim f10_stFontStyle As New Font(fontface, 10, stFontStyle)
        Dim f11_stFontStyle As New Font(fontface, 11, stFontStyle)
        Dim f12_stFontStyle As New Font(fontface, 12, stFontStyle)
        Dim f12_stFontStyleBold As New Font(fontface, 12, stFontStyleBold)
        Dim f14_stFontStyleBold As New Font(fontface, 14, stFontStyleBold)
        Dim f14_stFontStyleBoldUndrl As New Font(fontface, 14, stFontStyleBoldUnderl)
        Dim f12_stFontStyleBoldUndrl As New Font(fontface, 12, stFontStyleBoldUnderl)
        Dim f10_stFontStyleUndrl As New Font(fontface, hspace, stFontStyleBoldUnderl)

        Dim f13 As New Font(fontface, 13, FontStyle.Regular)
        Dim f14 As New Font(fontface, 14, FontStyle.Regular)
        Dim f16 As New Font(fontface, 16, FontStyle.Regular)
        Dim f16b As New Font(fontface, 16, FontStyle.Bold)
        Dim f18 As New Font(fontface, 18, FontStyle.Regular)
        Dim f18b As New Font(fontface, 18, FontStyle.Bold)
        Dim f20b As New Font(fontface, 20, FontStyle.Bold)
        Dim f22 As New Font(fontface, 22, FontStyle.Regular)
        Dim f22b As New Font(fontface, 22, FontStyle.Bold)
        Dim f26b As New Font(fontface, 26, FontStyle.Bold)
        Dim f36 As New Font(fontface, 36, FontStyle.Regular)

        Dim pen As New Pen(Color.Black) With {
           .DashStyle = Drawing2D.DashStyle.Solid
          }
        Dim format1 As New StringFormat(StringFormatFlags.LineLimit) With {
     .Trimming = StringTrimming.EllipsisWord
    }

        Dim printBrush As Brush = Brushes.Black
        Dim NumOfStudentDiploma As Integer = 0
        ' Walks the list and counts entries until the position reaches StudentToPrintIndx, then
        ' prints that entry. For example, with 3 students: page 1 prints entry 0 and sets the
        ' index to 1. Page 2 skips entry 0 and prints entry 1. Page 3 skips two entries, prints
        ' entry 2 and leaves the loop.
        For Each s As Integer In ListOfStudentsToPrint
            If StudentToPrintIndx > NumOfStudentDiploma Then
                NumOfStudentDiploma += 1
            Else
                NumOfStudentDiploma += 1

                'Print Diploma for student s
                PrintStudentDiploma(e, s)
                ' HasMorePages is only set while entries remain. After the last student it stays
                ' False, which ends the job. With an empty list the loop body never runs, so one
                ' blank page is produced.
                If NumOfStudentDiploma < ListOfStudentsToPrint.Length Then
                    StudentToPrintIndx = NumOfStudentDiploma
                    e.HasMorePages = True
                    Exit For
                End If
            End If
        Next
        ' Every font, the pen and the StringFormat created above are passed to DisposeAll before
        ' the handler returns.
        DisposeAll(f10_stFontStyle, f11_stFontStyle, f12_stFontStyle, f12_stFontStyleBold, f14_stFontStyleBold, f14_stFontStyleBoldUndrl, f12_stFontStyleBoldUndrl, f10_stFontStyleUndrl, f13, f14, f16, f16b, f18, f18b, f20b, f22, f22b, f26b, f36, pen, format1)
    End Sub

    ''' <summary>
    ''' Draws the diploma for the student whose AM is stAM onto e.Graphics. It reads Settings_,
    ''' Students_, two SQL queries and getPrincipalName. All positions are in page units, with ypos
    ''' increasing down the page.
    ''' </summary>
    Private Sub PrintStudentDiploma(e As System.Drawing.Printing.PrintPageEventArgs, stAM As Integer)
        Dim xpos As Single = e.MarginBounds.Left
        Dim hspace As Integer = 12
        Dim fontface As String = "Arial"
        Dim stFontStyle As FontStyle = FontStyle.Regular
        Dim stFontStyleBold As FontStyle = FontStyle.Bold
        Dim stFontStyleBoldUnderl As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim ypos As Single = e.MarginBounds.Top
        Dim headRect As RectangleF
        Dim NumOfStudent As Integer = 0
        Dim f8_stFontStyle As New Font(fontface, 8, stFontStyle)
        Dim f10_stFontStyle As New Font(fontface, 10, stFontStyle)
        Dim f11_stFontStyle As New Font(fontface, 11, stFontStyle)
        Dim f12_stFontStyle As New Font(fontface, 12, stFontStyle)
        Dim f12_stFontStyleBold As New Font(fontface, 12, stFontStyleBold)
        Dim f14_stFontStyleBold As New Font(fontface, 14, stFontStyleBold)
        Dim f14_stFontStyleBoldUndrl As New Font(fontface, 14, stFontStyleBoldUnderl)
        Dim f12_stFontStyleBoldUndrl As New Font(fontface, 12, stFontStyleBoldUnderl)
        Dim f10_stFontStyleUndrl As New Font(fontface, hspace, stFontStyleBoldUnderl)

        Dim f13 As New Font(fontface, 13, FontStyle.Regular)
        Dim f14 As New Font(fontface, 14, FontStyle.Regular)
        Dim f16 As New Font(fontface, 16, FontStyle.Regular)
        Dim f16b As New Font(fontface, 16, FontStyle.Bold)
        Dim f18 As New Font(fontface, 18, FontStyle.Regular)
        Dim f18b As New Font(fontface, 18, FontStyle.Bold)
        Dim f20b As New Font(fontface, 20, FontStyle.Bold)
        Dim f22 As New Font(fontface, 22, FontStyle.Regular)
        Dim f22b As New Font(fontface, 22, FontStyle.Bold)
        Dim f26b As New Font(fontface, 26, FontStyle.Bold)
        Dim f36 As New Font(fontface, 36, FontStyle.Regular)

        Dim pen As New Pen(Color.Black) With {
           .DashStyle = Drawing2D.DashStyle.Solid
          }
        Dim format1 As New StringFormat(StringFormatFlags.LineLimit) With {
     .Trimming = StringTrimming.EllipsisWord
    }

        Dim printBrush As Brush = Brushes.Black

        ' Projects every Settings_ row into a name and year pair and copies the pairs into a
        ' two-column DataTable. Only row 0 of that table is used further down.
        Dim SchoolNameSY_Qr = From Settings In Settings_
                              Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

        Dim SchoolNameSY_Dt As New DataTable
        SchoolNameSY_Dt.Columns.Add("SchoolName", Type.GetType("System.String"))
        SchoolNameSY_Dt.Columns.Add("SchoolYear", Type.GetType("System.String"))
        For Each item In SchoolNameSY_Qr
            Dim nr As DataRow = SchoolNameSY_Dt.NewRow
            nr.Item("SchoolName") = item.SchoolName
            nr.Item("SchoolYear") = item.SchoolYear
            SchoolNameSY_Dt.Rows.Add(nr)
        Next item

        ' Without a school name and year row, a message box is shown and the method returns before
        ' anything is drawn. That student's page stays blank, and PrintPage still moves on to the
        ' next student.
        If SchoolNameSY_Dt.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf &
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε",
                  vbOKOnly + MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(f8_stFontStyle, f10_stFontStyle, f11_stFontStyle, f12_stFontStyle, f12_stFontStyleBold, f14_stFontStyleBold, f14_stFontStyleBoldUndrl, f12_stFontStyleBoldUndrl, f10_stFontStyleUndrl, f13, f14, f16, f16b, f18, f18b, f20b, f22, f22b, f26b, f36, pen, format1)
            Exit Sub
        End If
        xpos = e.MarginBounds.Left
        ypos = e.MarginBounds.Top


        ' The "emblym" resource is copied into a new Bitmap, and that copy is drawn and later
        ' disposed.
        Dim img1 As System.Drawing.Image = My.Resources.ResourceManager.GetObject("emblym")
        Dim newImg1 As New Bitmap(img1)

        Dim emblSizeL As Integer = 80

        ' Centers an 80-unit square on the printable width. For example, a width of 800 gives xpos
        ' = 400 - 40 = 360.
        xpos = e.PageSettings.PrintableArea.Width / 2 - emblSizeL / 2
        headRect = New RectangleF(xpos, ypos, emblSizeL, emblSizeL)
        'Printing the  newImg on e.Graphics
        e.Graphics.DrawImage(newImg1, headRect)
        ypos = ypos + 10
        ypos = ypos + headRect.Height
        xpos = 0
        ' format1 is reused for every string, so alignment is set again before each draw.
        ' LineLimit with EllipsisWord means text that does not fit its rectangle is cut at a word,
        ' with an ellipsis, rather than spilling over.
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        ' Centered lines use xpos 0 and the full printable width, so they center on the printable
        ' area, not on the margins.
        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 28)
        e.Graphics.DrawString("ΚΥΠΡΙΑΚΗ ΔΗΜΟΚΡΑΤΙΑ", f14_stFontStyleBold, Brushes.Black, headRect, format1)
        ypos = ypos + headRect.Height

        xpos = 0
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 28)
        e.Graphics.DrawString("ΥΠΟΥΡΓΕΙΟ ΠΑΙΔΕΙΑΣ,", f14_stFontStyleBold, Brushes.Black, headRect, format1)
        ypos = ypos + headRect.Height

        xpos = 0
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 28)
        e.Graphics.DrawString("ΑΘΛΗΤΙΣΜΟΥ ΚΑΙ ΝΕΟΛΑΙΑΣ", f14_stFontStyleBold, Brushes.Black, headRect, format1)
        ' Besides each rectangle's height, fixed extra gaps (25, 45, 50, 55) separate the heading
        ' groups. Changing them shifts everything below.
        ypos = ypos + 25
        ypos = ypos + headRect.Height

        xpos = 0
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 30)
        e.Graphics.DrawString("ΠΡΟΓΡΑΜΜΑ", f16b, Brushes.Black, headRect, format1)
        ypos = ypos + headRect.Height

        xpos = 0
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 30)
        e.Graphics.DrawString("ΔΗΜΙΟΥΡΓΙΚΟΤΗΤΑ – ΔΡΑΣΗ – ΚΟΙΝΩΝΙΚΗ ΠΡΟΣΦΟΡΑ", f16b, Brushes.Black, headRect, format1)
        ypos = ypos + 45
        ypos = ypos + headRect.Height

        xpos = 0
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 35)
        e.Graphics.DrawString("ΠΙΣΤΟΠΟΙΗΤΙΚΟ ΑΞΙΟΛΟΓΗΣΗΣ", f20b, Brushes.Black, headRect, format1)
        ypos = ypos + 25
        Dim SchoolNameRectWidth As Integer
        ' The name column starts at half the printable width. The Integer assignment rounds, so a
        ' width of 827 gives 413.5, which rounds to 414.
        SchoolNameRectWidth = e.PageSettings.PrintableArea.Width / 2
        xpos = 220
        Dim SchoolNameWidth As Integer = e.PageSettings.PrintableArea.Width

        Dim SizeMeasure As SizeF = e.Graphics.MeasureString(SchoolNameSY_Dt.Rows(0).Item("SchoolName"), f14_stFontStyleBold, SchoolNameRectWidth)
        ' If the school name wraps past one 35-unit line, the name box is widened by 10 and the
        ' start moved left by the same 10 each pass. This stops once it fits or reaches the left
        ' margin. For example, with half-width 400, one pass gives width 410 and xpos 220 - 10 =
        ' 210.
        Do While SizeMeasure.Height > 35 And xpos > e.MarginBounds.Left
            SchoolNameRectWidth = SchoolNameRectWidth + 10
            xpos = 220 - (SchoolNameRectWidth - e.PageSettings.PrintableArea.Width / 2)
            SizeMeasure = e.Graphics.MeasureString(SchoolNameSY_Dt.Rows(0).Item("SchoolName"), f14_stFontStyleBold, SchoolNameRectWidth)
        Loop
        ' When the box was widened, or still does not fit, the label's width is found by trying
        ' widths 1, 11, 21, … until "ΣΧΟΛΕΙΟ:" measures at most 35 high. This is the narrowest
        ' one-line width, in steps of 10.
        If SizeMeasure.Height > 35 Or xpos <> 220 Then
            Dim FontSize As Integer = 1
            SizeMeasure = e.Graphics.MeasureString("ΣΧΟΛΕΙΟ:", f14, FontSize)
            Do While SizeMeasure.Height > 35
                FontSize += 10
                SizeMeasure = e.Graphics.MeasureString("ΣΧΟΛΕΙΟ:", f14, FontSize)
            Loop
            SchoolNameWidth = FontSize
        End If

        ypos = ypos + headRect.Height

        format1.Alignment = StringAlignment.Near
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, SchoolNameWidth, 35)
        e.Graphics.DrawString("ΣΧΟΛΕΙΟ:", f14, Brushes.Black, headRect, format1)
        ' A widened layout places the name right after the narrow label. Otherwise the label keeps
        ' its full-width box and the name starts at the page's midpoint.
        If xpos <> 220 Then xpos = xpos + headRect.Width Else xpos = e.PageSettings.PrintableArea.Width / 2

        format1.Alignment = StringAlignment.Near
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, SchoolNameRectWidth, 35)
        e.Graphics.DrawString(SchoolNameSY_Dt.Rows(0).Item("SchoolName"), f14_stFontStyleBold, Brushes.Black, headRect, format1)
        ypos = ypos + headRect.Height


        ' The school year row uses the fixed layout: label at 220 and value at the midpoint in a
        ' half-width box.
        xpos = 220
        format1.Alignment = StringAlignment.Near
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 35)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ:", f14, Brushes.Black, headRect, format1)
        xpos = e.PageSettings.PrintableArea.Width / 2

        format1.Alignment = StringAlignment.Near
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width / 2, 35)
        e.Graphics.DrawString(SchoolNameSY_Dt.Rows(0).Item("SchoolYear"), f14_stFontStyleBold, Brushes.Black, headRect, format1)

        ypos = ypos + 50
        ypos = ypos + headRect.Height

        xpos = 0
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 35)
        e.Graphics.DrawString("Το πρόγραμμα Δ.Δ.Κ. περιλαμβάνει όλες τις εξωδιδακτικές δραστηριότητες", f14, Brushes.Black, headRect, format1)
        ypos = ypos + headRect.Height

        xpos = 0
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 35)
        e.Graphics.DrawString("που διοργανώνονται από τη σχολική μονάδα και στις οποίες συμμετέχουν οι", f14, Brushes.Black, headRect, format1)
        ypos = ypos + headRect.Height

        xpos = 0
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 35)
        e.Graphics.DrawString("μαθητές/τριες του σχολείου με βάση την ισχύουσα εκπαιδευτική νομοθεσία.", f14, Brushes.Black, headRect, format1)

        ' Looks up the student's surname, first name and class in Students_ by AM. Indexing the
        ' query with (0) below takes its first match and runs the query again on each use.
        Dim StudentClass_qr = From St In Students_.AsEnumerable()
                             Where St("AM") = stAM
                             Select LastName = St.Item("LastName"), FirstName = St.Item("FirstName"), [Class] = St.Item("Class")


        ' Reads Sex, FatherName and MotherName for the student. Only Sex is used, to pick gendered
        ' wording.
        Dim sq1 = "SELECT [Sex], [FatherName],[MotherName] FROM [tblRegistration_Students] WHERE AM='" & stAM & "'"
        Dim StudentDt As DataTable = RunSqlAccessR(sq1, -10, 0)

        Dim gnSpecified As String = ""
        Dim Sex As String = "N/A"
        ' Sex becomes "M" for "Α" and "F" for "Θ". A missing row, DBNull, an empty string or any
        ' other value leaves "N/A", which selects the combined forms below.
        If StudentDt.Rows.Count > 0 Then
            If Not IsDBNull(StudentDt.Rows(0).Item("Sex")) Then
                If StudentDt.Rows(0).Item("Sex") <> "" Then
                    If StudentDt.Rows(0).Item("Sex") = "Α" Then Sex = "M"
                    If StudentDt.Rows(0).Item("Sex") = "Θ" Then Sex = "F"

                End If

            End If

        End If

        ypos = ypos + 55

        Dim StudText As String = "Ο/Η ΜΑΘΗΤΗΣ/ΤΡΙΑ"
        ' Chooses the male, female or combined heading for the student line from Sex.
        If Sex = "M" Then StudText = "Ο ΜΑΘΗΤΗΣ" Else If Sex = "F" Then StudText = "Η ΜΑΘΗΤΡΙΑ"

        ypos = ypos + headRect.Height

        xpos = 0
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 35)
        e.Graphics.DrawString(StudText, f14_stFontStyleBold, Brushes.Black, headRect, format1)
        ypos = ypos + 25
        ypos = ypos + headRect.Height

        xpos = 0
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 35)
        ' gnSpecified is always empty here, so the line is first name, surname and a trailing
        ' space.
        e.Graphics.DrawString(StudentClass_qr(0).FirstName & " " & StudentClass_qr(0).LastName & " " & gnSpecified, f16b, Brushes.Black, headRect, format1)
        ypos = ypos + 25
        ypos = ypos + headRect.Height

        xpos = 0
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 35)
        e.Graphics.DrawString("του τμήματος " & StudentClass_qr(0).[Class], f14, Brushes.Black, headRect, format1)


        ' Sums DDKGrade over the student's activities that are included in the program and
        ' approved. The GROUP BY on ActAM yields at most one row.
        Dim sq2 = "SELECT SUM(Activities.DDKGrade) AS TotDDKGrade FROM Activities_Categories JOIN Activities ON Activities_CategoryID=ActCategoryID JOIN Activities_ActAM ON Activities.ActivityID=Activities_ActAM.ActivityID JOIN Activities_ddk_Approve ON Activities.ActivityID=Activities_ddk_Approve.ActivityID " &
                  "WHERE IncludeInDDK=1 AND Activities_ActAM.ActAM=" & stAM & " AND Approved=1 GROUP BY Activities_ActAM.ActAM"
        Dim rs As DataTable = RunSqlAccessR(sq2, -10, 0)

        Dim TotalGrade As Integer = 0
        ' With no qualifying activities the query returns no rows, and the total stays 0.
        If rs.Rows.Count > 0 Then
            TotalGrade = rs.Rows(0).Item("TotDDKGrade")
        End If

        Dim TotGroup As String
        ' Maps the total to a band. Both 0 and 1–3 give the lowest band. A total above 18, or
        ' below 0, falls to Case Else and gets the top band. For example, a total of 11 falls in
        ' 10 To 13.
        Select Case TotalGrade
            Case = 0
                TotGroup = "Μέτρια"
            Case 1 To 3
                TotGroup = "Μέτρια"
            Case 4 To 6
                TotGroup = "Ικανοποιητική"
            Case 7 To 9
                TotGroup = "Καλή"
            Case 10 To 13
                TotGroup = "Πολύ καλή"
            Case 14 To 18
                TotGroup = "Πάρα πολύ καλή"
            Case Else
                TotGroup = "Εξαιρετική"
        End Select
        ypos = ypos + 25

        Dim tou As String = "του/της"
        ' Picks the possessive form for the performance sentence from Sex, the same way as
        ' StudText.
        If Sex = "M" Then tou = "του" Else If Sex = "F" Then tou = "της"

        ypos = ypos + headRect.Height

        xpos = 0
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 35)
        e.Graphics.DrawString("Συμμετείχε στο πρόγραμμα και η επίδοσή " & tou & " χαρακτηρίζεται ως:", f14, Brushes.Black, headRect, format1)
        ypos = ypos + 10

        ypos = ypos + headRect.Height

        xpos = 0
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Center

        headRect = New RectangleF(xpos, ypos, e.PageSettings.PrintableArea.Width, 35)
        e.Graphics.DrawString(TotGroup, f16b, Brushes.Black, headRect, format1)
        ypos = ypos + 10


        ypos = ypos + headRect.Height
        format1.Alignment = StringAlignment.Center
        xpos = e.MarginBounds.Left
        ' Draws a full-width rule across the margin bounds. The 2-unit-high rectangle only serves
        ' to advance ypos past the line.
        headRect = New RectangleF(xpos, ypos, e.MarginBounds.Width, 2)
        e.Graphics.DrawLine(Pens.Black, xpos, ypos, xpos + e.MarginBounds.Width, ypos)
        ypos = ypos + headRect.Height

        Dim principal As String = ""
        Dim role As String = "Ο/Η Διευθυντής/τρια"
        ' The principal's name is first name plus surname from row 0. The role title follows
        ' dtClass, and any other value, or no row at all, keeps the combined title with an empty
        ' name.
        Dim prinDt As DataTable = getPrincipalName()
        If prinDt.Rows.Count > 0 Then
            principal = prinDt.Rows(0).Item("userFirstName") & " " & prinDt.Rows(0).Item("userLastName")
            Select Case prinDt.Rows(0).Item("dtClass")
                Case "Άνδρας"
                    role = "Ο Διευθυντής"
                Case "Γυναίκα"
                    role = "Η Διευθύντρια"
                Case Else
                    role = "Ο/Η Διευθυντής/τρια"
            End Select

        End If

        ypos = ypos + 5
        ' Role and name are right-aligned within the margin bounds, with a 50-unit gap between
        ' them for the signature.
        format1.Alignment = StringAlignment.Far
        headRect = New RectangleF(xpos, ypos, e.MarginBounds.Width, 30)
        e.Graphics.DrawString(role, f14, printBrush, headRect, format1)
        ypos = ypos + headRect.Height

        ypos = ypos + 50
        format1.Alignment = StringAlignment.Far
        headRect = New RectangleF(xpos, ypos, e.MarginBounds.Width, 30)
        e.Graphics.DrawString(principal, f14, printBrush, headRect, format1)
        ypos = ypos + headRect.Height
        ' Releases the same set as the early exit, plus the bitmap copy of the emblem.
        DisposeAll(f8_stFontStyle, f10_stFontStyle, f11_stFontStyle, f12_stFontStyle, f12_stFontStyleBold, f14_stFontStyleBold, f14_stFontStyleBoldUndrl, f12_stFontStyleBoldUndrl, f10_stFontStyleUndrl, f13, f14, f16, f16b, f18, f18b, f20b, f22, f22b, f26b, f36, pen, format1, newImg1)
    End Sub

End Class
