' Builds one student's evaluation form as a Word document through Office automation and saves it
' to savePath. The code attaches to a running Word or starts one, then adds a document with
' margins, a header and three centred title lines. It then adds a 6x3 details table filled through
' addTextToWordTableCell, four Greek-lettered section headings each followed by dotted writing
' lines, a remarks section, six spacer paragraphs and a borderless 4x3 signature table. Page
' counts from ComputeStatistics drive two adjustments: filler lines are added after the second
' section until the document reaches two pages, and recorded spacer paragraphs are deleted while
' it runs past two pages. Finally closes the document, and quits Word only when this call started
' it.
Imports Microsoft.Office.Interop.Word
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading


Partial Public Class frmStudentSpecialNeeds
    Inherits System.Windows.Forms.Form

    Public Sub CreateAndFormatWordDocument(ByVal savePath As String, ByVal School_Name As String, ByVal School_Year As String, ByVal sClass As String,
                                           ByVal Semester As String, ByVal Student_AM_LastName_FirstName As String, ByVal Subject As String, ByVal Teacher_Name As String,
                                           ByVal Syndetiki As String, ByVal District As String, ByVal Principal As String, ByVal stDate As String, ByVal ThisIsLastRec As Boolean)

        ' Both objects are declared outside the Try so that Finally can close them after a
        ' failure; each stays Nothing until it is assigned.
        Dim wordApp As Microsoft.Office.Interop.Word.Application = Nothing
        Dim wordDoc As Microsoft.Office.Interop.Word.Document = Nothing
        ' Tells Finally whether to quit Word. It starts True and is cleared only when an already
        ' running instance was attached, so a Word session opened by someone else is left running.
        Dim closeWordApp As Boolean = True

        Try

            ' GetObject with no path attaches to a running Word. When none is running it throws,
            ' and this inner Catch starts a new instance, so the outer Catch never sees that case.
            Try

                'this should get us the current instance
                wordApp = GetObject(, "Word.Application")
                ' The attached instance was not started here, so Finally must leave it open.
                closeWordApp = False

            Catch ex As Exception

                'this should get us a new instance
                wordApp = New Microsoft.Office.Interop.Word.Application

                ' closeWordApp already holds True from its declaration, so a Word started by this
                ' call is quit in Finally whether or not ThisIsLastRec is set.
                If ThisIsLastRec Then
                    closeWordApp = True
                End If


            End Try

            'Make a new document based on the normal.dotm template
            wordDoc = wordApp.Documents.Add()

            'set first section page setup
            With wordDoc.PageSetup
                'margin top
                .TopMargin = wordApp.CentimetersToPoints(1.27)
                'margin bottom
                .BottomMargin = wordApp.CentimetersToPoints(1.27)
                'margin left
                .LeftMargin = wordApp.CentimetersToPoints(1.27)
                'margin right
                .RightMargin = wordApp.CentimetersToPoints(1.27)
            End With

            'Add header
            Dim hdr As Microsoft.Office.Interop.Word.Range
            ' The primary header of section 1 carries the right-aligned form label. The document
            ' has only one section, so the label shows on every page.
            hdr = wordDoc.Sections(1).Headers(WdHeaderFooterIndex.wdHeaderFooterPrimary).Range
            hdr.Text = "ΕΝΤΥΠΟ 2"
            hdr.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphRight
            hdr.Font.Size = 11
            hdr.Font.Bold = False

            'add a paragraph
            Dim wordPara As Microsoft.Office.Interop.Word.Paragraph
            ' Paragraphs.Add with no argument appends at the end of the document, so each block
            ' below lands after the one before it. Text and formatting are applied through the
            ' paragraph's range, and InsertParagraphAfter closes it off so that the next Add
            ' starts a new line.
            wordPara = wordDoc.Content.Paragraphs.Add
            Dim wordRange As Microsoft.Office.Interop.Word.Range
            wordRange = wordPara.Range

            wordRange.Text = "ΑΤΟΜΙΚΟ ΕΝΤΥΠΟ ΑΞΙΟΛΟΓΗΣΗΣ ΜΑΘΗΤΗ/MAΘΗΤΡΙΑΣ"
            wordRange.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphCenter
            wordRange.Font.Bold = False
            wordRange.Font.Size = 11
            wordRange.Font.Underline = WdUnderline.wdUnderlineSingle
            ' The first two title lines use zero space after so they stay together. The third uses
            ' 10 to separate the titles from the table.
            wordPara.Format.SpaceAfter = 0

            wordRange.InsertParagraphAfter()

            'add a paragraph
            wordPara = wordDoc.Content.Paragraphs.Add
            wordRange = wordPara.Range

            wordRange.Text = "ΕΙΔΙΚΗΣ ΑΓΩΓΗΣ ΚΑΙ ΕΚΠΑΙΔΕΥΣΗΣ ΜΕ ΑΠΟΦΑΣΗ ΕΕΕΑΕ ΠΟΥ"
            wordRange.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphCenter
            wordRange.Font.Bold = False
            wordRange.Font.Size = 11
            wordRange.Font.Underline = WdUnderline.wdUnderlineSingle
            wordPara.Format.SpaceAfter = 0

            wordRange.InsertParagraphAfter()

            'add a paragraph
            wordPara = wordDoc.Content.Paragraphs.Add
            wordRange = wordPara.Range

            wordRange.Text = "ΠΑΡΑΚΟΛΟΥΘΕΙ ΤΟ ΠΡΟΓΡΑΜΜΑ ΣΤΗΡΙΞΗΣ"
            wordRange.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphCenter
            wordRange.Font.Bold = False
            wordRange.Font.Size = 11
            wordRange.Font.Underline = WdUnderline.wdUnderlineSingle
            wordPara.Format.SpaceAfter = 10

            wordRange.InsertParagraphAfter()

            'add a paragraph
            wordPara = wordDoc.Content.Paragraphs.Add
            wordRange = wordPara.Range

            ' Adds an empty paragraph before the range that receives the table, which keeps the
            ' table from joining the title paragraphs.
            wordRange.InsertParagraphBefore()

            Dim wordTable As Microsoft.Office.Interop.Word.Table
            ' Starts as 6 rows by 3 columns. Merges and per-cell widths then give each row its own
            ' layout.
            wordTable = wordDoc.Tables.Add(wordRange, 6, 3)
            Dim wordRangeCell As Microsoft.Office.Interop.Word.Range

            ' Calculate widths from A4 page size, 18,46cm
            Dim CellWidth As Decimal = (1844 / 100)

            With wordTable
                ' Merge final cells in each row
                .Cell(1, 2).Merge(.Cell(1, 3))
                .Cell(2, 1).Merge(.Cell(2, 2))
                .Cell(3, 1).Merge(.Cell(3, 3))
                .Cell(5, 1).Merge(.Cell(5, 2))
                .Cell(6, 1).Merge(.Cell(6, 3))


                ' Each row sums to CellWidth. Row 1 is 5 + 13.44, row 2 is 12 + 6.44, row 4 is 6 +
                ' 9.5 + 2.94 and row 5 is 11.5 + 6.94. Rows 3 and 6 are single cells of 18.44 cm.
                .Cell(1, 1).Width = wordApp.CentimetersToPoints(5)
                .Cell(1, 2).Width = wordApp.CentimetersToPoints(CellWidth - 5)

                .Cell(2, 1).Width = wordApp.CentimetersToPoints(12)
                .Cell(2, 2).Width = wordApp.CentimetersToPoints(CellWidth - 12)

                .Cell(3, 1).Width = wordApp.CentimetersToPoints(CellWidth)

                .Cell(4, 1).Width = wordApp.CentimetersToPoints(6)
                .Cell(4, 2).Width = wordApp.CentimetersToPoints(9.5)
                .Cell(4, 3).Width = wordApp.CentimetersToPoints(CellWidth - 15.5)

                .Cell(5, 1).Width = wordApp.CentimetersToPoints(11.5)
                .Cell(5, 2).Width = wordApp.CentimetersToPoints(CellWidth - 11.5)

                .Cell(6, 1).Width = wordApp.CentimetersToPoints(CellWidth)
            End With

            'Set height and spasing of cell range
            For r As Integer = 1 To 6
                wordTable.Rows(r).Height = wordApp.CentimetersToPoints(0.71)
                For Each tableCell As Microsoft.Office.Interop.Word.Cell In wordTable.Rows(r).Cells
                    tableCell.Range.ParagraphFormat.SpaceAfter = 0
                Next
            Next

            With wordTable
                ' Set borders
                .Borders.InsideLineStyle = WdLineStyle.wdLineStyleNone
                .Borders.OutsideLineStyle = WdLineStyle.wdLineStyleSingle
                ' Set alignment
                .Range.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphLeft
                ' Set vertical alignment
                .Range.Cells.VerticalAlignment = WdCellVerticalAlignment.wdCellAlignVerticalCenter

                ' Each call passes a cell range, a label and the value for that field. Cell(1, 2)
                ' here is the merged cell made from columns 2 and 3 of row 1.
                wordRangeCell = .Cell(1, 1).Range
                addTextToWordTableCell(wordRangeCell, "Επαρχία: ", District)
                wordRangeCell = .Cell(1, 2).Range
                addTextToWordTableCell(wordRangeCell, "Συνδετικός/ή Λειτουργός: ", Syndetiki)

                wordRangeCell = .Cell(2, 1).Range
                addTextToWordTableCell(wordRangeCell, "Σχολείο: ", School_Name)

                wordRangeCell = .Cell(2, 2).Range
                addTextToWordTableCell(wordRangeCell, "Σχολική χρονιά: ", School_Year)
                ' The alignment is set after the call, so the school year sits at the right edge
                ' of row 2.
                wordRangeCell.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphRight

                wordRangeCell = .Cell(3, 1).Range
                addTextToWordTableCell(wordRangeCell, "Ονοματεπώνυμο μαθητή/μαθήτριας: ", Student_AM_LastName_FirstName)

                wordRangeCell = .Cell(4, 1).Range
                addTextToWordTableCell(wordRangeCell, "Τάξη/Τμήμα: ", sClass)

                wordRangeCell = .Cell(4, 2).Range
                addTextToWordTableCell(wordRangeCell, "Ημερομηνία: ", stDate)

                wordRangeCell = .Cell(4, 3).Range
                addTextToWordTableCell(wordRangeCell, "Τετράμηνο: ", Semester)

                wordRangeCell = .Cell(5, 1).Range
                addTextToWordTableCell(wordRangeCell, "Μάθημα: ", Subject)
                wordRangeCell = .Cell(5, 2).Range
                ' The programme field always gets this fixed text rather than a parameter.
                addTextToWordTableCell(wordRangeCell, "Πρόγραμμα: ", "Στήριξη")

                wordRangeCell = .Cell(6, 1).Range
                addTextToWordTableCell(wordRangeCell, "Ονοματεπώνυμο εκπαιδευτικού: ", Teacher_Name)
            End With

            'add a paragraph
            wordPara = wordDoc.Content.Paragraphs.Add
            ' An empty justified paragraph separates the details table from the first section
            ' heading.
            wordRange = wordPara.Range
            wordRange.Text = ""
            wordRange.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphJustify
            wordRange.Font.Bold = False
            wordRange.Font.Size = 11
            wordRange.Font.Underline = WdUnderline.wdUnderlineSingle
            wordPara.Format.SpaceAfter = 0
            wordRange.InsertParagraphAfter()

            'Create a new list template
            Dim greekListTemplate As ListTemplate = wordDoc.ListTemplates.Add(True, "GreekLetterList")
            'Change the formatting for the first level of the list template only
            With greekListTemplate.ListLevels(1)
                ' "%1." shows the level number followed by a dot. The number sits at 0.12 cm,
                ' while the text and its tab sit at 0.75 cm, which matches the left indent of the
                ' writing lines below.
                .NumberFormat = "%1."
                .TrailingCharacter = WdTrailingCharacter.wdTrailingTab
                .NumberStyle = WdListNumberStyle.wdListNumberStyleUppercaseGreek
                .NumberPosition = wordApp.CentimetersToPoints(0.12)
                .Alignment = WdListLevelAlignment.wdListLevelAlignLeft
                .TextPosition = wordApp.CentimetersToPoints(0.75)
                .TabPosition = wordApp.CentimetersToPoints(0.75)
                .ResetOnHigher = 0
                .StartAt = 1
                .LinkedStyle = ""
            End With

            'add a paragraph
            wordPara = wordDoc.Content.Paragraphs.Add
            wordRange = wordPara.Range
            ' The heading text is written first so that applying the template numbers this
            ' paragraph. Bold, size and underline then cover the heading only.
            wordRange.Text = "ΓΝΩΣΙΟΑΝΤΙΛΗΠΤΙΚΟΣ ΤΟΜΕΑΣ "

            wordRange.ListFormat.ApplyListTemplate(greekListTemplate)

            ' Bold on the list level's own font makes the Greek letter bold, separately from the
            ' text run.
            Dim firstListLevel As ListLevel = wordRange.ListFormat.ListTemplate.ListLevels(1)
            firstListLevel.Font.Bold = True

            wordRange.Font.Bold = 1
            wordRange.Font.Size = 11
            wordRange.Font.Underline = WdUnderline.wdUnderlineSingle
            ' Collapsing to the end turns wordRange into an empty point after the heading. The
            ' next Text assignment therefore adds the explanatory note instead of replacing the
            ' heading, and the note's plain, non-underlined font leaves the heading unchanged.
            wordRange.Collapse(WdCollapseDirection.wdCollapseEnd)
            wordRange.Text = "(π.χ. ιδιαίτερες ικανότητες, δεξιότητες που αποκτήθηκαν, συνεργασία, συμμετοχή, ενδιαφέρον, πρόοδος που σημειώθηκε, τομείς που χρήζουν βελτίωσης, ατομικοί στόχοι):"
            wordRange.Font.Bold = False
            wordRange.Font.Underline = WdUnderline.wdUnderlineNone
            wordRange.Collapse(WdCollapseDirection.wdCollapseEnd)

            ' Space after and the closing paragraph mark are applied to the whole paragraph,
            ' covering both the heading and the note.
            wordPara.Format.SpaceAfter = 10
            wordPara.Range.InsertParagraphAfter()

            ' Eight writing lines follow the first heading. Each one is a single tab reaching a
            ' right-aligned dot-leader stop at 18.46 cm, so it draws dots from the 0.75 cm indent
            ' to the right margin. RemoveNumbers stops the line from taking list numbering carried
            ' over from the heading.
            For r As Integer = 1 To 8

                'add a paragraph
                wordPara = wordDoc.Content.Paragraphs.Add
                wordRange = wordPara.Range
                wordRange.Text = vbTab
                wordRange.ListFormat.RemoveNumbers()
                wordRange.ParagraphFormat.LeftIndent = wordApp.CentimetersToPoints(0.75)
                wordRange.ParagraphFormat.TabStops.Add(wordApp.CentimetersToPoints(18.46), WdTabAlignment.wdAlignTabRight, WdTabLeader.wdTabLeaderDots)
                wordPara.Format.SpaceAfter = 10
                wordRange.InsertParagraphAfter()
            Next

            'add a paragraph
            wordPara = wordDoc.Content.Paragraphs.Add
            wordRange = wordPara.Range
            wordRange.Text = "ΚΙΝΗΤΙΚΟΣ – ΑΙΣΘΗΤΗΡΙΑΚΟΣ ΤΟΜΕΑΣ "

            ' The same template is applied to each heading, and ListLevelNumber 1 keeps the
            ' heading on the Greek-letter level.
            wordRange.ListFormat.ApplyListTemplate(greekListTemplate)

            wordRange.ListFormat.ListLevelNumber = 1
            wordRange.Font.Bold = 1
            wordRange.Font.Size = 11
            wordRange.Font.Underline = WdUnderline.wdUnderlineSingle
            wordRange.Collapse(WdCollapseDirection.wdCollapseEnd)
            wordRange.Text = "(π.χ. ιδιαίτερες ικανότητες, δεξιότητες που αποκτήθηκαν, πρόοδος που σημειώθηκε, τομείς που χρήζουν βελτίωσης, ατομικοί στόχοι):"
            wordRange.Font.Bold = False
            wordRange.Font.Underline = WdUnderline.wdUnderlineNone
            wordRange.Collapse(WdCollapseDirection.wdCollapseEnd)

            wordPara.Format.SpaceAfter = 10
            wordPara.Range.InsertParagraphAfter()

            ' Only three fixed lines follow the second heading; the While loop below adds the
            ' rest.
            For r As Integer = 1 To 3
                'add a paragraph
                wordPara = wordDoc.Content.Paragraphs.Add
                wordRange = wordPara.Range
                wordRange.Text = vbTab
                wordRange.ListFormat.RemoveNumbers()
                wordRange.ParagraphFormat.LeftIndent = wordApp.CentimetersToPoints(0.75)
                wordRange.ParagraphFormat.TabStops.Add(wordApp.CentimetersToPoints(18.46), WdTabAlignment.wdAlignTabRight, WdTabLeader.wdTabLeaderDots)
                wordPara.Format.SpaceAfter = 10
                wordRange.InsertParagraphAfter()
            Next

            ' Adds dotted lines after the second section while the document is under two pages, up
            ' to 20 lines. Pages are recounted after each one. For example, if page 2 is reached
            ' after the seventh added line, the loop stops with tblRows = 7. If one page still
            ' remains after 20 lines, the cap ends the loop.
            Dim iMaxTotalRows, tblRows As Integer
            Dim maxTotalRows As Integer = 20

            tblRows = 0

            iMaxTotalRows = wordDoc.ComputeStatistics(WdStatistic.wdStatisticPages)
            While (iMaxTotalRows < 2 And tblRows < maxTotalRows)

                'add a paragraph
                wordPara = wordDoc.Content.Paragraphs.Add
                wordRange = wordPara.Range
                wordRange.Text = vbTab
                wordRange.ListFormat.RemoveNumbers()
                wordRange.ParagraphFormat.LeftIndent = wordApp.CentimetersToPoints(0.75)
                wordRange.ParagraphFormat.TabStops.Add(wordApp.CentimetersToPoints(18.46), WdTabAlignment.wdAlignTabRight, WdTabLeader.wdTabLeaderDots)
                wordPara.Format.SpaceAfter = 10
                wordRange.InsertParagraphAfter()

                tblRows += 1
                iMaxTotalRows = wordDoc.ComputeStatistics(WdStatistic.wdStatisticPages)
            End While

            'add a paragraph
            wordPara = wordDoc.Content.Paragraphs.Add
            wordRange = wordPara.Range
            wordRange.Text = "ΣΥΝΑΙΣΘΗΜΑΤΙΚΟΣ – ΚΟΙΝΩΝΙΚΟΣ ΤΟΜΕΑΣ "

            wordRange.ListFormat.ApplyListTemplate(greekListTemplate)

            wordRange.ListFormat.ListLevelNumber = 1
            wordRange.Font.Bold = 1
            wordRange.Font.Size = 11
            wordRange.Font.Underline = WdUnderline.wdUnderlineSingle
            wordRange.Collapse(WdCollapseDirection.wdCollapseEnd)
            wordRange.Text = "(π.χ. αυτοεικόνα, κοινωνικές δεξιότητες/ δεξιότητες επικοινωνίας, τομείς που χρήζουν βελτίωσης, ατομικοί στόχοι):"
            wordRange.Font.Bold = False
            wordRange.Font.Underline = WdUnderline.wdUnderlineNone
            wordRange.Collapse(WdCollapseDirection.wdCollapseEnd)

            wordPara.Format.SpaceAfter = 10
            wordPara.Range.InsertParagraphAfter()

            ' Seven fixed writing lines follow the third heading.
            For r As Integer = 1 To 7

                'add a paragraph
                wordPara = wordDoc.Content.Paragraphs.Add
                wordRange = wordPara.Range
                wordRange.Text = vbTab
                wordRange.ListFormat.RemoveNumbers()
                wordRange.ParagraphFormat.LeftIndent = wordApp.CentimetersToPoints(0.75)
                wordRange.ParagraphFormat.TabStops.Add(wordApp.CentimetersToPoints(18.46), WdTabAlignment.wdAlignTabRight, WdTabLeader.wdTabLeaderDots)
                wordPara.Format.SpaceAfter = 10
                wordRange.InsertParagraphAfter()
            Next

            'add a paragraph
            wordPara = wordDoc.Content.Paragraphs.Add
            wordRange = wordPara.Range

            wordRange.Text = "ΑΥΤΟΜΕΡΙΜΝΑ "

            wordRange.ListFormat.ApplyListTemplate(greekListTemplate)

            wordRange.ListFormat.ListLevelNumber = 1
            wordRange.Font.Bold = 1
            wordRange.Font.Size = 11
            wordRange.Font.Underline = WdUnderline.wdUnderlineSingle
            wordRange.Collapse(WdCollapseDirection.wdCollapseEnd)
            ' This section's note is shorter, but it is built the same way: heading, collapse,
            ' then plain note text.
            wordRange.Text = "(συμπληρώνεται όπου κρίνεται αναγκαίο):"
            wordRange.Font.Bold = False
            wordRange.Font.Underline = WdUnderline.wdUnderlineNone
            wordRange.Collapse(WdCollapseDirection.wdCollapseEnd)

            wordPara.Format.SpaceAfter = 10
            wordPara.Range.InsertParagraphAfter()

            ' Five writing lines follow the self-care heading.
            For r As Integer = 1 To 5
                'add a paragraph
                wordPara = wordDoc.Content.Paragraphs.Add
                wordRange = wordPara.Range
                wordRange.Text = vbTab
                wordRange.ListFormat.RemoveNumbers()
                wordRange.ParagraphFormat.LeftIndent = wordApp.CentimetersToPoints(0.75)
                wordRange.ParagraphFormat.TabStops.Add(wordApp.CentimetersToPoints(18.46), WdTabAlignment.wdAlignTabRight, WdTabLeader.wdTabLeaderDots)
                wordPara.Format.SpaceAfter = 10
                wordRange.InsertParagraphAfter()
            Next

            'add a paragraph
            wordPara = wordDoc.Content.Paragraphs.Add
            wordRange = wordPara.Range

            ' The remarks heading has no trailing note, so no collapse is needed and the whole
            ' line stays bold and underlined.
            wordRange.Text = "ΠΑΡΑΤΗΡΗΣΕΙΣ – ΕΙΣΗΓΗΣΕΙΣ:"

            wordRange.ListFormat.ApplyListTemplate(greekListTemplate)

            wordRange.ListFormat.ListLevelNumber = 1
            wordRange.Font.Bold = 1
            wordRange.Font.Size = 11
            wordRange.Font.Underline = WdUnderline.wdUnderlineSingle
            wordPara.Format.SpaceAfter = 10
            wordPara.Range.InsertParagraphAfter()


            ' Six writing lines follow the remarks heading.
            For r As Integer = 1 To 6
                'add a paragraph
                wordPara = wordDoc.Content.Paragraphs.Add
                wordRange = wordPara.Range
                wordRange.Text = vbTab
                wordRange.ListFormat.RemoveNumbers()
                wordRange.ParagraphFormat.LeftIndent = wordApp.CentimetersToPoints(0.75)
                wordRange.ParagraphFormat.TabStops.Add(wordApp.CentimetersToPoints(18.46), WdTabAlignment.wdAlignTabRight, WdTabLeader.wdTabLeaderDots)
                wordPara.Format.SpaceAfter = 10
                wordRange.InsertParagraphAfter()
            Next

            ' Six empty spacer paragraphs sit before the signature table. After each one, the
            ' document's current paragraph count is stored in dynamicRows, giving six ascending
            ' indexes that the trim loop near the end deletes from.
            Dim dynamicRows As New List(Of Integer)
            For r As Integer = 1 To 6
                'add a paragraph
                wordPara = wordDoc.Content.Paragraphs.Add
                wordRange = wordPara.Range
                wordRange.Text = ""
                wordRange.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphJustify
                wordRange.Font.Bold = False
                wordRange.Font.Size = 11
                wordRange.Font.Underline = WdUnderline.wdUnderlineSingle
                wordPara.Format.SpaceAfter = 0
                wordRange.InsertParagraphAfter()

                dynamicRows.Add(wordDoc.Paragraphs.Count)

            Next

            'add a paragraph
            wordPara = wordDoc.Content.Paragraphs.Add
            wordRange = wordPara.Range

            wordRange.InsertParagraphBefore()

            ' A borderless 4x3 signature table. Row 1 holds the captions, row 2 leaves 1.6 cm for
            ' signing and stamping, row 3 draws the signature lines, and row 4 holds the names
            ' under them. The columns total 7 + 4.44 + 7 = 18.44 cm, matching CellWidth.
            wordTable = wordDoc.Tables.Add(wordRange, 4, 3)
            CellWidth = (1844 / 100)

            With wordTable

                .Columns(1).Width = wordApp.CentimetersToPoints(7)
                .Columns(2).Width = wordApp.CentimetersToPoints(4.44)
                .Columns(3).Width = wordApp.CentimetersToPoints(7)

                .Rows(1).Height = wordApp.CentimetersToPoints(0.8)
                .Rows(2).Height = wordApp.CentimetersToPoints(1.6)

                .Rows(3).Height = wordApp.CentimetersToPoints(0.15)
                .Rows(4).Height = wordApp.CentimetersToPoints(0.7)


                ' Set borders
                .Borders.InsideLineStyle = WdLineStyle.wdLineStyleNone
                .Borders.OutsideLineStyle = WdLineStyle.wdLineStyleNone
                ' Set alignment
                .Range.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphLeft
                ' Set vertical alignment
                .Range.Cells.VerticalAlignment = WdCellVerticalAlignment.wdCellAlignVerticalCenter

                wordRangeCell = .Cell(1, 1).Range
                wordRangeCell.Text = "Υπογραφή"
                wordRangeCell.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphLeft

                wordRangeCell = .Cell(1, 2).Range
                wordRangeCell.Text = "Σφραγίδα σχολείου"
                wordRangeCell.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphCenter

                wordRangeCell = .Cell(1, 3).Range
                wordRangeCell.Text = "Υπογραφή"
                wordRangeCell.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphRight


                wordRangeCell = .Cell(3, 1).Range
                ' Font size 1 keeps the empty cell's paragraph mark from making the 0.15 cm row
                ' taller. The top border on this cell and on cell (3, 3) draws the two signature
                ' lines, and the middle column under the stamp gets none.
                wordRangeCell.Font.Size = 1
                With wordRangeCell.Borders(WdBorderType.wdBorderTop)
                    .LineStyle = WdLineStyle.wdLineStyleSingle
                    .LineWidth = WdLineWidth.wdLineWidth050pt
                    .Color = WdColor.wdColorBlack
                End With

                wordRangeCell = .Cell(3, 2).Range
                wordRangeCell.Font.Size = 1

                wordRangeCell = .Cell(3, 3).Range
                wordRangeCell.Font.Size = 1
                With wordRangeCell.Borders(WdBorderType.wdBorderTop)
                    .LineStyle = WdLineStyle.wdLineStyleSingle
                    .LineWidth = WdLineWidth.wdLineWidth050pt
                    .Color = WdColor.wdColorBlack
                End With

                wordRangeCell = .Cell(4, 1).Range
                wordRangeCell.Text = "Διδάσκων/Διδάσκουσα"
                wordRangeCell.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphLeft
                wordRangeCell = .Cell(4, 3).Range
                ' The Principal value goes under the right-hand line, opposite the teacher role
                ' caption on the left; Cell(4, 2) stays empty.
                wordRangeCell.Text = Principal
                wordRangeCell.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphRight

            End With

            ' Deletes spacer paragraphs while the document is over two pages, recounting pages
            ' after each deletion. The limit is dynamicRows.Count - 1 = 5, so indexes are taken
            ' from Item(5) down to Item(1) and Item(0) is not reached. Deleting the highest index
            ' first keeps the lower recorded indexes pointing at the same paragraphs.
            Dim maxTotalParagraphs As Integer
            Dim paraRun, iMaxTotalParagraphs, paraCount As Integer
            maxTotalParagraphs = dynamicRows.Count - 1
            paraCount = 0

            iMaxTotalParagraphs = wordDoc.ComputeStatistics(WdStatistic.wdStatisticPages)
            While (iMaxTotalParagraphs > 2 And paraCount < maxTotalParagraphs)

                paraRun = dynamicRows.Item(maxTotalParagraphs - paraCount)

                ' An index beyond the current paragraph count is skipped rather than passed to
                ' Paragraphs. That pass still counts toward the limit.
                If paraRun <= wordDoc.Paragraphs.Count Then
                    wordDoc.Paragraphs(paraRun).Range.Delete()
                End If

                paraCount += 1

                iMaxTotalParagraphs = wordDoc.ComputeStatistics(WdStatistic.wdStatisticPages)
            End While

            ' Saving happens only on success. If anything earlier fails, execution jumps to the
            ' Catch and no file is written.
            wordDoc.SaveAs2(savePath)

        Catch ex As Exception
            ' Errors are written to the console and shown to the user, since the file may not be
            ' saved.
            Console.WriteLine("An error occurred: " & ex.Message)
            ' After the message the Sub returns normally, so the caller receives no exception and
            ' must not assume the file exists.
            MsgBox("Σφάλμα κατά τη δημιουργία του εγγράφου:" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Σφάλμα")
        Finally

            ' Close(False) closes without a save prompt. After a successful SaveAs2 nothing is
            ' lost, and after a failure the partly built document is discarded.
            If Not wordDoc Is Nothing Then
                wordDoc.Close(False)
                wordDoc = Nothing
            End If

            ' Word is quit only when this call started it, followed by a half-second pause before
            ' returning so the instance can finish shutting down before a later call runs
            ' GetObject again.
            If closeWordApp Then
                If Not wordApp Is Nothing Then
                    wordApp.Quit()
                    wordApp = Nothing
                End If
                Thread.Sleep(500)
            End If

        End Try

    End Sub

End Class
