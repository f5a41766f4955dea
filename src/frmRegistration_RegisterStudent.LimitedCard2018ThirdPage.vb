' Draws one printed page of Yes/No questions about a student, for a printing form. The questions
' cover health, state benefits, special education and other family difficulties, followed by a
' data-protection notice and, in some cases, parent signature lines with the date. Data flows from
' the student row to its AM value, then to the other-info rows for that AM. DataTable.Select
' filters on those rows decide which box is ticked and which answer text is printed in each cell.
' Drawing is driven by a moving X/Y cursor and a single shared StringFormat. The page ends by
' incrementing PageNo and asking for another page, so the PrintPage handler that calls it is
' raised again.
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Renders onto e.Graphics inside e.MarginBounds, using the class members _StudentID and
    ''' PageNo. Every row is a fixed-height cell, so answer text longer than its cell is cut rather
    ''' than pushing later rows down.
    ''' </summary>
    Private Sub PrintCard2018_lim_Page3(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim strSQL As String

        ' X and Y form the layout cursor. Each cell is drawn at (X,Y), and X then moves right by
        ' the cell width. At a new row X goes back to the left margin and Y grows by the finished
        ' row's height.
        Dim X As Single = e.MarginBounds.Left

        Dim cfont As Integer = 12
        Dim fontname As String = "Arial"
        Dim fontstylePlain As FontStyle = FontStyle.Regular
        Dim fontstyleBold As FontStyle = FontStyle.Bold
        Dim fontstyleBoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline

        Dim Y As Single = e.MarginBounds.Top
        Dim SumRowHeight As Integer = 0

        Dim rect As RectangleF
        Dim ROWHEIGHT As Single = 0.0
        ' All fonts created here are released in the Finally block, whichever way the method
        ' exits.
        Dim FBold As New Font(fontname, cfont, fontstyleBold)

        Dim MyFont18 As New Font("Arial", 18, FontStyle.Regular)
        Dim MyFont18B As New Font("Arial", 18, FontStyle.Bold)
        Dim MyFont16B As New Font("Arial", 16, FontStyle.Bold)
        Dim MyFont14B As New Font("Arial", 14, FontStyle.Bold)
        Dim MyFont14 As New Font("Arial", 14, FontStyle.Regular)
        Dim MyFont12B As New Font("Arial", 12, FontStyle.Bold)
        Dim MyFont10 As New Font("Arial", 10, FontStyle.Regular)
        Dim MyFont10B As New Font("Arial", 10, FontStyle.Bold)
        Dim MyFont11 As New Font("Arial", 11, FontStyle.Regular)
        Dim MyFont11B As New Font("Arial", 11, FontStyle.Bold)
        Dim MyFont10BI As New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)
        Dim MyFont8B As New Font("Arial", 8, FontStyle.Bold)

        ' The size is cfont + 10, which is 22 points.
        Dim MyFontBold14Underline As New Font(fontname, cfont + 10, fontstyleBoldUnderline)
        Dim MyFontBoldUnderline As New Font(fontname, cfont, fontstyleBoldUnderline)
        Dim MyFontPlain As New Font(fontname, cfont, fontstylePlain)
        Dim MyFontPlain9 As New Font(fontname, cfont - 3, fontstylePlain)
        Try

        'End Formats Setup
        '******************************************'
        '* Brushes, Pens and Graphics State setup *'
        '******************************************'
        Dim BlackBrush As System.Drawing.Brush = System.Drawing.Brushes.Black

        Dim LineCount As Integer = 1
        ' LineLimit shows only whole lines that fit the rectangle, and EllipsisCharacter marks cut
        ' text with "…". This one StringFormat is reused by every cell, so Alignment and
        ' LineAlignment are set again before each group of cells. Otherwise a cell inherits the
        ' previous cell's alignment.
        Dim myFormat As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
        myFormat.Trimming = StringTrimming.EllipsisCharacter
        myFormat.LineAlignment = StringAlignment.Center

        '***************************************
        '* Vars for Data etc                         *
        '***************************************

        Dim dtStudent As DataTable
        Dim dtOtherInfo As DataTable
        Dim dtReg As DataTable
        Dim dtRows() As DataRow = Nothing
        Dim strStudentAM As String

        ' Rows(0) requires a student row for _StudentID. With none, the next line throws and only
        ' the Finally block runs.
        strSQL = "SELECT * FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        dtStudent = RunSqlAccessR(strSQL, -10, 0)
        ' AM is the key for all the later queries. Its apostrophes are doubled in each query so
        ' the quoted SQL literal stays intact.
        strStudentAM = dtStudent.Rows(0)("AM")

        strSQL = "SELECT * FROM tblRegistration_OtherInfo WHERE AM='" & Replace(strStudentAM, "'", "''") & "'"
        dtOtherInfo = RunSqlAccessR(strSQL, -10, 0)

        strSQL = "SELECT * FROM tblRegistration_Registration WHERE AM='" & Replace(strStudentAM, "'", "''") & "'"
        dtReg = RunSqlAccessR(strSQL, -10, 0)

        ' Both flags keep these defaults unless Settings returns a row whose column is not null.
        Dim bPrintRegSep As Boolean = False
        Dim bPrintAM As Boolean = True

        Dim dtSettings As Object
        strSQL = "SELECT PrintRegSep, PrintAM FROM Settings"
        dtSettings = RunSqlAccessR(strSQL, -10, 0)
        If dtSettings.Rows.Count > 0 AndAlso Not IsDBNull(dtSettings.Rows(0)("PrintRegSep")) Then
            If dtSettings.Rows(0)("PrintRegSep") Then bPrintRegSep = True
        End If
        If dtSettings.Rows.Count > 0 AndAlso Not IsDBNull(dtSettings.Rows(0)("PrintAM")) Then bPrintAM = dtSettings.Rows(0)("PrintAM")

        'Δεν ελέγχει αν υπάρχουν Registration Info, δηλώσεις κλπ η δημιουργία φακέλου απόκρισης είναι επιλογή του χρήστη

        Dim intCount As Integer = e.MarginBounds.Width / 48
        Dim strSchoolName As String
        Dim strSchoolYear As String
        Dim dtSchool As DataTable
        strSQL = "SELECT SchoolName FROM Settings"
        dtSchool = RunSqlAccessR(strSQL, -10, 0)
        ' With no Settings row the user is told and the method exits early. The fonts are still
        ' disposed, and HasMorePages is not set, so this call asks for no further page.
        If dtSchool.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine &
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        Dim FReplyCount As Integer = 0
        Dim intLastY As Integer = 0
        Dim sArr As String = ""
        Dim intArr() As Integer = {105 + 33, 179}

        Dim intCnt As Integer = 0

        myFormat.LineAlignment = StringAlignment.Center
        myFormat.Alignment = StringAlignment.Near

        Y = e.MarginBounds.Top
        X = e.MarginBounds.Left
        X = e.MarginBounds.Left

        Y += rect.Height

        ' Two narrow Yes/No columns of 6/48 of the width each, with the question column taking the
        ' rest. For width 700: 6*700/48 = 87.5, rounded to 88, so w1p = w2p = 88 and w3p = 700 -
        ' 176 = 524.
        Dim w1p As Integer = 6 * e.MarginBounds.Width / 48
        Dim w2p As Integer = 6 * e.MarginBounds.Width / 48
        Dim w3p As Integer = e.MarginBounds.Width - w1p - w2p
        ' Header band: a light-grey strip over the full width, then the three bordered cells are
        ' drawn on top of it.
        rect = New RectangleF(X, Y, e.MarginBounds.Width, 44)
        e.Graphics.FillRectangle(System.Drawing.Brushes.LightGray, rect.Left, rect.Top, rect.Width, rect.Height)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

        myFormat.Alignment = StringAlignment.Near
        myFormat.LineAlignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w3p, 44)
        e.Graphics.DrawString("Στ. Γενικές Ερωτήσεις (Σημειώστε ν όπου ισχύει):", MyFont10B, Brushes.Black, rect, myFormat)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

        ' Each following cell starts where the previous one ended.
        X += rect.Width
        myFormat.Alignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w1p, 44)
        e.Graphics.DrawString("ΝΑΙ", MyFont10B, Brushes.Black, rect, myFormat)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

        X += rect.Width
        rect = New RectangleF(X, Y, w2p, 44)
        e.Graphics.DrawString("ΟΧΙ", MyFont10B, Brushes.Black, rect, myFormat)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

        X = e.MarginBounds.Left
        Y += rect.Height

        '>> format 1
        rect = New RectangleF(X, Y, w3p, 284)
        ' The section frames are drawn before the heading and at the heading's Y, so the heading
        ' sits inside them. The height 284 equals the row heights 66+44+22+44+44+44 = 264 plus 20.
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        X += rect.Width
        rect = New RectangleF(X, Y, w1p, 284)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        X += rect.Width
        rect = New RectangleF(X, Y, w2p, 284)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        '<< format 1

        X = e.MarginBounds.Left

        sArr = "1. Θέματα Υγείας"
        ' WriteText2p draws the section heading at the cursor, and Y then advances by intLastY to
        ' reach the first question row.
        WriteText2p(e, sArr, FReplyCount, intLastY, 1, MyFont10B, X, Y, myFormat, BlackBrush, -1, 20)
        Y += intLastY

        X = e.MarginBounds.Left
        myFormat.Alignment = StringAlignment.Near
        myFormat.LineAlignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w3p, 1.5 * 44)
        e.Graphics.DrawString("α. Αντιμετωπίζει ο/η μαθητής/τρια κάποιο πρόβλημα υγείας (εγχειρήσεις, αλλεργίες, λήψη φαρμάκων, σοβαρές/χρόνιες ασθένειες ή οποιαδήποτε μορφή αναπηρίας);", MyFont10, Brushes.Black, rect, myFormat)
        ' A row matches only when StudentHealthProblems compares unequal to ''. A null or empty
        ' value counts as No. Only the first matching row's text is printed below.
        dtRows = dtOtherInfo.Select("StudentHealthProblems<>''")
        X += rect.Width
        myFormat.Alignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w1p, 1.5 * 44)
        ' Exactly one of the two boxes is ticked: Yes when a match exists, No otherwise.
        e.Graphics.DrawString(If(dtRows.Count > 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)
        X += rect.Width
        rect = New RectangleF(X, Y, w2p, 1.5 * 44)
        e.Graphics.DrawString(If(dtRows.Count = 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)

        X = e.MarginBounds.Left
        Y += rect.Height
        myFormat.Alignment = StringAlignment.Near
        ' Free-text answer rows use top alignment so the text starts at the top of the cell.
        myFormat.LineAlignment = StringAlignment.Near
        rect = New RectangleF(X, Y, w3p, 1 * 44)
        e.Graphics.DrawString("Αν ναι, παρακαλούμε διευκρινίστε: " & If(dtRows.Count > 0, dtRows(0)("StudentHealthProblems"), ""), MyFont10, Brushes.Black, rect, myFormat)

        X = e.MarginBounds.Left
        Y += rect.Height
        myFormat.Alignment = StringAlignment.Near
        myFormat.LineAlignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w3p, 0.5 * 44)
        e.Graphics.DrawString("β. Περαιτέρω ενέργειες που πρέπει να γίνουν σε περίπτωση προβλήματος:", MyFont10, Brushes.Black, rect, myFormat)
        X += rect.Width
        myFormat.Alignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w1p, 0.5 * 44)
        ' Row β draws no Yes/No mark. Its narrow cells only advance X, and the matching contact
        ' text is printed in the row below.
        dtRows = dtOtherInfo.Select("StudentHealthProblems_Contact<>''")
        X += rect.Width
        rect = New RectangleF(X, Y, w2p, 0.5 * 44)

        X = e.MarginBounds.Left
        Y += rect.Height
        myFormat.Alignment = StringAlignment.Near
        myFormat.LineAlignment = StringAlignment.Near
        rect = New RectangleF(X, Y, w3p, 1 * 44)
        e.Graphics.DrawString(If(dtRows.Count > 0, dtRows(0)("StudentHealthProblems_Contact"), ""), MyFont10, Brushes.Black, rect, myFormat)

        X = e.MarginBounds.Left
        Y += rect.Height
        myFormat.Alignment = StringAlignment.Near
        myFormat.LineAlignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w3p, 1 * 44)
        e.Graphics.DrawString("γ. Ο/Η μαθητής/τρια παρακολουθείται από  άλλες υποστηρικτικές υπηρεσίες για θέματα υγείας (συμπεριλαμβανομένης και ψυχικής); Αν ναι, να αναφέρετε από ποιες:", MyFont10, Brushes.Black, rect, myFormat)
        X += rect.Width
        myFormat.Alignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w1p, 1 * 44)
        ' The Psycho filter drives both the boxes here and the free-text row that follows.
        dtRows = dtOtherInfo.Select("Psycho<>''")
        e.Graphics.DrawString(If(dtRows.Count > 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)
        X += rect.Width
        rect = New RectangleF(X, Y, w2p, 1 * 44)
        e.Graphics.DrawString(If(dtRows.Count = 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)

        X = e.MarginBounds.Left
        Y += rect.Height
        myFormat.Alignment = StringAlignment.Near
        myFormat.LineAlignment = StringAlignment.Near
        rect = New RectangleF(X, Y, w3p, 1 * 44)
        e.Graphics.DrawString(If(dtRows.Count > 0, dtRows(0)("Psycho"), ""), MyFont10, Brushes.Black, rect, myFormat)

        Y += rect.Height
        X = e.MarginBounds.Left
        sArr = "2. Βοηθήματα"
        ' Y is not advanced after this heading until the frames are drawn. The 196-high frames
        ' therefore start at the heading's top: 20 + 66 + 44 + 44 + 22 = 196.
        WriteText2p(e, sArr, FReplyCount, intLastY, 1, MyFont10B, X, Y, myFormat, BlackBrush, -1, 20)

        rect = New RectangleF(X, Y, w3p, 196)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        X += rect.Width
        rect = New RectangleF(X, Y, w1p, 196)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        X += rect.Width
        rect = New RectangleF(X, Y, w2p, 196)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

        ' One match result serves row α twice. The answer text is appended to the question, and
        ' the same result picks the ticked box.
        dtRows = dtOtherInfo.Select("PublicHelp_Any<>''")

        Y += intLastY
        X = e.MarginBounds.Left
        myFormat.Alignment = StringAlignment.Near
        myFormat.LineAlignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w3p, 1.5 * 44)
        e.Graphics.DrawString("α. Η οικογένεια είναι λήπτης επιδόματος/επιδομάτων από Κρατικές Υπηρεσίες; Αν ναι, κατονομάστε το είδος του επιδόματος(π.χ. επίδομα τέκνου, αναπηρίας). " & If(dtRows.Count > 0, dtRows(0)("PublicHelp_Any"), ""), MyFont10, Brushes.Black, rect, myFormat)

        X += rect.Width
        myFormat.Alignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w1p, 1.5 * 44)
        e.Graphics.DrawString(If(dtRows.Count > 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)
        X += rect.Width
        rect = New RectangleF(X, Y, w2p, 1.5 * 44)
        e.Graphics.DrawString(If(dtRows.Count = 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)

        Y += rect.Height
        X = e.MarginBounds.Left
        myFormat.Alignment = StringAlignment.Near
        myFormat.LineAlignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w3p, 1 * 44)
        e.Graphics.DrawString("β. Η οικογένεια είναι λήπτης  του Ελάχιστου Εγγυημένου Εισοδήματος;", MyFont10, Brushes.Black, rect, myFormat)
        X += rect.Width
        myFormat.Alignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w1p, 1 * 44)
        ' Only the exact value 'ΝΑΙ' ticks Yes. Any other value, including null, ticks No.
        dtRows = dtOtherInfo.Select("PublicHelp_EEE='ΝΑΙ'")
        e.Graphics.DrawString(If(dtRows.Count > 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)
        X += rect.Width
        rect = New RectangleF(X, Y, w2p, 1 * 44)
        e.Graphics.DrawString(If(dtRows.Count = 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)

        X = e.MarginBounds.Left
        Y += rect.Height
        X = e.MarginBounds.Left
        myFormat.Alignment = StringAlignment.Near
        myFormat.LineAlignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w3p, 1 * 44)
        e.Graphics.DrawString("γ. Η οικογένεια είναι λήπτης Δημοσίου Βοηθήματος από τις Υπηρεσίες Κοινωνικής μέριμνας;", MyFont10, Brushes.Black, rect, myFormat)
        X += rect.Width
        myFormat.Alignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w1p, 1 * 44)
        ' The same exact-match rule applies to Help_SocialServices.
        dtRows = dtOtherInfo.Select("Help_SocialServices='ΝΑΙ'")
        e.Graphics.DrawString(If(dtRows.Count > 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)
        X += rect.Width
        rect = New RectangleF(X, Y, w2p, 1 * 44)
        e.Graphics.DrawString(If(dtRows.Count = 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)

        X = e.MarginBounds.Left
        Y += rect.Height
        myFormat.Alignment = StringAlignment.Near
        myFormat.LineAlignment = StringAlignment.Near
        rect = New RectangleF(X, Y, w3p, 0.5 * 44)
        ' A bold reminder line inside section 2's frame, half a row (22) high.
        e.Graphics.DrawString("(Να επισυναφθούν οι σχετικές βεβαιώσεις.)", MyFont10B, Brushes.Black, rect, myFormat)

        Y += rect.Height
        X = e.MarginBounds.Left
        sArr = "3. Ειδική Αγωγή "
        WriteText2p(e, sArr, FReplyCount, intLastY, 1, MyFont10B, X, Y, myFormat, BlackBrush, -1, 20)

        X = e.MarginBounds.Left
        ' The 130-high frames enclose the heading, the 90-high question row and the note line that
        ' WriteText2p draws after it.
        rect = New RectangleF(X, Y, w3p, 130)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        X += rect.Width
        rect = New RectangleF(X, Y, w1p, 130)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        X += rect.Width
        rect = New RectangleF(X, Y, w2p, 130)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

        Y += intLastY
        X = e.MarginBounds.Left
        myFormat.Alignment = StringAlignment.Near
        myFormat.LineAlignment = StringAlignment.Near
        rect = New RectangleF(X, Y, w3p, 90)
        dtRows = dtOtherInfo.Select("Facilities<>''")
        ' The question cell is 90 high and top-aligned. The Facilities text is appended to the
        ' question and is cut with an ellipsis once it overflows.
        e.Graphics.DrawString("Ο/Η μαθητής/τρια έχει εγκριθεί από την Επαρχιακή Επιτροπή Ειδικής Αγωγής και Εκπαίδευσης για διευκολύνσεις /απαλλαγές ή/και στήριξη; Αν ναι διευκρινίστε: " & If(dtRows.Count > 0, dtRows(0)("Facilities"), ""), MyFont10, Brushes.Black, rect, myFormat)
        X += rect.Width
        myFormat.Alignment = StringAlignment.Center
        myFormat.LineAlignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w1p, 90)
        e.Graphics.DrawString(If(dtRows.Count > 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)
        X += rect.Width
        rect = New RectangleF(X, Y, w2p, 90)
        e.Graphics.DrawString(If(dtRows.Count = 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)

        Y += rect.Height
        X = e.MarginBounds.Left
        sArr = "(Να επισυναφθούν οι σχετικές βεβαιώσεις.)"
        ' The note reuses the heading routine. Y then advances by intLastY before the next
        ' heading.
        WriteText2p(e, sArr, FReplyCount, intLastY, 1, MyFont10B, X, Y, myFormat, BlackBrush, -1, 20)

        Y += intLastY
        X = e.MarginBounds.Left
        sArr = "4. Άλλα"
        WriteText2p(e, sArr, FReplyCount, intLastY, 1, MyFont10B, X, Y, myFormat, BlackBrush, -1, 20)

        X = e.MarginBounds.Left
        ' Frame height 88 covers the heading plus the 68-high question row (20 + 68).
        rect = New RectangleF(X, Y, w3p, 2 * 44)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        X += rect.Width
        rect = New RectangleF(X, Y, w1p, 2 * 44)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        X += rect.Width
        rect = New RectangleF(X, Y, w2p, 2 * 44)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

        Y += intLastY
        X = e.MarginBounds.Left
        myFormat.Alignment = StringAlignment.Near
        myFormat.LineAlignment = StringAlignment.Near
        rect = New RectangleF(X, Y, w3p, 68)
        dtRows = dtOtherInfo.Select("OtherProblems<>''")
        ' Answer text in OtherProblems both extends the question and ticks Yes. A null or empty
        ' value ticks No.
        e.Graphics.DrawString("Αντιμετωπίζει η οικογένεια άλλου είδους δυσκολίες ή προβλήματα;  Αν επιθυμείτε, μπορείτε να αναφερθείτε εδώ συνοπτικά: " & If(dtRows.Count > 0, dtRows(0)("OtherProblems"), ""), MyFont10, Brushes.Black, rect, myFormat)
        X += rect.Width
        myFormat.Alignment = StringAlignment.Center
        myFormat.LineAlignment = StringAlignment.Center
        rect = New RectangleF(X, Y, w1p, 68)
        e.Graphics.DrawString(If(dtRows.Count > 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)
        X += rect.Width
        rect = New RectangleF(X, Y, w2p, 68)
        e.Graphics.DrawString(If(dtRows.Count = 0, "☑", "□"), MyFont10, Brushes.Black, rect, myFormat)

        X = e.MarginBounds.Left
        Y += rect.Height
        myFormat.Alignment = StringAlignment.Near
        myFormat.LineAlignment = StringAlignment.Center
        ' The notice spans 48*intCount, which can differ slightly from the margin width. For width
        ' 700 it is 48*15 = 720.
        rect = New RectangleF(X, Y, 48 * intCount, 1 * 44)
        e.Graphics.DrawString("Τα πιο πάνω στοιχεία θα τυγχάνουν διαχείρισης εκ μέρους του σχολείου, σύμφωνα με τις Πρόνοιες του εν ισχύει Περί Προστασίας Δεδομένων Προσωπικού Χαρακτήρα Νόμου του 2001.", MyFont10B, Brushes.Black, rect, myFormat)

        ' SumRowHeight is the bottom of the notice row, and the signature block starts there. The
        ' value is rounded to Integer on assignment.
        SumRowHeight = Y + rect.Height
        X = e.MarginBounds.Left
        ' The outer border runs from the top margin down to the top of the notice. It frames every
        ' question section but leaves the notice row outside.
        rect = New RectangleF(X, e.MarginBounds.Top, e.MarginBounds.Width, Y - e.MarginBounds.Top)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

        Dim dtCustomFields As DataTable
        Dim hasCustomFields As Boolean = False
        ' This fetches the student's custom-field answers. Only enabled fields are included, in
        ' CustomFieldOrder order. Rows whose code has no matching field definition are dropped by
        ' the inner join.
        strSQL = "SELECT tblRegistration_OtherInfo.CustomFieldCode, CustomFieldAns, CustomFieldLongText " &
          "FROM tblRegistration_OtherInfo JOIN tblRegistration_CustomFields ON tblRegistration_OtherInfo.CustomFieldCode=tblRegistration_CustomFields.CustomFieldCode " &
          "WHERE CustomFieldEnabled=1 AND AM='" & Replace(strStudentAM, "'", "''") & "' ORDER BY CustomFieldOrder"
        dtCustomFields = RunSqlAccessR(strSQL, -10, 0)
        hasCustomFields = dtCustomFields.Rows.Count > 0

        ' The signature and date block is drawn on this page only when the student has no enabled
        ' custom-field answers.
        If hasCustomFields = False Then
            X = e.MarginBounds.Left
            Y = SumRowHeight
            myFormat.Alignment = StringAlignment.Center
            myFormat.LineAlignment = StringAlignment.Center
            ' The signature area uses three columns of 16*intCount each, with the middle one left
            ' blank as a gap. For intCount 15 each column is 240 wide.
            rect = New RectangleF(X, Y, 16 * intCount, 1 * 44 / 2)
            e.Graphics.DrawString("Υπογραφή Πατέρα/Κηδεμόνα", MyFont10, Brushes.Black, rect, myFormat)
            X += rect.Width
            rect = New RectangleF(X, Y, 16 * intCount, 1 * 44 / 2)
            X += rect.Width
            rect = New RectangleF(X, Y, 16 * intCount, 1 * 44 / 2)
            e.Graphics.DrawString("Υπογραφή Μητέρας/Κηδεμόνα", MyFont10, Brushes.Black, rect, myFormat)

            X = e.MarginBounds.Left
            Y += rect.Height
            myFormat.Alignment = StringAlignment.Center
            ' Bottom alignment puts each underscore line at the foot of its 44-high cell, leaving
            ' room above it to sign.
            myFormat.LineAlignment = StringAlignment.Far
            rect = New RectangleF(X, Y, 16 * intCount, 1 * 44)
            e.Graphics.DrawString("_____________________________", MyFont10, Brushes.Black, rect, myFormat)
            X += rect.Width
            rect = New RectangleF(X, Y, 16 * intCount, 1 * 44)
            X += rect.Width
            rect = New RectangleF(X, Y, 16 * intCount, 1 * 44)
            e.Graphics.DrawString("_____________________________", MyFont10, Brushes.Black, rect, myFormat)
            Y += rect.Height

            X = e.MarginBounds.Left
            rect = New RectangleF(X, Y, 16 * intCount, 1 * 44)
            ' The date comes from GetDateTimeFromSQLServer. The "ddd" part gives the abbreviated
            ' day name in the current culture.
            e.Graphics.DrawString("Ημερομηνία: " & GetDateTimeFromSQLServer().ToString("ddd, dd MM yyyy"), MyFont10, Brushes.Black, rect, myFormat)
        End If

        ' PageNo is incremented and HasMorePages set to True, so the print document raises
        ' PrintPage again. The handler can then route the next call by the new PageNo.
        PageNo += 1
        e.HasMorePages = True

        Finally
            ' DisposeAll releases every font created above, whether the method returns normally,
            ' exits early or throws.
            DisposeAll(FBold, MyFont18, MyFont18B, MyFont16B, MyFont14B, MyFont14, MyFont12B, MyFont10, MyFont10B, MyFont11, MyFont11B, MyFont10BI, MyFont8B, MyFontBold14Underline, MyFontBoldUnderline, MyFontPlain, MyFontPlain9)
        End Try

    End Sub

End Class
