' Draws one printed page of a student list, either per category or per teacher, as a PrintPage
' handler. Each call draws a header with the school name and school year from Settings_. It then
' picks a grid from whichever tab is visible, builds the SQL for that grid, runs it through
' RunSqlAccessR and draws the rows that were not printed on earlier pages. On the first page only,
' it also draws the title, the teacher line and the two legend boxes. CurrPage, CurrRecord,
' LastRec and NextPage are not declared here, so they carry the paging state from one call to the
' next.
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class frmStudentSpecialNeeds
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call draws one page. PrintDocument calls it again while e.HasMorePages is True. The
    ''' query is run again on every call, and rows up to LastRec are skipped, so page N continues
    ''' where page N-1 stopped. Nothing here sets CurrPage back to 1 or lowers LastRec, so a new
    ''' print job relies on both already holding their starting values.
    ''' </summary>
    Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' PosX is the horizontal cursor and s is the vertical cursor. Every block below moves them
        ' forward by the size of the rectangle it just drew.
        Dim PosX As Single = e.MarginBounds.Left
        Dim DefaultFontSize As Integer = 10
        Dim DefaultFontName As String = "Arial"

        Dim TitleFontStyle As FontStyle = FontStyle.Bold
        Dim TeacherFontStyle As FontStyle = FontStyle.Regular
        Dim NormalFontStyle As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim NormalSmallFontStyle As FontStyle = FontStyle.Regular
        Dim EmphasisFontStyle As FontStyle = FontStyle.Bold
        Dim BoldItalic As FontStyle = FontStyle.Italic
        Dim BoldUnderline As FontStyle = FontStyle.Underline

        Dim s As Single = e.MarginBounds.Top
        Dim rg As RectangleF
        Dim h As Single = 0

        'καθόρησε τις γραμματοσειρές
        Dim TitleFont, TeacherNameFont, NormalFont, NormalFontHead, MinimumFont As Font
        Dim TitleFont2, TitleFont2Underline, Title3Underline As Font
        Dim SmallerFont1, SmallerFont1Regular, SmallerFont1Underline As Font
        Dim SmallerFont2, SmallerFont2Regular As Font
        Dim BrushColor As Brush
        TitleFont = New Font(DefaultFontName, DefaultFontSize, TitleFontStyle)
        TeacherNameFont = New Font(DefaultFontName, DefaultFontSize + 10, NormalFontStyle)
        NormalFont = New Font(DefaultFontName, DefaultFontSize, NormalFontStyle)
        NormalFontHead = New Font(DefaultFontName, DefaultFontSize - 3, TeacherFontStyle)
        MinimumFont = New Font(DefaultFontName, DefaultFontSize, TeacherFontStyle)
        TitleFont2 = New Font(DefaultFontName, 12, NormalSmallFontStyle)
        TitleFont2Underline = New Font(DefaultFontName, 12, EmphasisFontStyle)
        ' Combining the two style variables with Or gives a bold and underlined 12pt font; this is
        ' the one used for the document title.
        Title3Underline = New Font(DefaultFontName, 12, EmphasisFontStyle Or BoldUnderline)
        SmallerFont1Regular = New Font(DefaultFontName, 11, NormalSmallFontStyle)
        SmallerFont1 = New Font(DefaultFontName, 11, EmphasisFontStyle)
        SmallerFont1Underline = New Font(DefaultFontName, 11, EmphasisFontStyle Or BoldUnderline)
        SmallerFont2Regular = New Font(DefaultFontName, 9, NormalSmallFontStyle)
        SmallerFont2 = New Font(DefaultFontName, 9, EmphasisFontStyle)
        ' Only the footer lines use BrushColor. Every other DrawString call passes Brushes.Black
        ' directly.
        BrushColor = Brushes.Black

        ' LineLimit lays out only whole lines, so text taller than its rectangle loses its last
        ' lines instead of showing half a line. Center line alignment centres text vertically in
        ' every cell.
        Dim SF As New StringFormat(StringFormatFlags.LineLimit) With {
                           .LineAlignment = StringAlignment.Center
                       }
        '====Print Title=========================================================================================
        'Print School Name

        Dim SchoolVersion = (From Settings In Settings_.AsEnumerable Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"))

        ' If Settings_ has no row, the user sees a message box and nothing else is drawn.
        ' HasMorePages is never set in that case, so printing stops after this blank page.
        If SchoolVersion.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf &
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", vbInformation,
                   "Όνομα Σχολείου και Σχολική χρονιά")
        Else
            PosX = e.MarginBounds.Left
            SF.Alignment = StringAlignment.Near
            ' The header band starts 30 units above the top margin, so it prints in the margin
            ' area. It is split into two half-width rectangles: the school name is left-aligned in
            ' the first and the school year is right-aligned in the second.
            rg = New RectangleF(PosX, s - 30, CSng(e.MarginBounds.Width / 2), 22)
            e.Graphics.DrawString(SchoolVersion(0).SchoolName, NormalFontHead, Brushes.Black, rg, SF)
            PosX += rg.Width
            SF.Alignment = StringAlignment.Far
            rg = New RectangleF(PosX, s - 30, CSng(e.MarginBounds.Width / 2), 22)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolVersion(0).SchoolYear, NormalFontHead, Brushes.Black, rg, SF)
            PosX = e.MarginBounds.Left
            ' rg.Height is 22 here, so the cursor moves down one header-row height before the
            ' title.
            s += rg.Height


            'καθόρεσε τον πίνακα που θα έλθουν οι μαθητές
            Dim command As String = ""
            Dim DocTitle As String = ""
            ' Dgv starts with the result of VisibleDgv(). Each If below then overrides it when its
            ' tab is visible, so if several tabs report Visible the last match in this order wins.
            Dim Dgv As DataGridView = VisibleDgv()
            Dim Dif_Duoristhriaki_Lektiki As String = ""

            If tpAkohs.Visible = True Then
            End If

            If tpAtomiki.Visible = True Then
                Dgv = dgvAtomiki
            End If

            If tpKatoikon.Visible = True Then
                Dgv = dgvKatoikon
            End If
            If tpMetagrafeis.Visible = True Then
                Dgv = dgvMetagrafeis
            End If
            If tpMonoApallagesDieykplinseis.Visible = True Then
                Dgv = dgvMonoApallagesDiefkolinseis
            End If
            If tpOmadiki.Visible = True Then
                Dgv = dgvOmadiki
            End If
            If tpOrasis.Visible = True Then
                Dgv = dgvOrasis
            End If

            If tpOtherCategory.Visible = True Then
                Dgv = dgvOtherCategory
            End If

            ' Both the document title and the SQL depend on which grid was chosen. The category
            ' grids only set a category code here; their query is built in the Select Case below.
            If Dgv.Name = dgvSpecialNeedsStudents.Name Then
                command = "SELECT * FROM tblSpecialNeedsStudents JOIN Students ON tblSpecialNeedsStudents.AM=Students.AM ORDER BY Class, LastName, FirstName"
                DocTitle = "Συγκεντρωτικός κατάλογος μαθητών Ειδικής Αγωγής"
            ElseIf Dgv.Name = dgvSpecialNeedsStudents_perTeacher.Name Then
                ' This query collects every class a student belongs to: the Class column plus each
                ' row in StudentChoices, joined by UNION. It keeps students where any of those
                ' classes appears as TmSynd in TimeTable for TeacherName_ForPrinting. Quotes in
                ' the teacher name are doubled so the name stays inside the SQL string literal.
                ' The inner join matches on the last 4 characters of AM; the outer join matches on
                ' the last AM_Length characters.
                command = "SELECT  DISTINCT Students.StudentID,Students.AM,Students.LastName,Students.FirstName,Students.Guardian,Students.Class,Students.OMP,[tblSpecialNeedsStudentsID],[Sex],[ID_No],[Ar_Fak],[problems],[diefkolynseis],[apallages],[category],[magnify],[stirixi],[homeSubjects],[comments] FROM
