' Draws the first page of a student's record card onto the print page passed in by a PrintPage
' handler. It loads the student row by _StudentID, the other-info rows keyed by that row's AM
' value, and the school name, logo and layout flags from Settings. It then paints, top to bottom,
' a framed header block with logo, school name and photo, the student's identity and contact rows,
' and a three-column parents table. Two vertical cursors are used: Y follows the page flow and
' Yvalue follows a second flow or the top of a row, while one StringFormat is mutated and shared
' by every draw call. The routine ends by advancing PageNo and asking for another page, and all
' fonts are released through DisposeAll on both of its exits.
Imports System.IO
Imports System.Math
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paints the whole page in one pass using e.Graphics and e.MarginBounds; every coordinate is
    ''' absolute page units measured from the margin rectangle, so changing the printer margins
    ''' shifts and resizes the whole layout.
    ''' </summary>
    Private Sub PrintCard2018_lim_Page1(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' X is the horizontal cursor; most label/value pairs are laid out by drawing the label,
        ' adding LabelWidth to X and drawing the value at the new X.
        Dim X As Single = e.MarginBounds.Left
        Dim FontSize As Integer = 12
        Dim FontName As String = "Arial"
        Dim NormalStyle As FontStyle = FontStyle.Regular
        Dim BoldStyle As FontStyle = FontStyle.Bold
        Dim UnderlineStyle As FontStyle = FontStyle.Underline Or FontStyle.Bold
        Dim Y As Single = e.MarginBounds.Top
        ' Yvalue is a second vertical cursor: beside the photo it tracks the text rows while Y
        ' tracks the photo's bottom, and later it holds the top of a row so a vertical divider can
        ' be drawn down to Y.
        Dim Yvalue As Integer = 0
        Dim Width As Single = 0
        ' Every Font created here is passed to DisposeAll at both exits, so a new font added to
        ' this list must also be added to both DisposeAll calls.
        Dim MyFont As New Font(FontName, FontSize, BoldStyle)
        Dim TitleFont As New Font("Arial", 18, FontStyle.Regular)
        Dim TitleBoldFont As New Font("Arial", 18, FontStyle.Bold)
        Dim SchoolNameFont As New Font("Arial", 16, FontStyle.Bold)
        Dim CaptionFont As New Font("Arial", 14, FontStyle.Bold)
        Dim CaptionFont2 As New Font("Arial", 14, FontStyle.Regular)
        Dim CaptionFont3 As New Font("Arial", 12, FontStyle.Bold)
        Dim DataFontRegular10 As New Font("Arial", 10, FontStyle.Regular)
        Dim DataFont10 As New Font("Arial", 10, FontStyle.Bold)
        Dim DataFont11 As New Font("Arial", 11, FontStyle.Regular)
        Dim DataBoldFont11 As New Font("Arial", 11, FontStyle.Bold)
        Dim CaptionFont10 As New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)
        Dim CaptionFont8 As New Font("Arial", 8, FontStyle.Bold)
        Dim TitleBoldUnderlineFont As New Font(FontName, FontSize + 10, UnderlineStyle)
        Dim BoldUnderlineFont As New Font(FontName, FontSize, UnderlineStyle)
        Dim NormalFont As New Font(FontName, FontSize, NormalStyle)
        Dim SmallerNormalFont As New Font(FontName, FontSize - 3, NormalStyle)
        Dim myBrush As Brush = Brushes.Black
        Dim IsUnderline As Integer = 1
        ' This single StringFormat is shared by all DrawString and WriteText2p calls below and its
        ' Alignment is changed repeatedly, so each block sets the alignment it needs before
        ' drawing instead of relying on the previous block. LineLimit stops a partly visible line
        ' from being drawn, and EllipsisCharacter cuts overlong text with an ellipsis inside its
        ' rectangle.
        Dim CenterFormat As New StringFormat(StringFormatFlags.LineLimit)
        CenterFormat.Trimming = StringTrimming.EllipsisCharacter
        CenterFormat.LineAlignment = StringAlignment.Center
        Dim dt, dt1, dt2 As DataTable
        Dim dr() As DataRow = Nothing
        Dim sql As String
        ' The student row is fetched by ID, and every later field read uses dt.Rows(0), so the
        ' method depends on this query returning a row.
        sql = "SELECT * FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        dt = RunSqlAccessR(sql)
        Dim AM As String
        ' AM from the student row is the key that links the other tables queried next.
        AM = dt.Rows(0).Item("AM")
        ' Single quotes are doubled so the AM value stays inside the SQL string literal; for
        ' example a value O'N becomes O''N in the query text.
        sql = "SELECT * FROM tblRegistration_OtherInfo WHERE AM='" & AM.Replace("'", "''") & "'"
        dt1 = RunSqlAccessR(sql)
        sql = "SELECT * FROM tblRegistration_Registration WHERE AM='" & AM.Replace("'", "''") & "'"
        dt2 = RunSqlAccessR(sql)
        Dim PrintRegSep As Boolean = False
        Dim PrintAM As Boolean = True
        sql = "SELECT PrintRegSep, PrintAM FROM Settings"
        Dim dtS = RunSqlAccessR(sql)
        ' PrintRegSep becomes True only when Settings has a row, the column is not null and its
        ' value is truthy; otherwise it stays False.
        If dtS.Rows.Count > 0 AndAlso Not IsDBNull(dtS.Rows(0).Item("PrintRegSep")) Then
            If dtS.Rows(0).Item("PrintRegSep") Then PrintRegSep = True
        End If
        ' PrintAM starts as True and is replaced by the stored value only when Settings has a
        ' non-null entry, so a missing setting behaves as True.
        If dtS.Rows.Count > 0 AndAlso Not IsDBNull(dtS.Rows(0).Item("PrintAM")) Then
            PrintAM = dtS.Rows(0).Item("PrintAM")
        End If



        ' The integer assignment rounds the division; with a margin width of 650 the quotient
        ' 13.54 gives 14.
        Dim maxLabelWidth As Integer = e.MarginBounds.Width / 48

        sql = "SELECT SchoolName FROM Settings"
        Dim dtSch As DataTable = RunSqlAccessR(sql)
        ' Without a Settings row there is no school name for the header, so the user is told to
        ' set the school name and school year first and the page is abandoned.
        If dtSch.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            ' Fonts and the StringFormat are released before leaving early; HasMorePages is still
            ' false at this point, so the print job ends after this page.
            DisposeAll(MyFont, TitleFont, TitleBoldFont, SchoolNameFont, CaptionFont, CaptionFont2, CaptionFont3, DataFontRegular10, DataFont10, DataFont11, DataBoldFont11, CaptionFont10, CaptionFont8, TitleBoldUnderlineFont, BoldUnderlineFont, NormalFont, SmallerNormalFont, CenterFormat)
            Exit Sub
        End If

        Dim LineStart As Integer = 0
        Dim LabelWidth As Integer = 0
        Dim OutStr As String = ""

        ' Fixed photo box size: index 0 is the width (138) and index 1 the height (179) of the
        ' frame drawn at the right edge of the margins.
        Dim MinMaxWidthHeigth As Integer() = {138, 179}

        ' For the logo only index 1 (60) is used as the target height, and index 0 is the width
        ' held back from the margin width when the logo's width is capped.
        Dim MinMaxWidthHeigth_Logo As Integer() = {60, 60}

        Yvalue = Y

        X = e.MarginBounds.Left


        ' Default logo size and right edge, used only if no logo image is stored.
        Dim LogoHeight As Integer = 100
        Dim rightLeft As Integer = X + LogoHeight
        Dim LogoRect As New RectangleF(X, Y, LogoHeight, LogoHeight)

        sql = "SELECT SchoolLogo FROM Settings"
        Dim dtIm As DataTable = RunSqlAccessR(sql)
        ' The logo is read from the first Settings row and drawn only when the column holds a
        ' non-null byte array.
        If Not IsDBNull(dtIm.Rows(0).Item("SchoolLogo")) Then
            Dim imgBuffer = DirectCast(dtIm.Rows(0).Item("SchoolLogo"), Byte())
            If imgBuffer IsNot Nothing Then
                Using imageStream As New MemoryStream(imgBuffer, 0, imgBuffer.Length)
                    imageStream.Write(imgBuffer, 0, imgBuffer.Length)
                    Using logoImage As Image = Image.FromStream(imageStream, True)
                    ' The rectangle starts at the image's own pixel size and is then resized in
                    ' three passes to bring its height to about 60 while keeping its aspect ratio.
                    LogoRect = New RectangleF(X, Y, logoImage.Width, logoImage.Height)
                    Dim LogoRectHeigth As Double = LogoRect.Height
                    Dim LogoRectWidth As Double = LogoRect.Width
                    ' First pass shrinks both sides by 1% a step until the height is at most 60;
                    ' for a 300x200 image this takes 120 steps and gives about 89.8x59.9.
                    Do While LogoRectHeigth > MinMaxWidthHeigth_Logo(1)
                        LogoRectHeigth = LogoRectHeigth * 0.99
                        LogoRectWidth = LogoRectWidth * 0.99
                    Loop
                    ' Assigning the Double to Integer rounds it, so 89.8x59.9 becomes 90x60.
                    Dim LogoRectHeigthToInt As Integer = LogoRectHeigth
                    Dim LogoRectWidthToInt As Integer = LogoRectWidth
                    LogoRect = New RectangleF(X, Y, LogoRectWidthToInt, LogoRectHeigthToInt)
                    LogoRectHeigth = LogoRect.Height
                    LogoRectWidth = LogoRect.Width
                    ' Second pass grows both sides by 1% a step while the height is below 60; a
                    ' 40-pixel-high image needs 41 steps and ends at about 60.2, and a height
                    ' already at 60 skips the loop.
                    Do While LogoRectHeigth < MinMaxWidthHeigth_Logo(1)
                        LogoRectHeigth = LogoRectHeigth * 1.01
                        LogoRectWidth = LogoRectWidth * 1.01
                    Loop
                    LogoRectHeigthToInt = LogoRectHeigth
                    LogoRectWidthToInt = LogoRectWidth
                    LogoRect = New RectangleF(X, Y, LogoRectWidthToInt, LogoRectHeigthToInt)
                    LogoRectHeigth = LogoRect.Height
                    LogoRectWidth = LogoRect.Width
                    ' Third pass shrinks again while the width exceeds the margin width less 60,
                    ' so a very wide logo is narrowed even if that takes its height below 60.
                    Do While LogoRectWidth > e.MarginBounds.Width - MinMaxWidthHeigth_Logo(0)
                        LogoRectHeigth = LogoRectHeigth * 0.99
                        LogoRectWidth = LogoRectWidth * 0.99
                    Loop

                    LogoRectHeigthToInt = LogoRectHeigth
                    LogoRectWidthToInt = LogoRectWidth
                    LogoRect = New RectangleF(X, Y, LogoRectWidthToInt, LogoRectHeigthToInt)
                    ' rightLeft records the logo's right edge measured from the left margin.
                    rightLeft = LogoRect.Width + e.MarginBounds.Left
                    ' The logo is drawn at the top-left margin corner, and the school name, drawn
                    ' later across the full width, sits in the same band.
                    e.Graphics.DrawImage(logoImage, LogoRect)
                    End Using
                End Using
            End If
        End If

        X = e.MarginBounds.Left
        Y = e.MarginBounds.Top

        ' The outer frame runs from the top margin down to a fixed page position of 609; with a
        ' top margin of 100 its height is 509.
        Dim CenterRect As New RectangleF(X, Y, e.MarginBounds.Width, 609 - e.MarginBounds.Top)

        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)


        CenterFormat.LineAlignment = StringAlignment.Center
        CenterFormat.Alignment = StringAlignment.Near

        X = e.MarginBounds.Left
        Y = e.MarginBounds.Top

        CenterFormat.Alignment = StringAlignment.Center

        ' School name band, 40 units tall and centred across the margin width.
        CenterRect = New RectangleF(X, Y, e.MarginBounds.Width, 40)
        e.Graphics.DrawString(dtSch.Rows(0).Item("SchoolName"), SchoolNameFont, Brushes.Black, CenterRect, CenterFormat)
        Y += CenterRect.Height

        X = e.MarginBounds.Left
        CenterRect = New RectangleF(X, Y, e.MarginBounds.Width, 20)
        ' Subtitle line, 20 units tall, still centred because Alignment was set to Center above.
        e.Graphics.DrawString("ΑΤΟΜΙΚΟ ΔΕΛΤΙΟ ΜΑΘΗΤΗ/ΤΡΙΑΣ", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        Y += CenterRect.Height

        ' Section headers and field rows are left-aligned, vertically centred in their rectangles.
        CenterFormat.Alignment = StringAlignment.Near
        CenterFormat.LineAlignment = StringAlignment.Center

        CenterRect = New RectangleF(X, Y, e.MarginBounds.Width, 20)
        ' The gray fill is painted before the text and border so the caption and outline stay
        ' visible on top of it.
        e.Graphics.FillRectangle(Brushes.LightGray, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        e.Graphics.DrawString("Α. ΣΤΟΙΧΕΙΑ ΜΑΘΗΤΗ/ΜΑΘΗΤΡΙΑΣ:", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)

        Y += CenterRect.Height
        ' From here Yvalue carries the text rows to the left of the photo while Y stays at the top
        ' of the photo box.
        Yvalue = Y

        ' Photo box flush with the right margin: with a right margin at 750 it spans x 612 to 750
        ' and is 179 tall.
        CenterRect = New RectangleF(e.MarginBounds.Right - MinMaxWidthHeigth(0), Y, MinMaxWidthHeigth(0), MinMaxWidthHeigth(1))
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        sql = "SELECT Photo FROM Students WHERE AM=" & AM
        Dim dtImgStu As DataTable = RunSqlAccessR(sql)
        ' The stored photo is stretched into the fixed 138x179 box whatever its own proportions;
        ' with no photo a centred caption is printed in the box instead.
        If dtImgStu.Rows.Count > 0 AndAlso Not IsDBNull(dtImgStu.Rows(0).Item("Photo")) Then
            Dim imgBuffer = DirectCast(dtImgStu.Rows(0).Item("Photo"), Byte())
            If imgBuffer IsNot Nothing Then
                Using imageStream As New MemoryStream(imgBuffer, 0, imgBuffer.Length)
                    imageStream.Write(imgBuffer, 0, imgBuffer.Length)
                    Using photoImage As Image = Image.FromStream(imageStream, True)
                        e.Graphics.DrawImage(photoImage, CenterRect)
                    End Using
                End Using
            End If
        Else
            CenterFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString("ΦΩΤΟΓΡΑΦΙΑ", DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
            ' Alignment is put back to Near so the following label rows are left-aligned.
            CenterFormat.Alignment = StringAlignment.Near

        End If
        ' Y now marks the bottom of the photo box, the place where the rule under this block is
        ' drawn.
        Y += CenterRect.Height

        ' The rows beside the photo pass 45 as the last WriteText2p argument; from the
        ' arrival-year row on, 20 is passed.
        Dim nXXMax1 = 45
        OutStr = "Αρ. Δελτίου Ταυτότητας: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, X, Yvalue, CenterFormat, myBrush, , nXXMax1)
        ' The label and value are drawn as two calls, and the value's X comes from adding the
        ' LabelWidth left by the label call.
        X += LabelWidth
        OutStr = dt.Rows(0).Item("ID")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, X, Yvalue, CenterFormat, myBrush, , nXXMax1)
        X += LabelWidth
        ' The registry-number text starts at page x 350 or later, after the ID value, whichever is
        ' further right.
        X = Max(350, X)
        CenterFormat.Alignment = StringAlignment.Far
        OutStr = "Αρ. Μητρώου μαθητή/τριας: " & dt.Rows(0).Item("AM")
        ' Right-aligned into the space between X and the photo's left edge; with left 100, width
        ' 650 and X 350 the width is 650 - 138 - 350 + 100 = 262, ending at x 612.
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, X, Yvalue, CenterFormat, myBrush, e.MarginBounds.Width - MinMaxWidthHeigth(0) - X + e.MarginBounds.Left, nXXMax1)
        ' The row advance uses the LineStart from the last call in the row.
        Yvalue += LineStart

        CenterFormat.Alignment = StringAlignment.Near
        X = e.MarginBounds.Left

        OutStr = "Αρ. Διαβατηρίου (για υπηκόους ξένων χωρών): "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, X, Yvalue, CenterFormat, myBrush, , nXXMax1)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("Passport")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, X, Yvalue, CenterFormat, myBrush, , nXXMax1)
        Yvalue += LineStart
        X = e.MarginBounds.Left

        OutStr = "Αρ.  Αιτητή Διεθνούς Προστασίας (ARC): "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, X, Yvalue, CenterFormat, myBrush, , nXXMax1)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("ARC").ToString
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, X, Yvalue, CenterFormat, myBrush, , nXXMax1)
        Yvalue += LineStart
        nXXMax1 = 20
        X = e.MarginBounds.Left
        OutStr = "Έτος άφιξης στην Κύπρο: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, X, Yvalue, CenterFormat, myBrush, , nXXMax1)
        X += LabelWidth
        ' An arrival year stored as 0 is printed as an empty value.
        OutStr = If(dt.Rows(0).Item("ArrivalYear") = 0, "", dt.Rows(0).Item("ArrivalYear"))
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, X, Yvalue, CenterFormat, myBrush, , nXXMax1)
        X += LabelWidth
        ' The refugee-number pair shares the arrival-year row and starts at x 350 or later, as the
        ' registry number above does.
        X = Max(350, X)
        OutStr = "Αρ. Πολιτικού Πρόσφυγα: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, X, Yvalue, CenterFormat, myBrush, , nXXMax1)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("PoliticalRefugeeNo").ToString
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, X, Yvalue, CenterFormat, myBrush, , nXXMax1)
        Yvalue += LineStart
        X = e.MarginBounds.Left
        OutStr = "(στην περίπτωση αλλοδαπού/ής μαθητή/τριας)"
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, X, Yvalue, CenterFormat, myBrush, , nXXMax1)
        Yvalue += LineStart
        ' The rule is drawn at Y, the bottom of the photo box, not at Yvalue where the text rows
        ' ended.
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, Y, e.MarginBounds.Left + e.MarginBounds.Width, Y)

        X = e.MarginBounds.Left
        ' Name block: a full-width 120-unit frame with a half-width frame over it, giving a left
        ' column for surnames and a right column for first names.
        CenterRect = New RectangleF(X, Y, e.MarginBounds.Width, 120)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        CenterRect = New RectangleF(X, Y, e.MarginBounds.Width / 2, 120)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)

        Y += 10
        CenterFormat.Alignment = StringAlignment.Near
        OutStr = "Επώνυμο: "
        ' X and Y are Single and are converted to Integer before being passed to WriteText2p.
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("LastName")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)

        ' Right-hand column start: with left 100 and width 650 this is 425.
        X = e.MarginBounds.Width / 2 + e.MarginBounds.Left
        OutStr = "Όνομα: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("FirstName")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)

        X = e.MarginBounds.Left
        Y += LineStart

        OutStr = "(Ελληνικοί χαρακτήρες)"
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)

        X = e.MarginBounds.Width / 2 + e.MarginBounds.Left
        OutStr = "(Ελληνικοί χαρακτήρες)"
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        ' Extra space before the second name row, which holds the names in Roman characters.
        Y += 20

        X = e.MarginBounds.Left
        Y += LineStart
        Y += 10
        OutStr = "Επώνυμο: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("LastNameRoman")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)

        X = e.MarginBounds.Width / 2 + e.MarginBounds.Left
        OutStr = "Όνομα: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("FirstNameRoman")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)

        X = e.MarginBounds.Left
        Y += LineStart
        OutStr = "(Ρομανικοί χαρακτήρες)"
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)

        X = e.MarginBounds.Width / 2 + e.MarginBounds.Left
        OutStr = "(Ρομανικοί χαρακτήρες)"
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X = e.MarginBounds.Left
        Y += LineStart
        ' Birthplace and birth date sit in a 40-unit frame split into two halves like the name
        ' block.
        CenterRect = New RectangleF(X, Y, e.MarginBounds.Width, 40)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        CenterRect = New RectangleF(X, Y, e.MarginBounds.Width / 2, 40)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)

        ' The text row starts 20 units into the 40-unit frame.
        Y += 20
        OutStr = "Τόπος γέννησης: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("BirthPlace")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)

        X = e.MarginBounds.Width / 2 + e.MarginBounds.Left
        OutStr = "Ημερομηνία Γέννησης: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        ' The birth date is formatted with the current culture as full weekday, two-digit day,
        ' abbreviated month and four-digit year.
        OutStr = CDate(dt.Rows(0).Item("DateOfBirth")).ToString("dddd, dd MMM yyyy")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)

        Y += LineStart

        X = e.MarginBounds.Left
        Y += 10
        OutStr = "Διεύθυνση Διαμονής: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("HomeAddress")
        ' The address value gets the rest of the line up to the right margin, and it is the only
        ' label-value call here that passes 2 instead of 1 as the fifth argument.
        WriteText2p(e, OutStr, LabelWidth, LineStart, 2, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)

        Y += LineStart

        X = e.MarginBounds.Left

        OutStr = "Δήμος/Κοινότητα/Χωριό: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("TownVillage")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)

        ' The postal code starts 50 units past the town value or at x 450, whichever is further
        ' right.
        X += LabelWidth + 50
        X = Max(450, X)
        OutStr = "Ταχ. Τομέας: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("PostalCode")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth

        Y += LineStart
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, Y, e.MarginBounds.Left + e.MarginBounds.Width, Y)


        ' Yvalue keeps the top of the phone row so the vertical divider at mid-width can be drawn
        ' from it down to the row's bottom.
        Yvalue = Y
        Y += 10
        X = e.MarginBounds.Left

        OutStr = "Τηλ. οικίας: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("HomeLandLine")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X = e.MarginBounds.Width / 2 + e.MarginBounds.Left
        ' rightLeft is reused here as the x of the mid-width divider, replacing the logo edge
        ' stored earlier.
        rightLeft = X
        OutStr = "Αρ. Κινητού Τηλ.: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("StMobNo")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)

        Y += LineStart
        ' The divider is drawn after Y has been advanced so it spans the full height of the row.
        e.Graphics.DrawLine(Pens.Black, rightLeft, Yvalue, rightLeft, Y)
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, Y, e.MarginBounds.Left + e.MarginBounds.Width, Y)


        Yvalue = Y
        Y += 10
        X = e.MarginBounds.Left

        OutStr = "Θρήσκευμα: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("ReligiousStatus")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X = e.MarginBounds.Width / 2 + e.MarginBounds.Left
        rightLeft = X
        OutStr = "Υπηκοότητα: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        OutStr = dt.Rows(0).Item("Citizenship")
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)

        Y += LineStart
        e.Graphics.DrawLine(Pens.Black, rightLeft, Yvalue, rightLeft, Y)
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, Y, e.MarginBounds.Left + e.MarginBounds.Width, Y)


        X = e.MarginBounds.Left

        ' A 30-unit frame for the native-language row; Yvalue keeps its bottom edge.
        CenterRect = New RectangleF(X, Y, e.MarginBounds.Width, 30)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        Yvalue = Y + CenterRect.Height
        Y += 10

        OutStr = "Μητρική γλώσσα/γλώσσες: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        X += LabelWidth
        ' Only other-info rows whose StudentNativeLanguage is not an empty string are listed.
        dr = dt1.Select("StudentNativeLanguage <>''")
        Dim targetLine As String = ""
        For Each drow In dr
            targetLine += drow("StudentNativeLanguage") & ", "
        Next
        ' The trailing ", " is cut off; for two languages A and B the text A, B, becomes A, B, and
        ' with no rows the value stays empty.
        If dr.Count > 0 Then targetLine = Strings.Left(targetLine, targetLine.Length - 2)

        OutStr = targetLine
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, , 20)
        Y += LineStart
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, Y, e.MarginBounds.Left + e.MarginBounds.Width, Y)

        Y += 20

        X = e.MarginBounds.Left
        ' The frame reaches the bottom margin, since Y plus (Height - Y + Top) equals
        ' MarginBounds.Bottom.
        CenterRect = New RectangleF(X, Y, e.MarginBounds.Width, e.MarginBounds.Height - Y + e.MarginBounds.Top)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)

        ' The three columns take 12, 10 and 10 thirty-seconds of the width; with 650 this gives
        ' 244, 203 and 203 after rounding, which add up to the full 650.
        Dim nMaxColumnWidth1 As Integer = e.MarginBounds.Width * 12 / 32
        Dim nMaxColumnWidth2 As Integer = e.MarginBounds.Width * 10 / 32
        Dim nMaxColumnWidth3 As Integer = e.MarginBounds.Width * 10 / 32
        Dim nMaxRowHeigth = 32
        X = e.MarginBounds.Left
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth)
        e.Graphics.FillRectangle(Brushes.LightGray, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)

        OutStr = "Β. Στοιχεία Γονέων/Κηδεμόνων:"
        ' The section header is drawn in the first column; the father and mother headers after it
        ' are centred in their columns.
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , nMaxRowHeigth)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, nMaxRowHeigth)
        e.Graphics.FillRectangle(Brushes.LightGray, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        CenterFormat.Alignment = StringAlignment.Center
        OutStr = "Πατέρας/Κηδεμόνας"
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , nMaxRowHeigth)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, nMaxRowHeigth)
        e.Graphics.FillRectangle(Brushes.LightGray, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        CenterFormat.Alignment = StringAlignment.Center
        OutStr = "Μητέρα/Κηδεμόνας"
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , nMaxRowHeigth)
        Y += CenterRect.Height


        X = e.MarginBounds.Left
        ' Each parents-table row draws the label in column 1 and the father and mother values in
        ' columns 2 and 3, framing each cell after its text.
        CenterFormat.Alignment = StringAlignment.Near
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth)
        e.Graphics.DrawString("Επώνυμο:", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("FatherLastName"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("MotherLastName"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X = e.MarginBounds.Left
        Y += CenterRect.Height
        CenterFormat.Alignment = StringAlignment.Near
        CenterFormat.LineAlignment = StringAlignment.Center
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth)
        e.Graphics.DrawString("Όνομα:", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("FatherName"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("MotherName"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        ' The origin row is 40 tall so its label cell can hold a bold caption and an example line
        ' of 20 units each.
        nMaxRowHeigth = 40
        X = e.MarginBounds.Left
        Y += CenterRect.Height
        CenterFormat.Alignment = StringAlignment.Near
        CenterFormat.LineAlignment = StringAlignment.Center
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth / 2)
        e.Graphics.DrawString("Κοινότητα/Πόλη Καταγωγής:", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        Y += CenterRect.Height
        X = e.MarginBounds.Left
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth / 2)
        e.Graphics.DrawString("(π.χ. Λευκωσία, Λεμεσός, Πάφος, κλπ)", DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        ' Y is moved back up to the row top so the father and mother cells start level with the
        ' label cell.
        Y -= CenterRect.Height

        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("F_Origin_Town"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("M_Origin_Town"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        ' The refugee row is 72 tall: a 24-unit caption on top and a 48-unit note below it in the
        ' label cell.
        nMaxRowHeigth = 72
        X = e.MarginBounds.Left
        Y += CenterRect.Height
        CenterFormat.Alignment = StringAlignment.Near
        CenterFormat.LineAlignment = StringAlignment.Center
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth / 3)
        e.Graphics.DrawString("Εκτοπισμένος (NAI/OXI):", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        Y += CenterRect.Height
        X = e.MarginBounds.Left
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, 2 * nMaxRowHeigth / 3)
        e.Graphics.DrawString("(Aν ναι, δηλώστε από πού (Κοινότητα/Πόλη) και Αρ. Προσφυγικής Ταυτότητας)", DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        Y += CenterRect.Height
        ' After the 24 + 48 units of the two label lines, subtracting 72 returns Y to the row top
        ' for the value cells.
        Y -= nMaxRowHeigth

        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, nMaxRowHeigth)
        ' A flag of 0 prints the NO text; any other value prints YES with the place and refugee ID
        ' on two more lines, which is why this row is 72 tall.
        e.Graphics.DrawString(If(dt.Rows(0).Item("FatherRefugee") = 0, "ΟΧΙ", "ΝΑΙ" & vbCrLf & dt.Rows(0).Item("FatherRefugee_From").ToString & vbCrLf & dt.Rows(0).Item("FatherRefugee_ID").ToString), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, nMaxRowHeigth)
        e.Graphics.DrawString(If(dt.Rows(0).Item("MotherRefugee") = 0, "ΟΧΙ", "ΝΑΙ" & vbCrLf & dt.Rows(0).Item("MotherRefugee_From").ToString & vbCrLf & dt.Rows(0).Item("MotherRefugee_ID").ToString), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        ' The remaining rows of the table are 20 units tall.
        nMaxRowHeigth = 20
        X = e.MarginBounds.Left
        Y += CenterRect.Height
        CenterFormat.Alignment = StringAlignment.Near
        CenterFormat.LineAlignment = StringAlignment.Center
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth)
        e.Graphics.DrawString("Γλώσσα επικοινωνίας με το παιδί:", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("FatherCommunicationLanguage"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("MotherCommunicationLanguage"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        Y += CenterRect.Height
        X = e.MarginBounds.Left
        CenterFormat.Alignment = StringAlignment.Near
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth)
        e.Graphics.DrawString("Επάγγελμα:", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("F_Profession"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("M_Profession"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X = e.MarginBounds.Left
        Y += CenterRect.Height
        CenterFormat.Alignment = StringAlignment.Near
        CenterFormat.LineAlignment = StringAlignment.Center
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth)
        e.Graphics.DrawString("Διεύθυνση Εργασίας: ", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("F_WorkAddress"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("M_WorkAddress"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X = e.MarginBounds.Left
        Y += CenterRect.Height
        CenterFormat.Alignment = StringAlignment.Near
        CenterFormat.LineAlignment = StringAlignment.Center
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth)
        e.Graphics.DrawString("Ηλεκτρονική Διεύθυνση: ", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("F_Email"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("M_Email"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X = e.MarginBounds.Left
        Y += CenterRect.Height
        CenterFormat.Alignment = StringAlignment.Near
        CenterFormat.LineAlignment = StringAlignment.Center
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth)
        e.Graphics.DrawString("Τηλέφωνα", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, nMaxRowHeigth)
        ' The phone heading row leaves the father and mother cells empty; the numbers follow in
        ' the three rows below it.
        e.Graphics.DrawString("", DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, nMaxRowHeigth)
        e.Graphics.DrawString("", DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X = e.MarginBounds.Left
        Y += CenterRect.Height
        CenterFormat.Alignment = StringAlignment.Near
        CenterFormat.LineAlignment = StringAlignment.Center
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth)
        e.Graphics.DrawString("1. Οικίας: ", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("FatherHomePhone"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("MotherHomePhone"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X = e.MarginBounds.Left
        Y += CenterRect.Height
        CenterFormat.Alignment = StringAlignment.Near
        CenterFormat.LineAlignment = StringAlignment.Center
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth)
        e.Graphics.DrawString("2. Κινητό: ", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("F_MobPhone"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("M_MobPhone"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X = e.MarginBounds.Left
        Y += CenterRect.Height
        CenterFormat.Alignment = StringAlignment.Near
        CenterFormat.LineAlignment = StringAlignment.Center
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, nMaxRowHeigth)
        e.Graphics.DrawString("3. Εργασίας: ", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("F_WorkPhone"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("M_WorkPhone"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        Y += CenterRect.Height
        X = e.MarginBounds.Left
        Y += 10
        OutStr = "Αρ. Κινητού Τηλεφώνου για αποστολή μηνυμάτων SMS: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , nMaxRowHeigth)
        X += LabelWidth

        OutStr = "Δεν αποδεχόμαστε αποστολή μηνυμ. SMS."
        ' DefaultTel picks the SMS number: 2 gives the father's mobile, 3 the mother's, 5 both
        ' joined by a comma, and any other value keeps the refusal text.
        Select Case dt.Rows(0).Item("DefaultTel")
            Case 2
                OutStr = dt.Rows(0).Item("F_MobPhone")
            Case 3
                OutStr = dt.Rows(0).Item("M_MobPhone")
            Case 5
                OutStr = dt.Rows(0).Item("F_MobPhone") & ", " & dt.Rows(0).Item("M_MobPhone")
        End Select
        ' The SMS value gets the rest of the line up to the right margin.
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, e.MarginBounds.Width - X + e.MarginBounds.Left, nMaxRowHeigth)
        Y += LineStart
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, Y, e.MarginBounds.Left + e.MarginBounds.Width, Y)


        X = e.MarginBounds.Left
        Y += 10
        OutStr = "Ηλεκτρονική Διεύθυνση για αποστολή ηλεκτρονικών μηνυμάτων: "
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFont10, CInt(X), CInt(Y), CenterFormat, myBrush, , nMaxRowHeigth)
        X += LabelWidth
        ' Unlike the SMS row, the email value is placed on its own line below its label, starting
        ' again at the left margin.
        Y += LineStart
        X = e.MarginBounds.Left

        OutStr = "Δεν αποδεχόμαστε αποστολή ηλεκτρονικών μηνυμάτων."
        ' DefaultEmail is turned into text before matching, and the cases map 2, 3 and 5 to the
        ' father's, mother's or both email addresses, as for the phones.
        Select Case dt.Rows(0).Item("DefaultEmail").ToString
            Case 2
                OutStr = dt.Rows(0).Item("F_Email")
            Case 3
                OutStr = dt.Rows(0).Item("M_Email")
            Case 5
                OutStr = dt.Rows(0).Item("F_Email") & ", " & dt.Rows(0).Item("M_Email")
        End Select
        WriteText2p(e, OutStr, LabelWidth, LineStart, 1, DataFontRegular10, CInt(X), CInt(Y), CenterFormat, myBrush, e.MarginBounds.Width - X + e.MarginBounds.Left, nMaxRowHeigth)
        Y += LineStart

        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, Y, e.MarginBounds.Left + e.MarginBounds.Width, Y)

        ' The row height goes from 20 to 21, so the education row is 42 tall.
        nMaxRowHeigth += 1
        X = e.MarginBounds.Left
        CenterFormat.Alignment = StringAlignment.Near
        CenterFormat.LineAlignment = StringAlignment.Center
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth1, 2 * nMaxRowHeigth)
        e.Graphics.DrawString("Επίπεδο Μόρφωσης. (Παρακαλώ υπογραμμίστε.)", DataFont10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth2, 2 * nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("F_Education"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)
        X += CenterRect.Width
        CenterRect = New RectangleF(X, Y, nMaxColumnWidth3, 2 * nMaxRowHeigth)
        e.Graphics.DrawString(dt.Rows(0).Item("M_Education"), DataFontRegular10, Brushes.Black, CenterRect, CenterFormat)
        e.Graphics.DrawRectangle(Pens.Black, CenterRect.Left, CenterRect.Top, CenterRect.Width, CenterRect.Height)

        ' PageNo is advanced and HasMorePages set, so the print framework raises another PrintPage
        ' event after this page; only the early exit above ends the job.
        PageNo += 1
        e.HasMorePages = True
        DisposeAll(MyFont, TitleFont, TitleBoldFont, SchoolNameFont, CaptionFont, CaptionFont2, CaptionFont3, DataFontRegular10, DataFont10, DataFont11, DataBoldFont11, CaptionFont10, CaptionFont8, TitleBoldUnderlineFont, BoldUnderlineFont, NormalFont, SmallerNormalFont, CenterFormat)
    End Sub

End Class
