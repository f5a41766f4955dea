' Prints one student's registration form on each printed page. The page has a header with the
' school logo, the school name and the student photo, then lettered sections for student details,
' parents, contact channels, emergency contacts, other circumstances, and the registration record
' with signature lines. PrintCustom_PrintPage first builds a list of student IDs from the
' print-all school year, or from a chosen class or choice, or else takes the single student on the
' form. It then skips the IDs already printed, as counted by LastRec. For the next ID it queries
' the student, other-info and registration tables, lays out text with WriteText2p, boxes each
' section using the heights it has added up, and sets HasMorePages while IDs remain. The fonts,
' pen and StringFormat made on each call are passed to DisposeAll in the Finally block.
Imports System.IO
Imports System.Globalization

Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Print-page handler that draws exactly one student per call. It runs again for each page, so
    ''' the ID list is rebuilt from the database on every call and LastRec decides which entry gets
    ''' printed. The queries must therefore return rows in the same order each time, or a student
    ''' could be skipped or repeated. x and y are the drawing cursor, in the units of MarginBounds,
    ''' and start at the top-left corner of the margin bounds.
    ''' </summary>
    Sub PrintCustom_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        'The custom print of the student's "Eggrafes" form, based on the AM
        'Customizable 
        Dim sSql As String
        Dim x As Single = e.MarginBounds.Left
        Dim FontSize As Integer = 12
        Dim FontFace As String = "Arial"
        Dim FR As FontStyle = FontStyle.Regular
        Dim FB As FontStyle = FontStyle.Bold
        Dim FU As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim y As Single = e.MarginBounds.Top
        ' yLine marks the top of the section currently being boxed. Together with yLinGenic it
        ' gives the rectangle drawn around each section body once all its rows are written.
        Dim yLine As Integer = 0
        Dim rect As RectangleF
        Dim x1 As Single = 0
        ' Every font, the pen and sf made from here on are passed to DisposeAll in the Finally
        ' block, which also runs on the early Exit Sub paths. Any GDI object added here should
        ' also be added to that call. Brushes.Black is a shared system brush and is not disposed.
        Dim FontMain As Font = New Font(FontFace, FontSize, FB)
        Dim FontVsBig As Font = New Font("Arial", 18, FontStyle.Regular) 'FontVeryVeryBig
        Dim FontVvBigB As Font = New Font("Arial", 18, FontStyle.Bold) 'FontVeryVeryBigBold
        Dim FontVvBig As Font = New Font("Arial", 16, FontStyle.Bold)
        Dim FontVBig As Font = New Font("Arial", 14, FontStyle.Bold)
        Dim FontVBigR As Font = New Font("Arial", 14, FontStyle.Regular) 'FontVeryBig
        Dim FontBig As Font = New Font("Arial", 12, FontStyle.Bold) 'FontBold
        Dim FontR As Font = New Font("Arial", 10, FontStyle.Regular)
        Dim FontB As Font = New Font("Arial", 10, FontStyle.Bold) 'FontSmall
        Dim FontSr As Font = New Font("Arial", 11, FontStyle.Regular)
        Dim FontS As Font = New Font("Arial", 11, FontStyle.Bold)
        Dim FontBI As Font = New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)
        Dim FontSS As Font = New Font("Arial", 8, FontStyle.Bold)
        Dim FontMainUnderline As Font = New Font(FontFace, FontSize + 10, FU)
        Dim FontMainBold As Font = New Font(FontFace, FontSize, FU)
        Dim FontMainReg As Font = New Font(FontFace, FontSize, FR)
        Dim FontHeading As Font = New Font(FontFace, FontSize - 3, FR)
        Dim Brush As Brush = Brushes.Black
        Dim pen As Pen = New Pen(Color.Black, 2)
        Dim j As Integer = 1
        ' LineLimit keeps only the lines that fit completely in a layout rectangle, and
        ' EllipsisCharacter marks text cut off at the end. The alignments on sf are changed many
        ' times further down, so each drawing block sets the ones it needs.
        Dim sf As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.LineAlignment = StringAlignment.Center
        ' The Try covers the whole page. If a query, a missing row or a bad conversion throws, the
        ' fonts are still released in Finally before the exception propagates.
        Try
        'Table "Registration_Students"
        Dim ds_Students As DataTable
        'tabl "Registration_OtherInfo"
        Dim ds_OtherInfo As DataTable
        'Table "Registration_Registration"
        Dim ds_Registration As DataTable
        Dim ArrVal() As DataRow = Nothing
        ' ArrFilter collects tblRegistration_StudentsID values, one page per entry, in the order
        ' the queries return them.
        Dim ArrFilter() As Int32 = Nothing
        ' SchoolYear stays Nothing unless PrintAll_A is set. That Nothing later tells the year
        ' logic to take the year from the form's tab fields instead.
        Dim SchoolYear As String = Nothing
        Dim k As Int32
        'Επιλογη μαθητών για εκτύπωση.
        '1) εμφάνισε μαθητή 
        '2) εμφάνισε τους μαθητές ενός τμήματος
        '3) εμφάνισε όλους τους εγγεγραμμένους για το τρέχων σχολικό έτος
        '4) εμφάνισε όλους τους εγγεγραμμένους για το προυπάρχων σχολικό έτος
        'if PrintAll=True
        'Επιλογή 3 και 4 χρησιμοποιώ το ίδιο κομμάτι κώδικα. Διαφοροποιούνται μονο στο "ΟΡΙΣΜΟ ΤΟΥ ΣΧ.ΕΤΟΥΣ"
        If PrintAll_A Then
            '3. εμφάνισε όλους τους εγγεγραμμένους για το τρέχων σχολικό έτος
            'Ορισμός του σχολικού έτους το οποίο προκύπτει από τον Απουσιολόγο
            'The 1st SchoolYear. In cases of Various SY, Takes the Current(Now) if PrevYearCheckBox is not ticked.
            'else takes the SY From the previous year.
            Dim qr = From s In Settings_.AsEnumerable Select s("SchoolYear")
            ' qr(0) is the SchoolYear value of the first row in Settings_.
            SchoolYear = qr(0)         'takes the last SchoolYear created .
            If PrintPrevYear = False Then
                'when the Settings.chkNewSc.Checked=True a New SY is added/Created.
                Dim yrs As String() = Split(qr(0), "-")
                ' Both halves of the "a-b" string are converted to numbers, raised by one and
                ' joined again, so the year after the stored one is used. For example, "7-8"
                ' becomes "8-9".
                yrs(0) = CDbl(yrs(0)) + 1
                yrs(1) = CDbl(yrs(1)) + 1
                SchoolYear = yrs(0) & "-" & yrs(1)
            End If
            '-ΟΡΙΣΜΟΣ ΤΩΝ ΜΑΘΗΤΩΝ 
            sSql = "SELECT tblRegistration_StudentsID FROM tblRegistration_Students WHERE AM IN (SELECT AM FROM tblRegistration_Registration WHERE SchoolYear='" & Replace(SchoolYear, "'", "''") & "' OR reSchoolYear='" & Replace(SchoolYear, "'", "''") & "')"
            ds_Students = RunSqlAccessR(sSql, -10)
            For Each dr As DataRow In ds_Students.Rows
                ' ArrFilter grows by one slot per row through ReDim Preserve. The first row has to
                ' allocate the array because ArrFilter starts as Nothing.
                If IsNothing(ArrFilter) Then
                    ReDim ArrFilter(0)
                    ArrFilter(0) = dr("tblRegistration_StudentsID")
                Else
                    ReDim Preserve ArrFilter(ArrFilter.Length)
                    ArrFilter(ArrFilter.Length - 1) = dr("tblRegistration_StudentsID")
                End If
            Next
        End If
        'Αν έχω επιλέξει να εκτυπώσω για ένα συγκέκριμένο τμήμα
        If (printTmSynd <> "") Then
            ' Selects students in the class named by printTmSynd, or whose StudentChoices include
            ' a choice with that same value. The two tables are linked through AM and StudentID.
            sSql = "SELECT tblRegistration_StudentsID FROM tblRegistration_Students WHERE AM IN (SELECT AM FROM Students WHERE Class='" & Replace(printTmSynd, "'", "''") & "') OR AM IN (SELECT AM FROM Students WHERE StudentID IN (SELECT StudentID From StudentChoices WHERE Choice='" & Replace(printTmSynd, "'", "''") & "'))"
            ds_Students = RunSqlAccessR(sSql, -10)
            For Each dr As DataRow In ds_Students.Rows

                If IsNothing(ArrFilter) Then
                    ReDim ArrFilter(0)
                    ArrFilter(0) = dr("tblRegistration_StudentsID")
                Else
                    ReDim Preserve ArrFilter(ArrFilter.Length)
                    ArrFilter(ArrFilter.Length - 1) = dr("tblRegistration_StudentsID")
                End If

            Next
        End If
        'Αν έχουμε τυπώσει έναν μαθητή τότε πέρνω τα στοιχεία από το balettaki.
        If IsNothing(ArrFilter) = True Then
            ReDim ArrFilter(0)
            ArrFilter(0) = _StudentID
        End If
        'Κανονικη ρουτινα
        k = 0
        For Each ResId In ArrFilter
            ' Example: with three IDs and LastRec = 1, the first entry only raises k and the
            ' second is printed. LastRec then becomes 2, and because 2 < 3 the method ends the
            ' page with HasMorePages set.
            If k >= LastRec Then
                'Registration_Students
                'Depending on the student's ID, get the student's "Registration_Student" data
                sSql = "SELECT * FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & ResId
                ds_Students = RunSqlAccessR(sSql, -10)
                ' Rows(0) expects the ID to still exist. AM links every later query for this
                ' student.
                Dim AM As String = ds_Students.Rows(0)("AM")
                'Get student's "Registration_OtherInfo" data depending on the student's AM
                sSql = "SELECT * FROM tblRegistration_OtherInfo WHERE AM='" & Replace(AM, "'", "''") & "'"
                ds_OtherInfo = RunSqlAccessR(sSql, -10)
                'Get student's "Registration_Registration" data depending on the student's AM
                sSql = "SELECT * FROM tblRegistration_Registration WHERE AM='" & Replace(AM, "'", "''") & "'"

                ' strSY and strSY_re choose the registration row. A non-empty strSY_re also
                ' switches the query to reSchoolYear and the section heading to re-registration.
                Dim strSY As String = ""
                Dim strSY_re As String = ""
                ' In print-all mode both take the derived SchoolYear. strSY_re is then non-empty,
                ' so the lookup goes through reSchoolYear.
                If Not IsNothing(SchoolYear) Then
                    strSY = SchoolYear
                    strSY_re = SchoolYear
                Else
                    ' Otherwise the year comes from one of three tab pages on the form. A visible
                    ' tab whose receipt or re-receipt number is filled is used. The checks run in
                    ' order, so a later match overrides an earlier one: if TabPage4 and TabPage6
                    ' both qualify, the TabPage6 years are used.
                    If TabPage4.Visible = True And (txtReceiptNo.Text <> "" Or txtreReceiptNo.Text <> "") Then
                        strSY = txtSchoolYear.Text
                        strSY_re = txtreSchoolYear.Text
                    End If
                    If TabPage5.Visible = True And (txtReceiptNo2.Text <> "" Or txtreReceiptNo2.Text <> "") Then
                        strSY = txtSchoolYear2.Text
                        strSY_re = txtreSchoolYear2.Text
                    End If
                    If TabPage6.Visible = True And (txtReceiptNo3.Text <> "" Or txtreReceiptNo3.Text <> "") Then
                        strSY = txtSchoolYear3.Text
                        strSY_re = txtreSchoolYear3.Text
                    End If
                    ' If no visible tab qualified, the same receipt test is repeated without
                    ' checking visibility, and again the later tab wins. If no receipt is filled
                    ' anywhere, both stay empty and the query below matches SchoolYear=''.
                    If strSY = "" And strSY_re = "" Then
                        If txtReceiptNo.Text <> "" Or txtreReceiptNo.Text <> "" Then
                            strSY = txtSchoolYear.Text
                            strSY_re = txtreSchoolYear.Text
                        End If
                        If txtReceiptNo2.Text <> "" Or txtreReceiptNo2.Text <> "" Then
                            strSY = txtSchoolYear2.Text
                            strSY_re = txtreSchoolYear2.Text
                        End If
                        If txtReceiptNo3.Text <> "" Or txtreReceiptNo3.Text <> "" Then
                            strSY = txtSchoolYear3.Text
                            strSY_re = txtreSchoolYear3.Text
                        End If
                    End If
                End If
                ' Only one year column is tested: SchoolYear when strSY_re is empty, otherwise
                ' reSchoolYear. A row is found only if its year sits in the column for the chosen
                ' mode.
                If strSY_re = "" Then
                    sSql = "SELECT * FROM tblRegistration_Registration WHERE AM='" & Replace(AM, "'", "''") & "' AND (SchoolYear='" & Replace(strSY, "'", "''") & "')"
                Else
                    sSql = "SELECT * FROM tblRegistration_Registration WHERE AM='" & Replace(AM, "'", "''") & "' AND (reSchoolYear='" & Replace(strSY_re, "'", "''") & "')"
                End If
                ' If no row matches, ds_Registration is empty. Section ΣΤ guards every read with
                ' Rows.Count > 0 and prints blanks in that case.
                ds_Registration = RunSqlAccessR(sSql, -10) 'Gets record by the SchoolYear in which the student enrolled. Strictly
                'Get the Width of the page
                Dim iWidth As Integer = CInt(e.MarginBounds.Width / 48)
                sSql = "SELECT SchoolName FROM Settings"
                Dim _dt As DataTable = RunSqlAccessR(sSql, -10)
                ' If Settings has no row, the user is told to set the school name and year, and
                ' the page ends. Finally still disposes the fonts, and since HasMorePages is never
                ' set on this path the print job ends here.
                If (_dt.Rows.Count = 0) Then
                    MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
                    Exit Sub
                End If
                Dim nWidth As Integer = 0 'ΓΙΑ MultiWrite 
                Dim add As Integer = 0
                Dim t1 As String = ""
                ' PicWidth(1) is the target logo height. PicWidth(0) is the space kept free when
                ' the logo is limited by the page width.
                Dim PicWidth As Integer() = {60, 60}
                Dim logoWidth As Integer = 120
                ' rect starts as a 120 by 120 square. When no logo is stored, this default sets
                ' the header height and the point where the school name starts.
                rect = New RectangleF(x, y, logoWidth, logoWidth)
                Dim Logox As Integer = CInt(x + logoWidth)
                'get SchoolLogo
                Dim sqlLogo As String = "SELECT SchoolLogo FROM Settings"
                Dim dtgetLogo As DataTable = RunSqlAccessR(sqlLogo, -10)
                ' Rows(0) expects Settings to have a row, which the check on _dt above already
                ' required.
                If Not IsDBNull(dtgetLogo.Rows(0)("SchoolLogo")) Then
                    'Set the logo against which resizing will be done
                    Dim byt() As Byte = dtgetLogo.Rows(0)("SchoolLogo")
                    If Not byt Is Nothing Then
                        ' The stream wraps the stored bytes. The image is disposed inside the
                        ' stream's Using block, so the stream stays open for as long as GDI+ may
                        ' read from it.
                        Using MStream = New MemoryStream(byt, 0, byt.Length)
                            MStream.Write(byt, 0, byt.Length)
                            'Let rect have the same Width and Height as the original logo
                            Using LogoImg As Image = Image.FromStream(MStream, True)
                            rect = New RectangleF(x, y, LogoImg.Width, LogoImg.Height)
                            Dim h As Double = rect.Height
                            Dim w As Double = rect.Width
                            '1) Shrink the logo while its height passes PicWidth(1)
                            'and at the end return Picture's W & H to be Integers and Store them
                            Do While (h > PicWidth(1))
                                h = h * 0.99
                                w = w * 0.99
                            Loop
                            rect = New RectangleF(x, y, CInt(w), CInt(h))
                            '2) Grow the logo while its height is less than PicWidth(1)
                            'and at the end return Picture's W & H to be Integers and Store them
                            h = rect.Height
                            w = rect.Width
                            ' Step 2 enlarges small logos toward the same height. A 60 by 30 logo
                            ' needs 70 steps of 1% to pass 60 (30 × 1.01^70 ≈ 60.2), giving 120 by
                            ' 60 after rounding. Because this loop runs after the shrink loop, the
                            ' height ends at 60 or just above it.
                            Do While (h < PicWidth(1))
                                h = h * 1.01
                                w = w * 1.01
                            Loop
                            rect = New RectangleF(x, y, CInt(w), CInt(h))
                            '3) Shrink the logo while its width passes the page width minus PicWidth(0)
                            h = rect.Height
                            w = rect.Width
                            ' Step 3 keeps the logo from being wider than the margin width minus
                            ' PicWidth(0). For very wide logos this can push the height back below
                            ' 60.
                            Do While (w > e.MarginBounds.Width - PicWidth(0))
                                h = h * 0.99
                                w = w * 0.99
                            Loop
                            rect = New RectangleF(x, y, CInt(w), CInt(h))
                            'The School Name text starts next to the picture
                            Logox = CInt(rect.Width + e.MarginBounds.Left)

                            ' The logo is drawn at the top-left corner of the margins, at the size
                            ' worked out above.
                            e.Graphics.DrawImage(LogoImg, rect)
                            End Using
                        End Using
                    End If
                End If
                Dim Photo_WH() As Integer = {138, 181}
                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Near
                ' The school name starts to the right of the logo, or 120 units in when no logo
                ' was drawn.
                x += rect.Width
                y = e.MarginBounds.Top
                'The top left box with the logo and the SchoolName
                rect = New RectangleF(e.MarginBounds.Left, y, (e.MarginBounds.Width - Photo_WH(0)), rect.Height)
                e.Graphics.DrawRectangle(pen, rect.Left, rect.Top, rect.Width, rect.Height)
                sf.Alignment = StringAlignment.Center
                ' Example: with Left 100, Width 650 and a 120-wide logo, x is 220 and the width is
                ' 650 - 220 - 138 + 100 = 392. The name is then centred between the logo and the
                ' photo column, which starts at 612.
                rect = New RectangleF(x, y, (e.MarginBounds.Width - x - Photo_WH(0) + e.MarginBounds.Left), rect.Height)
                e.Graphics.DrawString(_dt.Rows(0)("SchoolName"), FontVvBig, Brushes.Black, rect, sf)
                ' yLine marks where section A starts, just below the header. The 181-tall photo
                ' frame usually reaches lower, which is why section A stays out of the photo
                ' column.
                yLine = CInt(y + rect.Height)
                'print the rectangle for the photo in the right top of the frame
                rect = New RectangleF(CInt(e.MarginBounds.Right - Photo_WH(0)), y, Photo_WH(0), Photo_WH(1))
                e.Graphics.DrawRectangle(pen, rect.Left, rect.Top, rect.Width, rect.Height)
                'print Photo of Student
                'take Photo data from Students DataBase and store them as byte[]
                Dim _sql As String = "SELECT Photo FROM Students WHERE AM=" & Decimal.Parse(AM, NumberStyles.Float, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
                Dim dt1 As DataTable = RunSqlAccessR(_sql, -10)
                'By using the [using] end [using] command we ensure that  the objects are deallocated properly(better than deallocate them on its own-for .NET)
                If dt1.Rows.Count > 0 AndAlso Not IsDBNull(dt1.Rows(0)("Photo")) Then
                    'Set the  logo against which resizing will be done
                    Dim byt() As Byte = dt1.Rows(0)("Photo")
                    If Not byt Is Nothing Then
                        Using MStream = New MemoryStream(byt, 0, byt.Length)
                            MStream.Write(byt, 0, byt.Length)
                            Using PhotoImg As Image = Image.FromStream(MStream, True)
                                ' DrawImage stretches the photo to fill the 138 by 181 frame,
                                ' whatever its proportions.
                                e.Graphics.DrawImage(PhotoImg, rect)
                            End Using
                        End Using
                    End If
                    'else write "ΦΩΤΟΓΡΑΦΙΑ" in the photo frame
                Else
                    sf.Alignment = StringAlignment.Center
                    e.Graphics.DrawString("ΦΩΤΟΓΡΑΦΙΑ", FontR, Brushes.Black, rect, sf)
                    sf.Alignment = StringAlignment.Near
                End If
                y = yLine
                x = e.MarginBounds.Left
                ' This width works out to MarginBounds.Width - 138. Section A runs from the left
                ' margin to the photo column so it can sit beside the photo frame.
                Dim rectWidth As Integer = CInt(e.MarginBounds.Width - x - Photo_WH(0) + e.MarginBounds.Left)
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center
                ' Each section starts with a 20-unit grey title bar. The fill is drawn first, then
                ' the text, then the border, so the outline stays on top.
                rect = New RectangleF(x, y, rectWidth, 20)
                e.Graphics.FillRectangle(Brushes.LightGray, rect.Left, rect.Top, rect.Width, rect.Height)
                e.Graphics.DrawString("Α. ΣΤΟΙΧΕΙΑ ΜΑΘΗΤΗ/ΜΑΘΗΤΡΙΑΣ", FontB, Brushes.Black, rect, sf)
                e.Graphics.DrawRectangle(pen, rect.Left, rect.Top, rect.Width, rect.Height)
                y += rect.Height
                yLine = CInt(y)
                ' yLinGenic adds up the row heights of the current section body and becomes the
                ' height of the border drawn when the section is done. Every row that moves y down
                ' must also be added here.
                Dim yLinGenic As Integer = 0

                x = e.MarginBounds.Left
                ' dxy is passed as the last argument of most WriteText2p calls. The date-of-birth
                ' cell passes yLinGenic1 in its place.
                Dim dxy As Integer = 20
                t1 = "Αρ. Δελτίου Ταυτότητας/Διαβατηρίου: "
                ' Cells follow one pattern: a bold label, then a regular value. x moves right by
                ' nWidth after each call, and y moves down by add once the row is complete. After
                ' each call the code reads these two variables as the width and height of what was
                ' just written.
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("ID") & "/" & ds_Students.Rows(0)("Passport")
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                ' Columns snap to fixed offsets from the left margin. The next label starts 400
                ' units in, or straight after the value if the value already runs past that point.
                ' Example: with Left 100 and the ID text ending at 430, x becomes 500; if it ends
                ' at 550, x stays at 550.
                x = Math.Max(400 + e.MarginBounds.Left, x)

                t1 = "Αρ. Μητρώου: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("AM")
                ' The AM value gets the remaining width up to the photo column.
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, CInt(e.MarginBounds.Width - Photo_WH(0) - x + e.MarginBounds.Left), dxy)
                y += add
                yLinGenic += add

                x = e.MarginBounds.Left
                ' yLine1 records the top of the name rows, so the first-name and birth-date
                ' columns can be drawn beside the two surname lines.
                Dim yLine1 As Integer = CInt(y)
                Dim yLinGenic1 As Integer = 0
                t1 = "Επώνυμο: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("LastName")
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                y += add
                yLinGenic += add
                yLinGenic1 += add
                ' The Latin spelling goes on a second line under the surname, at the same x.
                ' ToString turns a null field into an empty line.
                t1 = ds_Students.Rows(0)("LastNameRoman").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                y += add
                yLinGenic += add
                yLinGenic1 += add

                x += nWidth
                x = Math.Max(200 + e.MarginBounds.Left, x)
                ' y is moved back to yLine1 so the first name lines up with the surname. These
                ' rows are not added to yLinGenic again because the surname column already counted
                ' them.
                y = yLine1
                t1 = "Όνομα: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("FirstName")
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                y += add
                t1 = ds_Students.Rows(0)("FirstNameRoman").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                y += add
                x += nWidth
                x = Math.Max(400 + e.MarginBounds.Left, x)
                y = yLine1
                t1 = "Ημ. Γέννησης: "
                ' The birth-date cell passes yLinGenic1, the height of both surname lines, where
                ' other calls pass dxy.
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, yLinGenic1)
                x += nWidth
                ' DateOfBirth prints as day, abbreviated month name and year, using the current
                ' culture's names and date separator. A null date makes CDate throw.
                t1 = CDate(ds_Students.Rows(0)("DateOfBirth")).ToString("dd/MMM/yyyy")
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, yLinGenic1)
                ' y continues from the height of the date cell. yLinGenic is not increased here
                ' because the two surname rows were already added to it.
                y += add
                x = e.MarginBounds.Left
                t1 = "Διεύθυνση: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                ' mWidth is the space left before the photo column, so the address is cut off
                ' there instead of running under the photo.
                Dim mWidth As Integer = CInt(e.MarginBounds.Width - Photo_WH(0) - x + e.MarginBounds.Left)
                t1 = ds_Students.Rows(0)("HomeAddress") & ", " & ds_Students.Rows(0)("PostalCode") & ", " & ds_Students.Rows(0)("TownVillage")
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                y += add
                yLinGenic += add

                x = e.MarginBounds.Left
                t1 = "Σταθερό: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("HomeLandLine")
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                ' Landline, mobile and email share one row, with columns at 140 and 280 units from
                ' the margin.
                x = Math.Max(140 + e.MarginBounds.Left, x)
                t1 = "Κινητό: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("StMobNo")
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(280 + e.MarginBounds.Left, x)
                t1 = "Email: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                mWidth = CInt(e.MarginBounds.Width - Photo_WH(0) - x + e.MarginBounds.Left)
                t1 = ds_Students.Rows(0)("stEmail").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                y += add
                yLinGenic += add

                '---connection between Upper and Down tables---
                x = e.MarginBounds.Left
                mWidth = CInt(e.MarginBounds.Width - Photo_WH(0) - x + e.MarginBounds.Left)
                ' Closes section A. The border starts at the top of its first row, is yLinGenic
                ' tall, and stops at the photo column.
                e.Graphics.DrawRectangle(pen, x, yLine, mWidth, yLinGenic)
                '-----------------------------------------------------------------------------------------
                rect = New RectangleF(x, y, e.MarginBounds.Width, 20)
                e.Graphics.FillRectangle(Brushes.LightGray, rect.Left, rect.Top, rect.Width, rect.Height)
                e.Graphics.DrawString("Β. ΣΤΟΙΧΕΙΑ ΓΟΝΕΩΝ/ΚΗΔΕΜΟΝΩΝ", FontB, Brushes.Black, rect, sf)
                e.Graphics.DrawRectangle(pen, rect.Left, rect.Top, rect.Width, rect.Height)
                y += rect.Height
                x = e.MarginBounds.Left
                yLine = CInt(y)
                yLinGenic = 0

                ' The father's block starts with a row holding only a label, then a row with
                ' surname, name and email, with columns at 180 and 360.
                t1 = "Πατέρας: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                y += add
                yLinGenic += add

                t1 = "Επώνυμο: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("FatherLastName").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(180 + e.MarginBounds.Left, x)

                t1 = "Όνομα: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("FatherName").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(360 + e.MarginBounds.Left, x)
                t1 = "Email: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                ' Widths for the last cell in a row are now measured to the right margin, no
                ' longer to the photo column.
                mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                t1 = ds_Students.Rows(0)("F_Email").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                y += add
                yLinGenic += add

                x = e.MarginBounds.Left
                t1 = "Διεύθυνση: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                t1 = ds_Students.Rows(0)("FatherHomeAddress") & ", " & ds_Students.Rows(0)("FatherPostalCode") & ", " & ds_Students.Rows(0)("FatherTownVillage")
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                x = e.MarginBounds.Left
                y += add
                yLinGenic += add

                t1 = "Σταθερό: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("FatherHomePhone").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(200 + e.MarginBounds.Left, x)

                t1 = "Κινητό: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("F_MobPhone").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(400 + e.MarginBounds.Left, x)

                t1 = "Εργασίας: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                t1 = ds_Students.Rows(0)("F_WorkPhone").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                y += add
                yLinGenic += add

                'Πατερας
                x = e.MarginBounds.Left
                mWidth = e.MarginBounds.Width
                ' Father and mother get separate borders. yLine and yLinGenic are reset after
                ' this, so the mother's block is boxed on its own, just under the father's.
                e.Graphics.DrawRectangle(pen, x, yLine, mWidth, yLinGenic)
                '-----------------------------------------------------------------------------------------

                x = e.MarginBounds.Left
                yLine = CInt(y)
                yLinGenic = 0

                ' The mother's rows mirror the father's, with the same column offsets and the
                ' Mother and M_ fields.
                t1 = "Μητέρα: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                y += add
                yLinGenic += add

                t1 = "Επώνυμο: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("MotherLastName").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(180 + e.MarginBounds.Left, x)

                t1 = "Όνομα: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("MotherName").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(360 + e.MarginBounds.Left, x)

                t1 = "Email: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                t1 = ds_Students.Rows(0)("M_Email").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                y += add
                yLinGenic += add

                x = e.MarginBounds.Left
                t1 = "Διεύθυνση: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                t1 = ds_Students.Rows(0)("MotherHomeAddress") & ", " & ds_Students.Rows(0)("MotherPostalCode") & ", " & ds_Students.Rows(0)("MotherTownVillage")
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)

                x = e.MarginBounds.Left
                y += add
                yLinGenic += add

                t1 = "Σταθερό: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("MotherHomePhone").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(200 + e.MarginBounds.Left, x)

                t1 = "Κινητό: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = ds_Students.Rows(0)("M_MobPhone").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(400 + e.MarginBounds.Left, x)

                t1 = "Εργασίας: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                t1 = ds_Students.Rows(0)("M_WorkPhone").ToString
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                y += add
                yLinGenic += add

                'Μητερα
                x = e.MarginBounds.Left
                mWidth = e.MarginBounds.Width
                e.Graphics.DrawRectangle(pen, x, yLine, mWidth, yLinGenic)
                ' -----------------------------------------------------------------------------------------
                rect = New RectangleF(x, y, e.MarginBounds.Width, 20)
                e.Graphics.FillRectangle(Brushes.LightGray, rect.Left, rect.Top, rect.Width, rect.Height)
                e.Graphics.DrawString("Γ. ΗΛΕΚΤΡΟΝΙΚΗ ΕΠΙΚΟΙΝΩΝΙΑ", FontB, Brushes.Black, rect, sf)
                e.Graphics.DrawRectangle(pen, rect.Left, rect.Top, rect.Width, rect.Height)
                y += rect.Height
                x = e.MarginBounds.Left
                yLine = CInt(y)
                yLinGenic = 0

                t1 = "Τηλ. για SMS: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                ' DefaultTel chooses whose mobile is shown for SMS: 2 the father's, 3 the
                ' mother's, 5 both on two lines. Any other value, or a null, prints nothing.
                If IsDBNull(ds_Students.Rows(0)("DefaultTel")) Then
                    t1 = ""
                Else
                    Select Case ds_Students.Rows(0)("DefaultTel")
                        Case 2
                            t1 = ds_Students.Rows(0)("F_MobPhone") & " (Πατέρα)"
                        Case 3
                            t1 = ds_Students.Rows(0)("M_MobPhone") & " (Μητέρας)"
                        Case 5
                            t1 = ds_Students.Rows(0)("F_MobPhone") & " (Πατέρα)" & " και " & vbNewLine & ds_Students.Rows(0)("M_MobPhone") & " (Μητέρας)"
                        Case Else
                            t1 = ""
                    End Select
                End If
                ' Passes 2 where single-line cells pass 1, matching the case that puts two numbers
                ' on separate lines.
                WriteText2p(e, t1, nWidth, add, 2, FontR, x, y, sf, Brush, -1, dxy)
                ' dya_add keeps the height of the phone cell, because the email cell's call
                ' replaces add.
                Dim dya_add As Integer = add
                x += nWidth
                x = Math.Max(300 + e.MarginBounds.Left, x)

                t1 = "Email: "
                WriteText2p(e, t1, nWidth, add, 2, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                ' DefaultEmail uses the same codes as DefaultTel: 2 father, 3 mother, 5 both.
                If IsDBNull(ds_Students.Rows(0)("DefaultEmail")) Then
                    t1 = ""
                Else
                    Select Case ds_Students.Rows(0)("DefaultEmail")
                        Case 2
                            t1 = ds_Students.Rows(0)("F_Email") & " (Πατέρα)"
                        Case 3
                            t1 = ds_Students.Rows(0)("M_Email") & " (Μητέρας)"
                        Case 5
                            t1 = ds_Students.Rows(0)("F_Email") & " (Πατέρα)" & " και " & vbNewLine & ds_Students.Rows(0)("M_Email") & " (Μητέρας)"
                        Case Else
                            t1 = ""
                    End Select
                End If
                WriteText2p(e, t1, nWidth, add, 2, FontR, x, y, sf, Brush, mWidth, dxy)
                x += nWidth
                ' The row takes the taller of its two cells. For example, a two-line phone entry
                ' next to a one-line email keeps the two-line height, so the next section does not
                ' overlap it.
                add = Math.Max(dya_add, add)
                y += add
                yLinGenic += add

                'Email-TelNo
                x = e.MarginBounds.Left
                mWidth = e.MarginBounds.Width
                e.Graphics.DrawRectangle(pen, x, yLine, mWidth, yLinGenic)
                ' -----------------------------------------------------------------------------------------
                rect = New RectangleF(x, y, e.MarginBounds.Width, 20)
                e.Graphics.FillRectangle(Brushes.LightGray, rect.Left, rect.Top, rect.Width, rect.Height)
                e.Graphics.DrawString("Δ. ΈΚΤΑΚΤΗ ΕΠΙΚΟΙΝΩΝΙΑ", FontB, Brushes.Black, rect, sf)
                e.Graphics.DrawRectangle(pen, rect.Left, rect.Top, rect.Width, rect.Height)
                y += rect.Height
                x = e.MarginBounds.Left
                yLine = CInt(y)
                yLinGenic = 0

                ' Contact rows are the other-info rows whose ContactPerson is not empty. Each
                ' prints on its own line: the name, then the relationship at 400 and the phone at
                ' 550 units from the margin.
                Dim foundChildren() As DataRow = ds_OtherInfo.Select("ContactPerson<>''")
                ' With no contacts, a single bold notice row keeps the section from shrinking to
                ' zero height.
                If foundChildren.Length = 0 Then
                    t1 = "Δεν υπάρχουν στοιχεία για έκτακτη επικοινωνία."
                    WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                    x += nWidth
                    y += add
                    yLinGenic += add
                    x = e.MarginBounds.Left
                Else
                    ' j is the loop variable declared at the top of the method; its earlier value
                    ' is overwritten here.
                    For j = 0 To foundChildren.Length - 1

                        t1 = "Ονοματεπώνυμο: "
                        WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                        x += nWidth
                        t1 = foundChildren(j)("ContactPerson")
                        WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                        x += nWidth
                        x = Math.Max(400 + e.MarginBounds.Left, x)

                        t1 = "Σχέση: "
                        WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                        x += nWidth
                        t1 = foundChildren(j)("ContactRelationship")
                        WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                        x += nWidth
                        x = Math.Max(550 + e.MarginBounds.Left, x)

                        t1 = "Τηλ: "
                        WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                        x += nWidth
                        t1 = foundChildren(j)("ContactNumber")
                        WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                        x += nWidth
                        x = Math.Max(400 + e.MarginBounds.Left, x)

                        y += add
                        yLinGenic += add
                        x = e.MarginBounds.Left
                    Next
                End If
                '-----------------------------------------------------------------------------------------
                mWidth = e.MarginBounds.Width
                ' x is back at the left margin on both branches, so this border spans the full
                ' width.
                e.Graphics.DrawRectangle(pen, x, yLine, mWidth, yLinGenic)
                rect = New RectangleF(x, y, e.MarginBounds.Width, 20)
                e.Graphics.FillRectangle(Brushes.LightGray, rect.Left, rect.Top, rect.Width, rect.Height)
                e.Graphics.DrawString("Ε. ΑΛΛΕΣ ΠΛΗΡΟΦΟΡΙΕΣ", FontB, Brushes.Black, rect, sf)
                e.Graphics.DrawRectangle(pen, rect.Left, rect.Top, rect.Width, rect.Height)
                y += rect.Height
                x = e.MarginBounds.Left
                yLine = CInt(y)
                yLinGenic = 0

                ' SWcase records whether either parent's status produced text. Both statuses share
                ' one row, and that row is added to the height only when something was printed, so
                ' an empty row takes no space.
                Dim SWcase As Boolean = False
                ' FatherLivingStatus is compared as text. "0" prints that the father has died and
                ' "2" that he does not live with the family; "1", any other value, or a null
                ' prints nothing.
                Select Case ds_Students.Rows(0)("FatherLivingStatus").ToString
                    Case "0"
                        t1 = "Ο Πατέρας Απεβίωσε."
                    Case "1"
                        t1 = ""
                    Case "2"
                        t1 = "Ο Πατέρας δεν μένει με την οικογένεια."
                    Case Else
                        t1 = ""
                End Select
                If t1 <> "" Then
                    SWcase = True
                End If

                ' This is called even when the text is empty; the mother's status then starts at x
                ' moved on by nWidth.
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                Select Case ds_Students.Rows(0)("MotherLivingStatus").ToString
                    Case "0"
                        t1 = "Η Μητέρα Απεβίωσε."
                    Case "1"
                        t1 = ""
                    Case "2"
                        t1 = "Η Μητέρα δεν μένει με την οικογένεια."
                    Case Else
                        t1 = ""
                End Select
                If t1 <> "" Then
                    SWcase = True
                End If
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                If SWcase Then
                    y += add
                    yLinGenic += add
                    x = e.MarginBounds.Left
                End If

                ' AndAlso checks for DBNull before LargeFamily is used as a Boolean, so a null
                ' counts as not large.
                If Not IsDBNull(ds_Students.Rows(0)("LargeFamily")) AndAlso ds_Students.Rows(0)("LargeFamily") Then
                    t1 = "Η οικογένεια είναι πολύτεκνη."
                    WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                    x += nWidth

                    t1 = "Αριθμός παιδιών (με τον μαθητή/τρια): "
                    WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                    x += nWidth
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    ' NoOfChildren and NoOfMarriedChildren follow on the same row, each value
                    ' limited to the width left before the right margin.
                    t1 = ds_Students.Rows(0)("NoOfChildren")
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                    x += nWidth

                    t1 = "Αριθμός παντρεμένων παιδιών: "
                    WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                    x += nWidth
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    t1 = ds_Students.Rows(0)("NoOfMarriedChildren")
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                End If

                ' Each optional block below prints only when its field has text. ToString makes a
                ' null read as empty, and the Rows.Count check covers a student with no other-info
                ' row. Only the first other-info row is read.
                If ds_OtherInfo.Rows.Count > 0 AndAlso ds_OtherInfo.Rows(0)("ChildKeeper").ToString <> "" Then
                    t1 = "Οι γονείς είναι εν διαστάσει ή διαζευγμένοι, και ο γονέας που είναι υπεύθυνος/η για την καθημερινή φύλαξη, φροντίδα και επιμέλεια του παιδιού είναι: "
                    ' The long explanatory sentence passes 2 in the fifth argument, which the code
                    ' uses for text that may take two lines. The name then goes on its own row
                    ' beneath it.
                    WriteText2p(e, t1, nWidth, add, 2, FontB, x, y, sf, Brush, -1, dxy)
                    x += nWidth
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    t1 = ds_OtherInfo.Rows(0)("ChildKeeper")
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)

                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                End If

                If ds_OtherInfo.Rows.Count > 0 AndAlso
                ds_OtherInfo.Rows(0)("Guardian").ToString <> "" Then

                    t1 = "Η γονική μέριμνα του παιδιού ασκείται αποκλειστικά από τον ένα εκ των δύο γονέων και το όνομά του/της είναι: "
                    WriteText2p(e, t1, nWidth, add, 2, FontB, x, y, sf, Brush, -1, dxy)
                    x += nWidth
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    t1 = ds_OtherInfo.Rows(0)("Guardian")
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)

                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                End If

                ' The guardian block appears when any of the four guardian fields has text. The
                ' four values are then written one after another on a single row, each limited to
                ' the width left before the right margin.
                If ds_Students.Rows(0)("GuardianName").ToString <> "" _
                Or ds_Students.Rows(0)("GuardianLastName").ToString <> "" _
                Or ds_Students.Rows(0)("GuardianProperty").ToString <> "" _
                Or ds_Students.Rows(0)("GuardianPhoneNumber").ToString <> "" _
                Then
                    t1 = "Ο κηδεμόνας είναι άλλος από τους γονείς και είναι ο/η: "
                    WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                    x += nWidth
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    t1 = ds_Students.Rows(0)("GuardianName").ToString
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                    x += nWidth
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    t1 = ds_Students.Rows(0)("GuardianLastName").ToString
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                    x += nWidth
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    t1 = ds_Students.Rows(0)("GuardianProperty").ToString
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                    x += nWidth
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    t1 = ds_Students.Rows(0)("GuardianPhoneNumber").ToString
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)

                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                End If

                ' Health problems print as two label/value pairs, each label on its own row: first
                ' the description, then StudentHealthProblems_Contact.
                If ds_OtherInfo.Rows.Count > 0 AndAlso
                 ds_OtherInfo.Rows(0)("StudentHealthProblems").ToString <> "" Then
                    t1 = "Ο/Η μαθητής/τρια αντιμετωπίζει κάποιο πρόβλημα υγείας; Διευκρινίσεις: "
                    WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                    x += nWidth
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    t1 = ds_OtherInfo.Rows(0)("StudentHealthProblems")
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                    x += nWidth
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                    t1 = "Περαιτέρω ενέργειες που πρέπει να γίνουν σε περίπτωση προβλήματος: "
                    WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                    x += nWidth
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    ' StudentHealthProblems_Contact is not tested itself; it prints whenever the
                    ' description is present.
                    t1 = ds_OtherInfo.Rows(0)("StudentHealthProblems_Contact")
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)

                    y += add
                    yLinGenic += add
                    x = e.MarginBounds.Left
                End If

                ' Psycho is compared as a raw value, so DBNull is ruled out first. The other
                ' blocks avoid this by comparing the ToString result.
                If ds_OtherInfo.Rows.Count > 0 AndAlso
                    Not IsDBNull(ds_OtherInfo.Rows(0)("Psycho")) AndAlso
                    ds_OtherInfo.Rows(0)("Psycho") <> "" Then
                    t1 = "Ο/Η μαθητής/τρια παρακολουθείται από άλλες υποστηρικτικές υπηρεσίες για θέματα υγείας όπως αναφέρονται πιο κάτω: "
                    WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                    x += nWidth
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    t1 = ds_OtherInfo.Rows(0)("Psycho")
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                End If

                If ds_OtherInfo.Rows.Count > 0 AndAlso
                    ds_OtherInfo.Rows(0)("PublicHelp_Any").ToString <> "" Then
                    t1 = "Η οικογένεια είναι λήπτης επιδόματος/επιδομάτων από Κρατικές Υπηρεσίες όπως αναφέρονται πιο κάτω. "
                    WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                    x += nWidth
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    t1 = ds_OtherInfo.Rows(0)("PublicHelp_Any")
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                End If
                ' The EEE flag prints only for text other than empty and "ΟΧΙ" (no). The ToString
                ' test also protects the raw comparison from a null, because AndAlso stops at the
                ' first false.
                If ds_OtherInfo.Rows.Count > 0 AndAlso
                    ds_OtherInfo.Rows(0)("PublicHelp_EEE").ToString <> "" AndAlso
                    ds_OtherInfo.Rows(0)("PublicHelp_EEE") <> "ΟΧΙ" Then
                    t1 = "Η οικογένεια είναι λήπτης του Ελάχιστου Εγγυημένου Εισοδήματος."

                    WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                End If
                ' Help_SocialServices follows the same rule as PublicHelp_EEE, but checks for null
                ' with IsDBNull.
                If ds_OtherInfo.Rows.Count > 0 AndAlso
                    Not IsDBNull(ds_OtherInfo.Rows(0)("Help_SocialServices")) AndAlso
                    ds_OtherInfo.Rows(0)("Help_SocialServices") <> "" AndAlso
                    ds_OtherInfo.Rows(0)("Help_SocialServices") <> "ΟΧΙ" Then
                    t1 = "Η οικογένεια είναι λήπτης Δημοσίου Βοηθήματος από τις Υπηρεσίες Κοινωνικής Ευημερίας."

                    WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                End If

                If ds_OtherInfo.Rows.Count > 0 AndAlso
                    ds_OtherInfo.Rows(0)("Facilities").ToString <> "" Then
                    t1 = "Ο/Η μαθητής/τρια έχει εγκριθεί από την Επαρχιακή Επιτροπή Ειδικής Αγωγής και Εκπαίδευσης για διευκολύνσεις /απαλλαγές ή/και στήριξη όπως αναφέρονται πιο κάτω."
                    WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                    x += nWidth
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    t1 = ds_OtherInfo.Rows(0)("Facilities")
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                End If
                If ds_OtherInfo.Rows.Count > 0 AndAlso
                    ds_OtherInfo.Rows(0)("OtherProblems").ToString <> "" Then
                    t1 = "Άλλου είδους δυσκολίες ή προβλήματα: "
                    WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                    x += nWidth
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                    mWidth = CInt(e.MarginBounds.Width - x + e.MarginBounds.Left)
                    t1 = ds_OtherInfo.Rows(0)("OtherProblems")
                    WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, mWidth, dxy)
                    y += add
                    yLinGenic += add

                    x = e.MarginBounds.Left
                End If
                'The "ΣΤ." section starts no higher than fX
                Dim fX As Int32 = 960
                If y < fX Then
                    Dim FT As Int32 = CInt(fX - y)
                    y += FT
                    yLinGenic += FT
                    x = e.MarginBounds.Left
                End If
                '------------------------------------------------------------------------------------------
                mWidth = e.MarginBounds.Width
                ' The border of section E includes this padding because FT was added to yLinGenic.
                e.Graphics.DrawRectangle(pen, x, yLine, mWidth, yLinGenic)
                ' -----------------------------------------------------------------------------------------
                Dim ST_Text As String = "ΣΤ. ΕΓΓΡΑΦΗ/ΕΠΑΝΕΓΓΡΑΦΗ"
                ' The starting heading is always replaced: re-registration when strSY_re has text,
                ' registration otherwise. In print-all mode the heading therefore reads
                ' re-registration.
                If strSY_re <> "" Then
                    ST_Text = "ΣΤ. ΕΠΑΝΕΓΓΡΑΦΗ"
                Else
                    ST_Text = "ΣΤ. ΕΓΓΡΑΦΗ"
                End If

                rect = New RectangleF(x, y, e.MarginBounds.Width, 20)
                e.Graphics.FillRectangle(Brushes.LightGray, rect.Left, rect.Top, rect.Width, rect.Height)
                e.Graphics.DrawString(ST_Text, FontB, Brushes.Black, rect, sf)
                e.Graphics.DrawRectangle(pen, rect.Left, rect.Top, rect.Width, rect.Height)
                y += rect.Height
                x = e.MarginBounds.Left
                yLine = CInt(y)
                yLinGenic = 0

                ' Section ΣΤ reads only the first matching registration row. When there is none,
                ' the values print as empty strings.
                t1 = "Τάξη: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = CStr(If(ds_Registration.Rows.Count > 0, ds_Registration.Rows(0)("Class"), ""))
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(x, 170)

                t1 = "Τμήμα: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = CStr(If(ds_Registration.Rows.Count > 0, ds_Registration.Rows(0)("Segment"), ""))
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(x, 310)

                ' Class, section, OMP and school year share one row, with fixed stops after the
                ' class and section values.
                t1 = "ΟΜΠ/Κατεύθυνση/Ειδικότητα: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = CStr(If(ds_Registration.Rows.Count > 0, ds_Registration.Rows(0)("OMP"), ""))
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(x, 620)

                t1 = "Σχ. Χρονιά: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = CStr(If(ds_Registration.Rows.Count > 0, ds_Registration.Rows(0)("SchoolYear"), ""))
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(x + e.MarginBounds.Left, 600)

                y += add
                yLinGenic += add
                x = e.MarginBounds.Left

                t1 = "Σχολείο Προέλευσης: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = CStr(If(ds_Registration.Rows.Count > 0, ds_Registration.Rows(0)("SchoolOfOrigin"), ""))
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth

                x = Math.Max(x, 100 + e.MarginBounds.Left)
                t1 = "Βαθμός Έτους: "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = CStr(If(ds_Registration.Rows.Count > 0, ds_Registration.Rows(0)("FinalGrade"), ""))
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth

                x = Math.Max(x + e.MarginBounds.Left, 100)

                y += add
                yLinGenic += add
                x = e.MarginBounds.Left

                ' The two receipt numbers share a row, and the second one starts at least 100
                ' units from the margin.
                t1 = "Αρ. Απόδειξης (ΓΛ 273Β): "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = CStr(If(ds_Registration.Rows.Count > 0, ds_Registration.Rows(0)("ReceiptNo"), ""))
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth

                x = Math.Max(x, 100 + e.MarginBounds.Left)
                t1 = "Αρ. Απόδειξης (ΕΚΔ): "
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, -1, dxy)
                x += nWidth
                t1 = CStr(If(ds_Registration.Rows.Count > 0, ds_Registration.Rows(0)("ExcursionReceiptNo"), ""))
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth

                x = Math.Max(x + e.MarginBounds.Left, 100)

                y += add
                yLinGenic += add

                x = e.MarginBounds.Left

                ' The three signature captions are written with a fixed width of 242: the parent's
                ' at the margin, the date at 300 and the registrar's at 484 units in.
                t1 = "Υπογραφή Γονέα/Κηδεμόνα"
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, 242, dxy)
                x += nWidth
                x = Math.Max(x, 300 + e.MarginBounds.Left)

                t1 = "Ημερομηνία"
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, 242, dxy)
                x += nWidth
                x = Math.Max(x, 484 + e.MarginBounds.Left)

                t1 = "Υπογραφή Υπεύθυνου Εγγραφής"
                WriteText2p(e, t1, nWidth, add, 1, FontB, x, y, sf, Brush, 242, dxy)
                x += nWidth
                ' Three caption heights are left blank for handwritten signatures.
                y += 3 * add
                yLinGenic += 3 * add
                x = e.MarginBounds.Left


                ' An empty cell keeps the left signature column blank under the parent's caption.
                t1 = ""
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(x, 270 + e.MarginBounds.Left)

                ' RegDate prints as the full weekday, day, month name and year in the current
                ' culture. The guard avoids reading a row that is not there.
                t1 = If(ds_Registration.Rows.Count > 0, CDate(ds_Registration.Rows(0)("RegDate")).ToString("dddd, dd MMMM yyyy"), "")
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                x = Math.Max(x, 484 + e.MarginBounds.Left)

                ' Registrant fills the space under the registrar's caption.
                t1 = CStr(If(ds_Registration.Rows.Count > 0, ds_Registration.Rows(0)("Registrant"), ""))
                WriteText2p(e, t1, nWidth, add, 1, FontR, x, y, sf, Brush, -1, dxy)
                x += nWidth
                y += add
                yLinGenic += add

                x = e.MarginBounds.Left
                mWidth = e.MarginBounds.Width
                ' Closes section ΣΤ with a full-width border.
                e.Graphics.DrawRectangle(pen, x, yLine, mWidth, yLinGenic)
                ' -----------------------------------------------------------------------------------------
                LastRec += 1
                ' If more IDs remain, HasMorePages asks for another page and the method returns at
                ' once. The next call rebuilds ArrFilter and prints the entry at index LastRec.
                ' After the last ID the loop runs out and the job ends.
                If LastRec < ArrFilter.Length Then
                    'Added to ensure that printing will take place on the next page
                    e.HasMorePages = True
                    Exit Sub
                End If
            Else
                ' Skips entries already printed on earlier pages.
                k += 1
            End If
        Next
        Finally
            ' Runs on every exit, including the early returns and exceptions, and releases the GDI
            ' objects created at the top of the method.
            DisposeAll(FontMain, FontVsBig, FontVvBigB, FontVvBig, FontVBig, FontVBigR, FontBig, FontR, FontB, FontSr, FontS, FontBI, FontSS, FontMainUnderline, FontMainBold, FontMainReg, FontHeading, pen, sf)
        End Try
    End Sub
End Class