(
SELECT  DISTINCT Students.StudentID,Students.AM,Students.LastName,Students.FirstName,Students.Guardian,Students.Class,Students.OMP,[tblSpecialNeedsStudentsID],[Sex],[ID_No],[Ar_Fak],[problems],[diefkolynseis],[apallages],[category],[magnify],[stirixi],[homeSubjects],[comments] FROM Students 
JOIN
(SELECT StudentID, Class FROM Students WHERE Class<>''  UNION SELECT StudentID, Choice FROM StudentChoices) AS SetA ON Students.StudentID=SetA.StudentID
JOIN tblSpecialNeedsStudents ON RIGHT(Students.AM,4)=tblSpecialNeedsStudents.AM
WHERE SetA.Class IN (SELECT DISTINCT TmSynd FROM TimeTable WHERE TmSynd<>'' AND TmSynd<>'---' AND TeacherName ='" + Replace(TeacherName_ForPrinting, "'", "''") + "')
) AS SetB JOIN Students ON RIGHT(SetB.AM," & AM_Length & ")=Students.AM
  ORDER BY Class, LastName, FirstName"
                DocTitle = "Μαθητές Ειδικής Αγωγής"
            ElseIf Dgv.Name = dgvAkohs.Name Then
                Dif_Duoristhriaki_Lektiki = "ΑΚ"
                DocTitle = "Μαθητές Ειδικής Αγωγής (Ακοής)"
            ElseIf Dgv.Name = dgvAtomiki.Name Then
                Dif_Duoristhriaki_Lektiki = "ΑΤ"
                DocTitle = "Μαθητές Ειδικής Αγωγής (Ατομική Στήριξη)"
            ElseIf Dgv.Name = dgvKatoikon.Name Then
                Dif_Duoristhriaki_Lektiki = "ΚΟ"
                DocTitle = "Μαθητές Ειδικής Αγωγής (Κατ Οίκον)"
            ElseIf Dgv.Name = dgvMetagrafeis.Name Then
                Dif_Duoristhriaki_Lektiki = "ΜΕ"
                DocTitle = "Μαθητές Ειδικής Αγωγής (Μεταγραφέας)"
            ElseIf Dgv.Name = dgvMonoApallagesDiefkolinseis.Name Then
                Dif_Duoristhriaki_Lektiki = "ΑΔ"
                DocTitle = "Μαθητές Ειδικής Αγωγής (Μόνο Απαλλαγές/Διευκολύνσεις)"
            ElseIf Dgv.Name = dgvOmadiki.Name Then
                Dif_Duoristhriaki_Lektiki = "ΟΜ"
                DocTitle = "Μαθητές Ειδικής Αγωγής (Ομαδική)"
            ElseIf Dgv.Name = dgvOrasis.Name Then
                Dif_Duoristhriaki_Lektiki = "ΟΡ"
                DocTitle = "Μαθητές Ειδικής Αγωγής (Όρασης)"
            ElseIf Dgv.Name = dgvOtherCategory.Name Then
                Dif_Duoristhriaki_Lektiki = "ΑΛ"
                DocTitle = "Μαθητές ΕΚΤΟΣ Ειδικής Αγωγής με Διευκολύνσεις"
            End If

            ' Every category grid shares one query that differs only in the code. Because the code
            ' is matched with LIKE '%code%', a student whose category text holds several codes
            ' appears in each matching list.
            Select Case Dgv.Name
                Case dgvAkohs.Name, dgvAtomiki.Name, dgvKatoikon.Name, dgvMetagrafeis.Name, dgvMonoApallagesDiefkolinseis.Name, dgvOmadiki.Name, dgvOrasis.Name, dgvOtherCategory.Name
                    command = "SELECT  DISTINCT Students.StudentID,Students.AM,Students.LastName,Students.FirstName,Students.Guardian,Students.Class,Students.OMP,[tblSpecialNeedsStudentsID],[Sex],[ID_No],[Ar_Fak],[problems],[diefkolynseis],[apallages],[category],[magnify],[stirixi],[homeSubjects],[comments] FROM
(
SELECT  DISTINCT Students.StudentID,Students.AM,Students.LastName,Students.FirstName,Students.Guardian,Students.Class,Students.OMP,[tblSpecialNeedsStudentsID],[Sex],[ID_No],[Ar_Fak],[problems],[diefkolynseis],[apallages],[category],[magnify],[stirixi],[homeSubjects],[comments] FROM Students 
JOIN
(SELECT StudentID, Class FROM Students WHERE Class<>'' UNION SELECT StudentID, Choice FROM StudentChoices) AS SetA ON Students.StudentID=SetA.StudentID
JOIN tblSpecialNeedsStudents ON RIGHT(Students.AM,4)=tblSpecialNeedsStudents.AM
WHERE category like '%" + Dif_Duoristhriaki_Lektiki + "%'
) AS SetB JOIN Students ON RIGHT(SetB.AM," & AM_Length & ")=Students.AM
  ORDER BY Class, LastName, FirstName"

            End Select
            'Τρέξε το SQL με αποτέλεσμα να επιστρέψει ένα DataTable
            Dim dtSpecialNeedsStudents As DataTable
            ' The result is cast straight to DataTable. Everything below reads rows and columns
            ' from dtSpecialNeedsStudents by name.
            dtSpecialNeedsStudents = CType(RunSqlAccessR(command, -10, 0), DataTable)

            'Αν είναι πρώτη σελίδα, τυπώσε τον τίτλο
            If CurrPage = 1 Then

                '============Print Document2 Title=========================================================================================
                PosX = e.MarginBounds.Left
                SF.Alignment = StringAlignment.Center
                rg = New RectangleF(PosX, s, e.MarginBounds.Width, 22)
                e.Graphics.DrawString(DocTitle, Title3Underline, Brushes.Black, rg, SF)
                s += rg.Height

                'Αν δεν υπάρχει όνομα καθηγητή δεν τυπόνουμε γραμμή που θα κρατήσει την θέση του
                If TabPage2.Visible = True Then
                    PosX = e.MarginBounds.Left
                    SF.Alignment = StringAlignment.Near
                    rg = New RectangleF(PosX, s, 100, 22)
                    e.Graphics.DrawString("Καθηγητής/τρια:", SmallerFont2Regular, Brushes.Black, rg, SF)
                    PosX += rg.Width
                    SF.Alignment = StringAlignment.Near
                    rg = New RectangleF(PosX, s, 400, 22)
                    e.Graphics.DrawString(TeacherName_ForPrinting, SmallerFont2, Brushes.Black, rg, SF)
                    PosX += rg.Width
                    s += rg.Height
                End If

                'Print Preamble
                Dim Preamble As String = "ΔΙΕΥΚΟΛΥΝΣΕΙΣ: 1. Εισήγηση για έμφαση στην προφορική επίδοση των τετραμήνων, " &
                                         " 2. Επιείκεια στα συντακτικά και ορθογραφικά λάθη, 3. Πρόσθετος χρόνος εξέτασης, " & vbCrLf &
                                         "4. Απλοποίηση του εξεταστικού δοκιμίου  προφορικά , 5.Συνοδός, 6. Χρήση Υπολογιστικής Μηχανής στα Διαγωνίσματα και τις εξετάσεις," & vbCrLf &
                                         "7. Μεταγραφέας , 8. Εναλλακτικός Τρόπος Αξιολόγησης Αρχαία, 9. Εναλλακτικός Τρόπος Αξιολόγησης Αγγλικά, 10. Εναλλακτικός Τρόπος Αξιολόγησης , " & vbCrLf &
                                         "11. Σ.Ε.Α.,  12. Μέντορας, 13. Ευέλικτο ωράριο, 14.Περίοδοι Ανάπαυσης, 15.Χρήση Η/Υ, 16. Μεγένθυνση Γραμμάτων" & vbCrLf
                ' Passing the margin width to MeasureString makes the measured height include word
                ' wrap and the embedded line breaks. The box drawn below is therefore exactly as
                ' tall as the wrapped legend text.
                Dim sz As SizeF = e.Graphics.MeasureString(Preamble, SmallerFont2Regular, e.MarginBounds.Width)
                PosX = e.MarginBounds.Left
                SF.Alignment = StringAlignment.Center
                rg = New RectangleF(PosX, s, e.MarginBounds.Width, sz.Height)
                e.Graphics.DrawRectangle(Pens.Black, rg.Left, rg.Top, rg.Width, rg.Height)
                e.Graphics.DrawString(Preamble, SmallerFont2Regular, Brushes.Black, rg, SF)
                s += rg.Height
                ' The 10-unit gap keeps the next box from touching the bottom border of this one.
                s += 10


                'Print Another Title
                Dim Title4 As String =
                                     "ΠΡΟΒΛΗΜΑ:  (OΡΑ) Όρασης, (ΑΚΟ) Ακοής,  (ΣNΤ) Σύνδρομο Ντάουν, (ΑΣΥ) Άλλα Σύνδρομα,  (ΕΠΑ) Εγκεφαλική Παράλυση, (ΓΜΔ) Γενικές Μαθησιακές Δυσκολίες, (ΕΜΔ) Ειδικές Μαθησιακές Δυσκολίες, (ΣΑΝ) Σωματική Aναπηρία,  (ΝΥΣ) Νοητική Υστέρηση,  (ΑΥΤ) Αυτισμός/Αυτιστικά Χρακτηριστικά, (ΣΥΝ) Συναισθηματικά Προβλήματα, (ΠΥΓ) Προβλήματα Υγείας, (ΔΕΠ/Υ) Διαταραχή Ελλειμματικής Προσοχής/ Υπερκινητικότητα, (ΣΥΜ) Προβλήματα Συμπεριφοράς"

                sz = e.Graphics.MeasureString(Title4, SmallerFont2Regular, e.MarginBounds.Width)
                PosX = e.MarginBounds.Left
                SF.Alignment = StringAlignment.Center
                rg = New RectangleF(PosX, s, e.MarginBounds.Width, sz.Height)
                e.Graphics.DrawRectangle(Pens.Black, rg.Left, rg.Top, rg.Width, rg.Height)
                e.Graphics.DrawString(Title4, SmallerFont2Regular, Brushes.Black, rg, SF)
                s += rg.Height
                s += 10

            End If

            Dim AlfaBitos As Integer = 50
            Dim AFM As Integer = 70
            Dim Epwnymo As Integer = 160
            Dim Onoma As Integer = 160
            Dim Tmima As Integer = 60
            Dim Diefkolynseis As Integer = 200
            Dim Problimata As Integer = 150
            ' Apallages takes the width left after the other seven columns, which add up to 850.
            ' For example, a margin width of 1000 leaves 150 for this column.
            Dim Apallages As Integer = e.MarginBounds.Width - AlfaBitos - AFM - Epwnymo - Onoma - Tmima - Diefkolynseis - Problimata

            Dim CellHeight As Integer = 18
            SF.LineAlignment = StringAlignment.Center

            'Αρχικές συντεταγμένες του πίνακα
            PosX = e.MarginBounds.Left
            ' The left edge of each column is stored here while the header row is drawn. The row
            ' loop later uses these values to place each field by column name, so the column order
            ' in the DataTable does not matter.
            Dim AlfaStart As Integer = CInt(PosX)
            SF.Alignment = StringAlignment.Center
            rg = New RectangleF(PosX, s, AlfaBitos, CellHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, rg)
            e.Graphics.DrawRectangle(Pens.Black, rg.Left, rg.Top, rg.Width, rg.Height)
            e.Graphics.DrawString("Α/Α", SmallerFont1, Brushes.Black, rg, SF)

            PosX += rg.Width
            Dim AfmStart As Integer = CInt(PosX)
            SF.Alignment = StringAlignment.Center
            rg = New RectangleF(PosX, s, AFM, CellHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, rg)
            e.Graphics.DrawRectangle(Pens.Black, rg.Left, rg.Top, rg.Width, rg.Height)
            e.Graphics.DrawString("ΑΜ", SmallerFont1, Brushes.Black, rg, SF)

            PosX += rg.Width
            Dim EponimoStart As Integer = CInt(PosX)
            SF.Alignment = StringAlignment.Near
            rg = New RectangleF(PosX, s, Epwnymo, CellHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, rg)
            e.Graphics.DrawRectangle(Pens.Black, rg.Left, rg.Top, rg.Width, rg.Height)
            e.Graphics.DrawString("Επώνυμο", SmallerFont1, Brushes.Black, rg, SF)

            PosX += rg.Width
            Dim OnomaStart As Integer = CInt(PosX)
            SF.Alignment = StringAlignment.Near
            rg = New RectangleF(PosX, s, Onoma, CellHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, rg)
            e.Graphics.DrawRectangle(Pens.Black, rg.Left, rg.Top, rg.Width, rg.Height)
            e.Graphics.DrawString("Όνομα", SmallerFont1, Brushes.Black, rg, SF)

            PosX += rg.Width
            Dim TmimaStart As Integer = CInt(PosX)
            SF.Alignment = StringAlignment.Center
            rg = New RectangleF(PosX, s, Tmima, CellHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, rg)
            e.Graphics.DrawRectangle(Pens.Black, rg.Left, rg.Top, rg.Width, rg.Height)
            e.Graphics.DrawString("Τμήμα", SmallerFont1, Brushes.Black, rg, SF)

            PosX += rg.Width
            Dim DiefkolynsisStart As Integer = CInt(PosX)
            SF.Alignment = StringAlignment.Near
            rg = New RectangleF(PosX, s, Diefkolynseis, CellHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, rg)
            e.Graphics.DrawRectangle(Pens.Black, rg.Left, rg.Top, rg.Width, rg.Height)
            e.Graphics.DrawString("Διευκολύνσεις", SmallerFont1, Brushes.Black, rg, SF)

            PosX += rg.Width
            Dim ProblimataStart As Integer = CInt(PosX)
            SF.Alignment = StringAlignment.Near
            rg = New RectangleF(PosX, s, Problimata, CellHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, rg)
            e.Graphics.DrawRectangle(Pens.Black, rg.Left, rg.Top, rg.Width, rg.Height)
            e.Graphics.DrawString("Προβλήματα", SmallerFont1, Brushes.Black, rg, SF)

            PosX += rg.Width
            Dim ApallagesStart As Integer = CInt(PosX)
            SF.Alignment = StringAlignment.Near
            rg = New RectangleF(PosX, s, Apallages, CellHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, rg)
            e.Graphics.DrawRectangle(Pens.Black, rg.Left, rg.Top, rg.Width, rg.Height)
            e.Graphics.DrawString("Απαλλαγές", SmallerFont1, Brushes.Black, rg, SF)

            'Άνοιξε ένα Π.Α. για να ξεκινήσεις να διαβάζεις τον πίνακα
            s += rg.Height
            ' CurrRecord counts every row from the start of the result on each call, because rows
            ' from earlier pages are still visited and only skipped. NextPage stays False unless
            ' this page overflows.
            CurrRecord = 0
            NextPage = False
            Dim RecordHeight As Integer = 16

            For Each com As DataRow In dtSpecialNeedsStudents.Rows
                ' A row is at least 16 units tall. It grows for long apallages lists and whenever
                ' magnify is present.
                Dim CellHeight1 As Integer = RecordHeight
                CurrRecord += 1
                ' Rows numbered up to LastRec were printed on earlier pages. They are counted but
                ' not drawn, so the sequence number keeps running across pages.
                If CurrRecord > LastRec Then
                    ' Only these seven columns are drawn. The magnify value is not drawn by
                    ' itself; it is appended inside the diefkolynseis cell.
                    Dim FieldSelection As String() = {"AM", "LastName", "FirstName",
                                           "Class", "diefkolynseis", "problems", "apallages"}
                    Dim ArraySmall As String()
                    ArraySmall = com("apallages").ToString.Split(New String() {", "}, StringSplitOptions.None)
                    If ArraySmall.Length > 2 Then
                        ' The apallages text is split on ", " and each pair of items gets one
                        ' RecordHeight. For example, 5 items give 16 × Ceiling(2.5) = 48, while 1
                        ' or 2 items keep the single-line height of 16.
                        CellHeight1 = CInt(Math.Max(CellHeight1, RecordHeight * Math.Ceiling(ArraySmall.Length / 2)))
                    End If
                    If com("magnify").ToString <> "" Then
                        ' Two lines are reserved because the diefkolynseis cell adds the magnify
                        ' text on a second line.
                        CellHeight1 = Math.Max(CellHeight1, 2 * RecordHeight)
                    End If

                    'Αν έφτασες στο κάτω μέρος της σελίδας τότε μετά από αυτή την εγγραφή φύγε
                    If s + CellHeight1 > e.MarginBounds.Top + e.MarginBounds.Height Then
                        e.HasMorePages = True
                        NextPage = True
                        'Τύπωσε από την επόμενη εγγραφή
                        CurrRecord -= 1
                        ' The row that did not fit is uncounted, so LastRec points at the last row
                        ' actually drawn. For example, if 20 rows fit, row 21 sets LastRec to 20
                        ' and the next page starts drawing at row 21.
                        LastRec = CurrRecord
                        ' CurrPage is advanced here, before the footer is drawn. That is why the
                        ' page number below prints CurrPage - 1.
                        CurrPage += 1
                        StaySameTeacher = True
                        Exit For
                    End If
                    PosX = e.MarginBounds.Left
                    SF.Alignment = StringAlignment.Far
                    rg = New RectangleF(PosX, s, AlfaBitos, CellHeight1)
                    ' The sequence number is right-aligned in the first column and comes from the
                    ' running CurrRecord, not from any database field.
                    e.Graphics.DrawString(CStr(CurrRecord) & ".", MinimumFont, Brushes.Black, rg, SF)

                    For Each col As DataColumn In dtSpecialNeedsStudents.Columns
                        Dim Font_height As Integer

                        If FieldSelection.Contains(col.ColumnName) Then
                            MinimumFont.Dispose()
                            ' MinimumFont is rebuilt at the default size of 10 for every cell. A
                            ' cell shrunk by the loop below therefore does not make the next cell
                            ' smaller.
                            MinimumFont = New Font(DefaultFontName, DefaultFontSize, TeacherFontStyle)
                            Dim ArrayText As String
                            ArrayText = com(col).ToString
                            ' RectHeight is used as the layout width of the cell. The default of
                            ' 80 is replaced in every case below, because each name in
                            ' FieldSelection has its own case.
                            Dim RectHeight As Integer = 80
                            Select Case col.ColumnName
                                Case "AM"
                                    RectHeight = AFM
                                    PosX = AfmStart
                                    SF.Alignment = StringAlignment.Center


                                Case "LastName"
                                    RectHeight = Epwnymo
                                    PosX = EponimoStart
                                    SF.Alignment = StringAlignment.Near

                                Case "FirstName"
                                    RectHeight = Onoma
                                    PosX = OnomaStart
                                    SF.Alignment = StringAlignment.Near

                                Case "Class"
                                    RectHeight = Tmima
                                    PosX = TmimaStart
                                    SF.Alignment = StringAlignment.Center

                                Case "diefkolynseis"
                                    RectHeight = Diefkolynseis
                                    PosX = DiefkolynsisStart
                                    SF.Alignment = StringAlignment.Near

                                    ''προσθήκη της μεγένθυνσης μόνο εδώ
                                    If com("magnify").ToString <> "" Then
                                        ' The magnify text goes on its own line under the
                                        ' diefkolynseis text, which matches the double height
                                        ' reserved earlier.
                                        ArrayText = ArrayText & vbCrLf & com("magnify").ToString
                                    End If

                                Case "problems"
                                    RectHeight = Problimata
                                    PosX = ProblimataStart
                                    SF.Alignment = StringAlignment.Near

                                Case "apallages"
                                    RectHeight = Apallages
                                    PosX = ApallagesStart
                                    SF.Alignment = StringAlignment.Near
                            End Select

                            Dim SizeF As SizeF
                            ' The text is measured at the column's width, so the height accounts
                            ' for wrapping.
                            SizeF = e.Graphics.MeasureString(ArrayText, MinimumFont, RectHeight)

                            Font_height = CInt(MinimumFont.Size)
                            ' The font shrinks one point at a time until the wrapped text fits the
                            ' row height. Each replaced font is disposed at once, so only the
                            ' current MinimumFont is left for disposal.
                            While SizeF.Height > CellHeight1
                                Font_height -= 1
                                Dim OldFont As Font = MinimumFont
                                MinimumFont = New Font(MinimumFont.Name, Font_height, MinimumFont.Style)
                                OldFont.Dispose()
                                SizeF = e.Graphics.MeasureString(ArrayText, MinimumFont, RectHeight)
                            End While

                            rg = New RectangleF(PosX, s, RectHeight, CellHeight1)
                            e.Graphics.DrawString(ArrayText, MinimumFont, Brushes.Black, rg, SF)

                        End If
                    Next
                    ' The separator is drawn along the top edge of the row, across the full margin
                    ' width.
                    e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, s, e.MarginBounds.Width + e.MarginBounds.Left, s)
                    ' rg is the last cell drawn, whose height is CellHeight1, so this moves s down
                    ' by the height of the current row.
                    s += rg.Height
                End If
            Next

            ' This is the last page of a job with more than one page. CurrPage is advanced so the
            ' page number stays CurrPage - 1, and a note is drawn at the bottom left, 10 units
            ' below the margin. All footer text uses MinimumFont, which keeps whatever size the
            ' last cell's shrink loop left it at.
            If NextPage = False And CurrPage > 1 Then
                CurrPage += 1
                s = e.MarginBounds.Bottom + 10
                PosX = e.MarginBounds.Left
                SF.Alignment = StringAlignment.Near
                rg = New RectangleF(PosX, s, CSng(e.MarginBounds.Width / 2), 20)
                e.Graphics.DrawString("...συνέχεια από προηγούμενη σελίδα.", MinimumFont, BrushColor, rg, SF)
                SF.Alignment = StringAlignment.Far
            End If
            ' A job with a single page also advances CurrPage, so its page number prints as 1.
            If NextPage = False And CurrPage = 1 Then
                CurrPage += 1
            End If
            If NextPage = True Then
                s = e.MarginBounds.Bottom + 10
                ' CurrPage has already been advanced on overflow, so a value above 2 means this
                ' page is not the first. Only such pages get the left-hand note linking to the
                ' previous page.
                If CurrPage > 2 Then
                    PosX = e.MarginBounds.Left
                    SF.Alignment = StringAlignment.Near
                    rg = New RectangleF(PosX, s, CSng(e.MarginBounds.Width / 2), 20)
                    e.Graphics.DrawString("...συνέχεια από προηγούμενη σελίδα.", MinimumFont, BrushColor, rg, SF)
                    SF.Alignment = StringAlignment.Far
                End If
                ' The note pointing to the next page goes in the right half of the footer,
                ' right-aligned.
                PosX = CSng(e.MarginBounds.Left + e.MarginBounds.Width / 2)
                SF.Alignment = StringAlignment.Far
                rg = New RectangleF(PosX, s, CSng(e.MarginBounds.Width / 2), 20)
                e.Graphics.DrawString("...συνέχεια στην επόμενη σελίδα.", MinimumFont, BrushColor, rg, SF)
                SF.Alignment = StringAlignment.Far
            End If

            PosX = e.MarginBounds.Left
            s = e.MarginBounds.Bottom + 10
            SF.Alignment = StringAlignment.Center
            rg = New RectangleF(PosX, s, e.MarginBounds.Width, 20)
            ' The centred page number is drawn on the same footer line as the notes. Every path
            ' that reaches this line has already advanced CurrPage once, hence the - 1.
            e.Graphics.DrawString("- " & CStr(CurrPage - 1) & " -", MinimumFont, BrushColor, rg, SF)
        End If
        ' All thirteen fonts created at the top of the method are passed here. MinimumFont is
        ' passed in its current state, after any replacements made by the shrink loop.
        DisposeAll(TitleFont, TeacherNameFont, NormalFont, NormalFontHead, MinimumFont, TitleFont2, TitleFont2Underline, Title3Underline, SmallerFont1, SmallerFont1Regular, SmallerFont1Underline, SmallerFont2, SmallerFont2Regular)
    End Sub

End Class
