' Builds a landscape Word report that lists special-needs students and saves it to disk, using
' Word automation. The method reads the school name and year from Settings_, attaches to a running
' Word or starts a new one, and writes those two values into the page header. It then picks a SQL
' query and a title from whichever category tab is visible. Unless CurrPage is 0, it adds a
' centred title and two bordered legend tables that explain the accommodation numbers and problem
' codes. It then fills one table with a header row and one row per record from RunSqlAccessR, adds
' a page-number footer and saves to savePath; the document is then closed, and Word is quit only
' if this call started it.
Imports System.Drawing.Printing
Imports System.Data.OleDb

Imports Word = Microsoft.Office.Interop.Word
Partial Public Class frmStudentSpecialNeeds
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The method returns nothing, and savePath goes straight to SaveAs2. If no settings row
    ''' exists, the method shows a message and exits before any Word object is created, so no
    ''' document is produced.
    ''' </summary>
    Private Sub fillWordDocument_KatalogosMathitonEidikisAgogis(savePath As String)
        Dim SchoolNameText As String = "" 'Όνομα Σχολείου
        Dim SchoolYearText As String = "" 'Σχολική Χρονιά
        Dim HeaderTitle As String = ""

        ' Only the first settings row is read, for its SchoolName and SchoolYear. Any further rows
        ' are ignored.
        Dim SchoolInfoQuery = From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

        ' An empty settings table ends the method here, so the missing-settings case never reaches
        ' the Try block or its Finally cleanup.
        If SchoolInfoQuery.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." + vbNewLine + "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        Else
            SchoolNameText = SchoolInfoQuery(0).SchoolName
            SchoolYearText = SchoolInfoQuery(0).SchoolYear
        End If

        Dim WordApp As Word.Application = Nothing
        Dim WordDoc As Word.Document = Nothing
        Dim WordTable As Word.Table = Nothing
        Dim WordCell As Word.Range = Nothing
        Dim WordParagraph As Word.Paragraph = Nothing
        Dim WordRange As Word.Range = Nothing
        ' This flag tells the Finally block whether this call owns the Word process. It becomes
        ' False only when GetObject attaches to an existing Word, so a Word session the user
        ' already had open is never quit.
        Dim WordAppIsNew As Boolean = True
        Try
            Try
                'Get the running instance of Word.
                WordApp = GetObject(, "Word.Application")
                ' Reached only if GetObject succeeded. Any failure in the two lines above jumps to
                ' the inner Catch, which starts a fresh Word and sets the flag back to True.
                WordAppIsNew = False

                'Add a new document.
                WordDoc = WordApp.Documents.Add()

            Catch ex As Exception
                'If Word is not already opened,  a new instance of Word is created.
                'Start Word and create a new document.
                WordApp = New Word.Application
                WordAppIsNew = True

                'Add a new document.
                WordDoc = WordApp.Documents.Add()
            End Try

            ' Margins are 1.27 cm on every side, converted to points by Word itself, and the
            ' orientation is landscape. This page width is what the default column widths are
            ' later measured from.
            With WordDoc.PageSetup
                ' Set the page margins.
                .TopMargin = WordApp.CentimetersToPoints(1.27)
                .BottomMargin = WordApp.CentimetersToPoints(1.27)
                .LeftMargin = WordApp.CentimetersToPoints(1.27)
                .RightMargin = WordApp.CentimetersToPoints(1.27)

                'Orientation
                .Orientation = Word.WdOrientation.wdOrientLandscape
            End With
            '
            '------------------ **HEADER OF DOCUMENT: School Info----------------------
            '
            WordRange = WordDoc.Sections.Item(1).Headers(Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range
            ' The header of section 1 gets a one-row, two-column table: the school name aligned
            ' left and the school year aligned right. This header repeats on every page of the
            ' document.
            WordRange.Font.Size = 11
            WordRange.Font.Bold = False
            WordTable = WordDoc.Tables.Add(Range:=WordRange, NumRows:=1, NumColumns:=2)
            WordCell = WordTable.Cell(Row:=1, Column:=1).Range
            WordCell.Text = SchoolNameText
            WordCell.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
            WordCell = WordTable.Cell(Row:=1, Column:=2).Range
            WordCell.Text = "Σχολική Χρονιά: " & SchoolYearText
            WordCell.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphRight
            '---------------------------------------------Create WHERE clausule----------------------------------------------
            Dim q As String = ""
            ' dgv starts as whatever VisibleDgv returns. Each visible tab below then overwrites
            ' it, so when several of these tabs report Visible, the last one checked wins.
            Dim dgv = VisibleDgv()
            Dim WhereClauseCategory As String = "" 'Special Need Category
            'Based on the Tabs find which datagrid is Visible in order to Create SQL Query On its Control basis

            If tpAkohs.Visible Then 'Akohs
            End If
            If tpAtomiki.Visible Then 'Atomiki Stirixi
                dgv = dgvAtomiki
            End If
            If tpKatoikon.Visible Then 'Κατ Οίκον
                dgv = dgvKatoikon
            End If
            If tpMetagrafeis.Visible Then 'Μεταγραφείς
                dgv = dgvMetagrafeis
            End If
            If tpMonoApallagesDieykplinseis.Visible Then 'Μόνο Απαλλαγές/Διευκολύνσεις
                dgv = dgvMonoApallagesDiefkolinseis
            End If
            If tpOmadiki.Visible Then 'Ομαδική
                dgv = dgvOmadiki
            End If
            If tpOrasis.Visible Then 'Όρασης
                dgv = dgvOrasis
            End If
            If tpMyStudents.Visible Then 'Οι μαθητές μου
                dgv = dgvMyStudents
            End If
            If tpOtherCategory.Visible Then 'Άλλη με Απαλλαγές/Διευκολύνσεις
                dgv = dgvOtherCategory
            End If
            ' The first Select sets the title for every known grid. It builds the full query only
            ' for the overall grid and the per-teacher grid; the category grids only set
            ' WhereClauseCategory here, and the second Select builds their query.
            Select Case dgv.Name
                Case dgvSpecialNeedsStudents.Name
                    q = "SELECT * FROM tblSpecialNeedsStudents JOIN Students ON tblSpecialNeedsStudents.AM=Students.AM ORDER BY Class, LastName, FirstName"
                    HeaderTitle = "Συγκεντρωτικός κατάλογος μαθητών Ειδικής Αγωγής"
                ' In the per-teacher query, SetA pairs each student with their class (when not
                ' empty) and with each of their StudentChoices groups. A student is kept if any of
                ' those groups appears as a TmSynd of this teacher in TimeTable; DISTINCT then
                ' removes the duplicates that several matching groups produce. Single quotes in
                ' the teacher name are doubled so the name stays inside its SQL string literal.
                Case dgvSpecialNeedsStudents_perTeacher.Name, dgvMyStudents.Name
                    q = "SELECT  DISTINCT Students.StudentID,Students.AM,Students.LastName,Students.FirstName,Students.Guardian,Students.Class,Students.OMP,[tblSpecialNeedsStudentsID],[Sex],[ID_No],[Ar_Fak],[problems],[diefkolynseis],[apallages],[category],[magnify],[stirixi],[homeSubjects],[comments] FROM (SELECT  DISTINCT Students.StudentID,Students.AM,Students.LastName,Students.FirstName,Students.Guardian,Students.Class,Students.OMP,[tblSpecialNeedsStudentsID],[Sex],[ID_No],[Ar_Fak],[problems],[diefkolynseis],[apallages],[category],[magnify],[stirixi],[homeSubjects],[comments] FROM Students 
    JOIN
    (SELECT StudentID, Class FROM Students WHERE Class<>'' UNION SELECT StudentID, Choice FROM StudentChoices) AS SetA ON Students.StudentID=SetA.StudentID
    JOIN tblSpecialNeedsStudents ON CAST(RIGHT(Students.AM, " & AM_Length & ") AS BIGINT)=tblSpecialNeedsStudents.AM
    WHERE SetA.Class IN (SELECT DISTINCT TmSynd FROM TimeTable WHERE TmSynd<>'' AND TmSynd<>'---' AND TeacherName ='" & Replace(TeacherName_ForPrinting, "'", "''") & "')
    ) AS SetB JOIN Students ON CAST(RIGHT(SetB.AM, " & AM_Length & ") AS BIGINT)=Students.AM
      ORDER BY Class, LastName, FirstName"
                    HeaderTitle = "Μαθητές Ειδικής Αγωγής (" & TeacherName_ForPrinting & ")"

                Case dgvAkohs.Name 'Ακοής
                    WhereClauseCategory = "ΑΚ"
                    HeaderTitle = "Μαθητές Ειδικής Αγωγής (Ακοής)"
                Case dgvAtomiki.Name 'Ατομική στήριξη
                    WhereClauseCategory = "ΑΤ"
                    HeaderTitle = "Μαθητές Ειδικής Αγωγής (Ατομική Στήριξη)"
                Case dgvKatoikon.Name '"ΚΟ"
                    WhereClauseCategory = "ΚΟ"
                    HeaderTitle = "Μαθητές Ειδικής Αγωγής (Κατ Οίκον)"
                Case dgvMetagrafeis.Name '"ΜΕ"
                    WhereClauseCategory = "ΜΕ"
                    HeaderTitle = "Μαθητές Ειδικής Αγωγής (Μεταγραφέας)"
                Case dgvMonoApallagesDiefkolinseis.Name '"ΑΔ"
                    WhereClauseCategory = "ΑΔ"
                    HeaderTitle = "Μαθητές Ειδικής Αγωγής (Μόνο Απαλλαγές/Διευκολύνσεις)"
                Case dgvOmadiki.Name '"ΟΜ"
                    WhereClauseCategory = "ΟΜ"
                    HeaderTitle = "Μαθητές Ειδικής Αγωγής (Ομαδική)"
                Case dgvOrasis.Name '"ΟΡ"
                    WhereClauseCategory = "ΟΡ"
                    HeaderTitle = "Μαθητές Ειδικής Αγωγής (Όρασης)"
                Case dgvOtherCategory.Name '"ΑΛ"
                    WhereClauseCategory = "ΑΛ"
                    HeaderTitle = "Μαθητές ΕΚΤΟΣ Ειδικής Αγωγής με Διευκολύνσεις"
                Case Else
            End Select

            ' All eight category grids share one query; only the category code changes. Matching
            ' uses LIKE '%code%', so a category field that holds several codes, for example "ΑΤ,
            ' ΚΟ", appears under both the ΑΤ and the ΚΟ tabs.
            Select Case dgv.Name
                Case dgvAkohs.Name, dgvAtomiki.Name, dgvKatoikon.Name, dgvMetagrafeis.Name, dgvMonoApallagesDiefkolinseis.Name, dgvOmadiki.Name, dgvOrasis.Name, dgvOtherCategory.Name
                    q = "SELECT  DISTINCT Students.StudentID,Students.AM,Students.LastName,Students.FirstName,Students.Guardian,Students.Class,Students.OMP,[tblSpecialNeedsStudentsID],[Sex],[ID_No],[Ar_Fak],[problems],[diefkolynseis],[apallages],[category],[magnify],[stirixi],[homeSubjects],[comments] FROM
    (
    SELECT  DISTINCT Students.StudentID,Students.AM,Students.LastName,Students.FirstName,Students.Guardian,Students.Class,Students.OMP,[tblSpecialNeedsStudentsID],[Sex],[ID_No],[Ar_Fak],[problems],[diefkolynseis],[apallages],[category],[magnify],[stirixi],[homeSubjects],[comments] FROM Students 
    JOIN
    (SELECT StudentID, Class FROM Students WHERE Class<>'' UNION SELECT StudentID, Choice FROM StudentChoices) AS SetA ON Students.StudentID=SetA.StudentID
    JOIN tblSpecialNeedsStudents ON CAST(RIGHT(Students.AM, " & AM_Length & ") AS BIGINT)=tblSpecialNeedsStudents.AM
    WHERE category like '%" & WhereClauseCategory & "%'
    ) AS SetB JOIN Students ON CAST(RIGHT(SetB.AM, " & AM_Length & ") AS BIGINT)=Students.AM
      ORDER BY Class, LastName, FirstName"
            End Select
            '--------------------------------DECLARATION--------------------------------------
            Dim row As DataRow
            ' Every later step reads its rows and columns from this table. The data loop below
            ' assumes the result has columns named apallages, OMP, magnify and category, because
            ' it reads them by name.
            Dim dt As DataTable = RunSqlAccessR(q, -10, 0)
            '----------------------------------END DECLARATION----------------------------------

            '-------------------------------**DOCUMENT TITLE
            '
            If CurrPage <> 0 Then 'If page=0 then we want to print our All Data Datagrid. In this case we have complex query in FROM Clause which doesn't imply that we can just choose English alphabet fields and print English
                ' The title and both legends are built only when CurrPage is not 0. On page 0 the
                ' data table follows the page header directly.
                WordParagraph = WordDoc.Content.Paragraphs.Add(System.Reflection.Missing.Value)
                WordRange = WordParagraph.Range
                WordRange.Text = HeaderTitle
                WordRange.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
                WordRange.Font.Bold = 1
                WordRange.Font.Size = 11
                WordRange.Font.Underline = Word.WdUnderline.wdUnderlineSingle
                WordParagraph.Format.SpaceAfter = 10
                WordRange.InsertParagraphAfter()
                WordParagraph = Nothing
                WordRange = Nothing
                '

                ' -------**DOCUMENT BODY
                'DIEUKOLYNSEIS
                If TabPage2.Visible Then 'Akohs
                End If
                ' vbNewLine splits the accommodation legend into four lines inside its cell. The
                ' item numbers written here must match the patterns in params below, because each
                ' pattern is looked up in this text.
                Dim DieykolinseisPrintValise As String = "ΔΙΕΥΚΟΛΥΝΣΕΙΣ: 1. Εισήγηση για έμφαση στην προφορική επίδοση των τετραμήνων,  2. Επιείκεια στα συντακτικά και ορθογραφικά λάθη, 3. Πρόσθετος χρόνος εξέτασης, " & vbNewLine & "4. Απλοποίηση του εξεταστικού δοκιμίου  προφορικά , 5.Συνοδός, 6. Χρήση Υπολογιστικής Μηχανής στα Διαγωνίσματα και τις εξετάσεις, " & vbNewLine & "7. Μεταγραφέας , 8. Εναλλακτικός Τρόπος Αξιολόγησης Αρχαία, 9. Εναλλακτικός Τρόπος Αξιολόγησης Αγγλικά, 10. Εναλλακτικός Τρόπος Αξιολόγησης , " & vbNewLine & "11. Σ.Ε.Α.,  12. Μέντορας, 13. Ευέλικτο ωράριο, 14.Περίοδοι Ανάπαυσης, 15.Χρήση Η/Υ, 16. Μεγένθυνση Γραμμάτων"

                WordParagraph = WordDoc.Content.Paragraphs.Add(System.Reflection.Missing.Value)
                WordRange = WordParagraph.Range
                WordRange.InsertParagraphBefore()

                ' The legend is a one-cell table with a single outside border, placed on the
                ' paragraph just added at the end of the document.
                WordTable = WordDoc.Tables.Add(Range:=WordRange, NumRows:=1, NumColumns:=1)
                WordTable.Borders.OutsideLineStyle = Word.WdLineStyle.wdLineStyleSingle

                WordCell = WordTable.Cell(Row:=1, Column:=1).Range
                WordCell.Text = DieykolinseisPrintValise
                WordCell.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
                WordCell.Font.Size = 10

                'Bold the numbering of each item
                Dim params As String() = {"ΔΙΕΥΚΟΛΥΝΣΕΙΣ: 1", "2.", "3.", "4.", "5.", "6.", "7.", "8.", "9.", "10.", "11.", "12.", "13.", "14.", "15.", "16."} 'This string will be searched inside the WordCell text
                ' pos and end_pos keep the cell's full range so it can be restored after each
                ' match. Without the restore, the next IndexOf would search only the previously
                ' bolded piece, and its offsets would be measured from the wrong start.
                Dim pos As Integer = WordCell.Start 'this variable stores the first character Position of our text
                Dim end_pos As Integer = WordCell.End 'this variable stores the last character Position of our text
                Dim match_start As Integer = 0 'this variable will point to the start position of the string to be searched
                Dim match_end As Integer = 0  'this variable will point to the end position of the string to be searched
                For Each pattern As String In params
                    ' IndexOf returns the first occurrence, counted from the start of the cell
                    ' text, and adding pos turns it into a document position. For example,
                    ' "ΔΙΕΥΚΟΛΥΝΣΕΙΣ: 1" is found at index 0, so characters pos to pos+16 are
                    ' bolded. "2." is found at "2. Επιείκεια" before "12.", because that item
                    ' comes first in the text. Each pattern must occur in the text for the offset
                    ' to land on it.
                    match_start = pos + WordCell.Text.IndexOf(pattern)
                    match_end = match_start + pattern.Length
                    WordCell.Start = match_start
                    WordCell.End = match_end
                    WordCell.Font.Bold = 1
                    WordCell.Start = pos
                    WordCell.End = end_pos
                Next

                WordCell.ParagraphFormat.SpaceAfter = 0
                '------------------------------------------------------------------------
                WordParagraph = WordDoc.Content.Paragraphs.Add()
                ' A single space set in 2-point type, with no space after, makes an almost
                ' invisible gap line between the two legend tables.
                WordRange = WordParagraph.Range
                WordRange.Text = " "
                WordRange.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphJustify
                WordRange.Font.Bold = False
                WordRange.Font.Size = 2
                WordParagraph.Format.SpaceAfter = 0
                WordRange.InsertParagraphAfter()

                'ΠΡΟΒΛΗΜΑ
                Dim PrintValuesProvlhma As String = "ΠΡΟΒΛΗΜΑ: (OΡΑ) Όρασης, (ΑΚΟ) Ακοής,  (ΣNΤ) Σύνδρομο Ντάουν, (ΑΣΥ) Άλλα Σύνδρομα,  (ΕΠΑ) Εγκεφαλική Παράλυση, (ΓΜΔ) Γενικές Μαθησιακές Δυσκολίες, (ΕΜΔ) Ειδικές Μαθησιακές Δυσκολίες, (ΣΑΝ) Σωματική Aναπηρία,  (ΝΥΣ) Νοητική Υστέρηση,  (ΑΥΤ) Αυτισμός/Αυτιστικά Χρακτηριστικά, (ΣΥΝ) Συναισθηματικά Προβλήματα, (ΠΥΓ) Προβλήματα Υγείας, (ΔΕΠ/Υ) Διαταραχή Ελλειμματικής Προσοχής/ Υπερκινητικότητα, (ΣΥΜ) Προβλήματα Συμπεριφοράς"


                WordParagraph = WordDoc.Content.Paragraphs.Add(System.Reflection.Missing.Value)
                WordRange = WordParagraph.Range
                WordRange.InsertParagraphBefore()

                ' The problem-code legend is built the same way as the accommodation legend: a
                ' one-cell bordered table with centred 10-point text.
                WordTable = WordDoc.Tables.Add(Range:=WordRange, NumRows:=1, NumColumns:=1)
                WordTable.Borders.OutsideLineStyle = Word.WdLineStyle.wdLineStyleSingle

                WordCell = WordTable.Cell(Row:=1, Column:=1).Range
                WordCell.Text = PrintValuesProvlhma
                WordCell.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
                WordCell.Font.Size = 10

                'Bold the code of each problem
                Dim parmslist As String() = {"ΠΡΟΒΛΗΜΑ: (OΡΑ)", "(ΑΚΟ)", "(ΣNΤ)", "(ΑΣΥ)", "(ΕΠΑ)", "(ΓΜΔ)", "(ΕΜΔ)", "(ΣΑΝ)", "(ΝΥΣ)", "(ΑΥΤ)", "(ΣΥΝ)", "(ΠΥΓ)", "(ΔΕΠ/Υ)", "(ΣΥΜ)"} 'This string will be searched inside the WordCell text
                Dim first_pos As Integer = WordCell.Start 'this variable stores the first character Position of our text
                Dim last_pos As Integer = WordCell.End 'this variable stores the last character Position of our text
                Dim star_pos As Integer = 0 'this variable will point to the start position of the string to be searched
                Dim end_pos2 As Integer = 0  'this variable will point to the end position of the string to be searched
                For Each pattern As String In parmslist
                    ' This uses the same find-bold-restore scheme as the accommodation loop, with
                    ' first_pos and last_pos as the saved cell bounds. Because the first pattern
                    ' also contains the "ΠΡΟΒΛΗΜΑ:" label, the label is bolded together with the
                    ' first code.
                    star_pos = first_pos + WordCell.Text.IndexOf(pattern)
                    end_pos2 = star_pos + pattern.Length
                    WordCell.Start = star_pos
                    WordCell.End = end_pos2
                    WordCell.Font.Bold = 1
                    WordCell.Start = first_pos
                    WordCell.End = last_pos
                Next

                ' An empty, underlined 10-point paragraph closes the legend block before the data
                ' table is added.
                WordParagraph = WordDoc.Content.Paragraphs.Add()
                WordRange = WordParagraph.Range
                WordRange.Text = ""
                WordRange.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphJustify
                WordRange.Font.Bold = False
                WordRange.Font.Size = 10
                WordRange.Font.Underline = Word.WdUnderline.wdUnderlineSingle
                WordParagraph.Format.SpaceAfter = 0
                WordRange.InsertParagraphAfter()
            End If
            '------------------------------------------------------------------------------End of Document Extra Titles-----------------------------------------------------------------
            '
            '----------------------------------------------------------DOCUMENT BODY: Main Columns And Column Names----------------------------------------------------
            CurrRecord = 0
            ' CurrRecord counts rows from 1. Row 1 of the Word table holds the column titles, so
            ' data row n is written to table row n+1. If dt has no rows, no data table is created
            ' at all.
            For Each row In dt.Rows
                CurrRecord += 1
                'HERE I keep ONLY the columns to print -in THIS order-
                Dim columnsToPrintInThisOrder As String() = {"AM", "LastName", "FirstName", "Class", "diefkolynseis", "problems", "apallages"}
                Dim columsGreekTitles As String() = {"Α/Α", "ΑΜ", "Επώνυμο", "Όνομα", "Τμήμα", "Διευκολύνσεις", "Προβλήματα", "Απαλλαγές"}
                Dim apallages As String() = row("apallages").ToString.Split(New String() {", "}, StringSplitOptions.None)

                '-----------------------------------------------------------------TABLE HEADER------------------------------------------------------
                If CurrRecord = 1 Then
                    WordParagraph = WordDoc.Content.Paragraphs.Add(System.Reflection.Missing.Value)
                    WordRange = WordParagraph.Range
                    WordRange.InsertParagraphBefore()


                    ' The whole table is created once, on the first record, with dt.Rows.Count + 1
                    ' rows. Later iterations only fill cells and never add rows.
                    WordTable = WordDoc.Tables.Add(Range:=WordRange, NumRows:=dt.Rows.Count + 1, NumColumns:=columsGreekTitles.Length)
                    WordTable.Borders.OutsideLineStyle = Word.WdLineStyle.wdLineStyleSingle
                    ' TotalW2 adds up the widths Word gave the eight columns when it split the
                    ' available width. This sum is the overall table width that the fixed column
                    ' widths below must fit into.
                    Dim TotalW2 As Decimal = 0
                    For Each col As Word.Column In WordTable.Columns
                        Dim V As Single = col.Width
                        TotalW2 += V
                    Next col
                    Dim TotalW As Decimal = 0
                    ' Columns 1 to 7 get fixed widths totalling 21.7 cm (1 + 1.75 + 4.5 + 4.5 + 3
                    ' + 3.75 + 3.2). Column 8, Απαλλαγές, takes the remainder TotalW2 − TotalW, so
                    ' the table keeps its original overall width.
                    For i As Integer = 1 To columsGreekTitles.Length
                        Select Case i
                            Case 1 'Α/Α
                                WordTable.Columns(i).Width = (WordApp.CentimetersToPoints(1.0F))
                                TotalW += WordTable.Columns(i).Width
                            Case 2 'ΑΜ
                                WordTable.Columns(i).Width = (WordApp.CentimetersToPoints(1.75F))
                                TotalW += WordTable.Columns(i).Width
                            Case 3 'Επώνυμο
                                WordTable.Columns(i).Width = (WordApp.CentimetersToPoints(4.5F))
                                TotalW += WordTable.Columns(i).Width
                            Case 4 'Όνομα
                                WordTable.Columns(i).Width = (WordApp.CentimetersToPoints(4.5F))
                                TotalW += WordTable.Columns(i).Width
                            Case 5 'Τμήμα
                                WordTable.Columns(i).Width = (WordApp.CentimetersToPoints(3.0F))
                                TotalW += WordTable.Columns(i).Width
                            Case 6 'Διευκολύνσεις
                                WordTable.Columns(i).Width = (WordApp.CentimetersToPoints(3.75F))
                                TotalW += WordTable.Columns(i).Width
                            Case 7 'Προβλήματα 
                                WordTable.Columns(i).Width = (WordApp.CentimetersToPoints(3.2F))
                                TotalW += WordTable.Columns(i).Width
                            Case 8 'Απαλλαγές
                                WordTable.Columns(i).Width = TotalW2 - TotalW
                            Case Else
                        End Select
                    Next
                    ' Inside borders are dotted, 0.5 pt and black, while the outside border is set
                    ' again as single. This gives light row and column separators inside a solid
                    ' frame.
                    With WordTable.Borders(Word.WdBorderType.wdBorderHorizontal)
                        .LineStyle = Word.WdLineStyle.wdLineStyleDot
                        .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                        .Color = Word.WdColor.wdColorBlack
                    End With
                    With WordTable.Borders(Word.WdBorderType.wdBorderVertical)
                        .LineStyle = Word.WdLineStyle.wdLineStyleDot
                        .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                        .Color = Word.WdColor.wdColorBlack
                    End With
                    WordTable.Borders.OutsideLineStyle = Word.WdLineStyle.wdLineStyleSingle
                    WordTable.Range.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
                    WordTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
                    ' At this point CurrRecord is 1, so these titles go into table row 1. The
                    ' titles get grey shading and a single bottom rule that separates them from
                    ' the data.
                    For kel2 As Integer = 1 To columsGreekTitles.Length
                        WordCell = WordTable.Cell(Row:=CurrRecord, Column:=kel2).Range
                        WordCell.Text = columsGreekTitles(kel2 - 1)
                        WordCell.Font.Size = 10
                        WordCell.Shading.BackgroundPatternColor = Word.WdColor.wdColorGray25
                        WordCell.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
                        With WordCell.Borders(Word.WdBorderType.wdBorderBottom)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                    Next kel2
                End If
                Dim column_counter As Integer = 0
                '-----------------------------------------------------------Τιμες Πινακα--------------------------------------------------------------
                WordCell = WordTable.Cell(Row:=CurrRecord + 1, Column:=1).Range
                ' The serial number is CurrRecord, converted to text on assignment. This numbers
                ' the printed rows 1, 2, 3… in query order.
                WordCell.Text = CurrRecord
                WordCell.Font.Size = 10
                WordCell.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
                ' The last record gets a double bottom border in the Α/Α cell. The same check
                ' below applies it to each printed field cell, so the table ends with a double
                ' rule.
                If CurrRecord = dt.Rows.Count Then 'Last DataRow Check.....
                    With WordCell.Borders(Word.WdBorderType.wdBorderBottom)
                        .LineStyle = Word.WdLineStyle.wdLineStyleDouble
                        .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                        .Color = Word.WdColor.wdColorBlack
                    End With
                End If

                Dim CellValue As String 'Temporary variable

                ' The loop runs over the DataTable's columns in their own order, but the Select
                ' picks a fixed table column for each name. Column order in the query therefore
                ' does not affect the layout, and any column not listed is skipped.
                For Each col As DataColumn In dt.Columns
                    If columnsToPrintInThisOrder.Contains(col.ColumnName) Then 'Καταχώρησε μόνο όσα πεδία υπάρχουν στο array με τις στήλες
                        CellValue = row(col).ToString

                        Select Case col.ColumnName
                            Case "AM"
                                column_counter = 2
                            Case "LastName"
                                column_counter = 3
                            Case "FirstName"
                                column_counter = 4
                            Case "Class"
                                column_counter = 5
                                ' The class cell shows both values, for example "Β1 / 12", taken
                                ' from Class and the OMP field of the same row.
                                CellValue += " / " & row("OMP").ToString
                            Case "diefkolynseis"
                                column_counter = 6
                                ' If a magnify value exists, it is added on a new line under the
                                ' accommodations text in the same cell.
                                If row("magnify").ToString <> "" Then 'ΜΕΓΕΘΥΝΣΗ
                                    CellValue += vbNewLine & row("magnify").ToString 'Add ΜΕΓΕΘΥΝΣΗ ΔΙΕΥΚΟΛΥΝΣΗ
                                End If
                            Case "problems"
                                column_counter = 7
                                ' A category containing ΚΟ adds a home-teaching note after the
                                ' problems text.
                                If row("category").ToString.Contains("ΚΟ") Then
                                    CellValue += " (Κατ' Οίκον)"
                                End If
                            Case "apallages"
                                column_counter = 8
                                ' An empty apallages value prints as "(Χωρίς Στήριξη)", so that
                                ' cell is never left blank.
                                If CellValue = "" Then
                                    CellValue = "(Χωρίς Στήριξη)"
                                End If
                            Case Else
                        End Select

                        ' Data cells use the same 10-point size and left alignment as the titles.
                        ' The row is CurrRecord + 1 because row 1 holds the titles.
                        WordCell = WordTable.Cell(Row:=CurrRecord + 1, Column:=column_counter).Range
                        WordCell.Text = CellValue
                        WordCell.Font.Size = 10
                        WordCell.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
                        If CurrRecord = dt.Rows.Count Then 'Last DataRow Check.....
                            With WordCell.Borders(Word.WdBorderType.wdBorderBottom)
                                .LineStyle = Word.WdLineStyle.wdLineStyleDouble
                                .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                                .Color = Word.WdColor.wdColorBlack
                            End With
                        End If
                    End If
                Next
            Next

            '
            '------------------ **FOOTER OF DOCUMENT: ----------------------
            '
            WordRange = WordDoc.Sections.Item(1).Footers(Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range
            ' The footer of section 1 is right-aligned. It gets "Σελίδα ", a PAGE field, " από "
            ' and a NUMPAGES field, so each page shows its own number and the page count.
            WordRange.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphRight
            WordRange.Font.Size = 10
            WordRange.Font.Bold = False
            WordRange.Text = "Σελίδα "
            WordRange.Fields.Add(WordRange.Characters.Last, Word.WdFieldType.wdFieldPage)
            WordRange.InsertAfter(" από ")
            WordRange.Fields.Add(WordRange.Characters.Last, Word.WdFieldType.wdFieldNumPages)
            WordRange = Nothing

            'Save the document.
            WordDoc.SaveAs2(savePath)
        Catch ex As Exception
            ' Errors go to the console and are shown to the user. The caller gets no exception,
            ' and the file may be missing.
            Console.WriteLine("An error occurred: " & ex.Message)
            ' The user sees the exception message in a critical message box. Execution then
            ' continues into Finally, so the cleanup still runs.
            MsgBox("Σφάλμα κατά τη δημιουργία του εγγράφου:" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Σφάλμα")
        Finally
            'Close the document.
            If Not WordDoc Is Nothing Then
                ' The document is closed without saving because SaveAs2 has already written it.
                ' After a failure, this discards the partly built document.
                WordDoc.Close(SaveChanges:=False)
                WordDoc = Nothing
            End If

            'Quit Word if this call started it.
            If WordAppIsNew Then
                ' Quit runs only for a Word instance this call created. A Word instance found
                ' through GetObject stays open along with the user's other documents.
                If Not WordApp Is Nothing Then
                    WordApp.Quit()
                    WordApp = Nothing
                End If
            End If
        End Try
    End Sub
End Class
