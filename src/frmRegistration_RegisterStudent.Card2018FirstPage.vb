' Draws the first page of a student's registration card onto a print page. It reads the student,
' other-info, registration and settings rows through RunSqlAccessR. It then paints a header band
' with the school logo, the school name and a photo box, followed by section A with identity,
' birth, document, language, address and contact boxes. Section B is a three-column father/mother
' table that stretches down to the bottom margin. A running x/y cursor moves down the page, and
' MaxY keeps the bottom of the last fixed-height box so later blocks can snap under it. One shared
' StringFormat is re-aligned before each block; the method ends by advancing PageNo and asking for
' another page.
Option Explicit On
Imports System.Data.OleDb
Imports System.IO
Imports System.Math
Imports System.Drawing.Printing

Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every position is derived from e.MarginBounds, so the layout follows the printer margins.
    ''' The student is chosen by the _StudentID field, and the other tables are keyed by that
    ''' student's AM value. Row 0 of the student table is read without a count check, so a matching
    ''' student row must exist before this is called.
    ''' </summary>
    Private Sub PrintCard2018_Page1(ByVal e As PrintPageEventArgs)
        Dim sqltxt As String
        Dim dtSch As DataTable

        ' x and y form the drawing cursor in page units, and both start at the top-left corner of
        ' the margin area.
        Dim x As Single = e.MarginBounds.Left
        Const FontSize = 12
        Const FontName = "Arial"
        Const FontStyleNormal = System.Drawing.FontStyle.Regular
        Const FontStyleBold = System.Drawing.FontStyle.Bold
        Const FontStyleBoldUnder = System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline
        Dim y As Single = e.MarginBounds.Top
        ' MaxY holds the bottom edge of the most recent fixed-height box. Blocks whose text rows
        ' can end above that edge set y = MaxY so the next box starts flush under the previous
        ' one.
        Dim MaxY As Integer = 0
        Dim TMPRect As RectangleF
        Dim fnt1Size As Single = 0

        ' All fonts and the StringFormat created here are handed to DisposeAll on both exits: the
        ' missing-school-name return and the normal end of the page.
        Dim FontMain As New Font(FontName, FontSize, FontStyleBold)
        Dim FontSchoolName16 As New Font("Arial", 18, FontStyle.Regular)
        Dim FontSchoolName16Bold As New Font("Arial", 18, FontStyle.Bold)
        Dim FontSchoolName14 As New Font("Arial", 16, FontStyle.Bold)
        Dim FontTitle As New Font("Arial", 14, FontStyle.Bold)
        Dim FontRP16 As New Font("Arial", 14, FontStyle.Regular)
        Dim FontRPHead As New Font("Arial", 12, FontStyle.Bold)
        Dim FontRPText As New Font("Arial", 10, FontStyle.Regular)
        Dim FontRPTextB As New Font("Arial", 10, FontStyle.Bold)
        Dim FontRPText11 As New Font("Arial", 11, FontStyle.Regular)
        Dim FontRPText11B As New Font("Arial", 11, FontStyle.Bold)
        Dim FontRPTextSub As New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)
        Dim FontRPTextSmlB As New Font("Arial", 8, FontStyle.Bold)
        Dim FontMainR As New Font(FontName, FontSize + 10, FontStyleBoldUnder)
        Dim FontMainBU As New Font(FontName, FontSize, FontStyleBoldUnder)
        Dim FontMainR2 As New Font(FontName, FontSize, FontStyleNormal)
        Dim FontMainR3 As New Font(FontName, FontSize - 3, FontStyleNormal)


        Dim FontBrush As System.Drawing.Brush = System.Drawing.Brushes.Black
        Dim LineSep As Integer = 1

        ' LineLimit keeps only lines that fit completely inside the layout rectangle, and
        ' EllipsisCharacter marks cut text with an ellipsis, so long values stay inside their
        ' boxes. LineAlignment Center centres text vertically in each rectangle.
        Dim SF As New StringFormat(StringFormatFlags.LineLimit)
        SF.Trimming = StringTrimming.EllipsisCharacter
        SF.LineAlignment = StringAlignment.Center


        'Get Student data
        Dim dtStudent As DataTable
        ' The AM-based queries below double any single quote so that an apostrophe stays inside
        ' the SQL string literal; for example O'X is sent as 'O''X'.
        sqltxt = "SELECT * FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        dtStudent = CType(RunSqlAccessR(sqltxt, -10, 0), DataTable)
        ' AM links the student row to the other-info, registration and photo tables used further
        ' down.
        Dim myAM As String = CStr(dtStudent.Rows(0).Item("AM"))
        Dim dtOtherInfo As DataTable

        'Get Student OtherInfo
        sqltxt = "SELECT * FROM tblRegistration_OtherInfo WHERE AM='" & myAM.Replace("'", "''") & "'"
        dtOtherInfo = CType(RunSqlAccessR(sqltxt, -10, 0), DataTable)

        'Get Student Registration
        sqltxt = "SELECT * FROM tblRegistration_Registration WHERE AM='" & myAM.Replace("'", "''") & "'"
        Dim dtRegistration As DataTable = CType(RunSqlAccessR(sqltxt, -10, 0), DataTable)

        'Print separators
        'check if settings request for printing the separators
        Dim PrintSep As Boolean = False 'Default NO
        ' Both flags keep these defaults when Settings has no row or the column is null; only a
        ' non-null value overrides them.
        Dim PrintAM As Boolean = True 'Default Yes
        sqltxt = "SELECT PrintRegSep, PrintAM FROM Settings"
        Dim dtSettings As Object = RunSqlAccessR(sqltxt, -10, 0)
        If dtSettings.Rows.Count > 0 AndAlso Not IsDBNull(dtSettings.Rows(0).Item("PrintRegSep")) Then
            If CType(dtSettings.Rows(0).Item("PrintRegSep"), Boolean) Then PrintSep = True
        End If
        If dtSettings.Rows.Count > 0 AndAlso Not IsDBNull(dtSettings.Rows(0).Item("PrintAM")) Then
            PrintAM = CType(dtSettings.Rows(0).Item("PrintAM"), Boolean)
        End If

        'Check the number of columns that would fit
        Dim NoCols As Integer = CInt(e.MarginBounds.Width / (FontSize * 4)) 'minimum width for a main text column 

        'Set the School name and year from the Settings table
        sqltxt = "SELECT SchoolName FROM Settings"
        ' A missing Settings row or a null SchoolName stops the page before anything is drawn.
        dtSch = CType(RunSqlAccessR(sqltxt, -10, 0), DataTable)
        If dtSch.Rows.Count = 0 OrElse IsDBNull(dtSch.Rows(0).Item("SchoolName")) Then
            ' Asks the user to set the school name and school year in the administrator settings.
            ' On this path HasMorePages keeps its default of False, so the print job ends with
            ' this page.
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf &
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε",
                   CType(MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MsgBoxStyle), "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(FontMain, FontSchoolName16, FontSchoolName16Bold, FontSchoolName14, FontTitle, FontRP16, FontRPHead, FontRPText, FontRPTextB, FontRPText11, FontRPText11B, FontRPTextSub, FontRPTextSmlB, FontMainR, FontMainBU, FontMainR2, FontMainR3, SF)
            Exit Sub
        End If

        'Initiate variables 
        Dim W As Integer = 0 ' width
        Dim H As Integer = 0 ' height
        Dim SecondHead As String = ""
        ' Fixed size of the photo box at the top right, 138 wide by 179 high. The same 179 also
        ' sets the height of the whole header band and of the school-name area.
        Dim DefaultImage() As Integer = {138, 179}
        ' SF is set back to vertically centred, left-aligned text before the header is drawn.
        SF.LineAlignment = StringAlignment.Center
        SF.Alignment = StringAlignment.Near
        MaxY = CInt(y)
        x = e.MarginBounds.Left
        ' Without a logo, the school name starts 100 units right of the left margin. When a logo
        ' is drawn, PhotoRightHead moves to the logo's right edge.
        Dim InitialImage As Integer = 100
        Dim PhotoRightHead As Integer = CInt(x + InitialImage)
        'Initiate dimensions for the rectangle that will hold the logo
        TMPRect = New RectangleF(x, y, InitialImage, InitialImage)
        'Get the School Logo
        sqltxt = "SELECT SchoolLogo FROM Settings"
        ' Row 0 is read directly. The SchoolName check above has already shown that Settings holds
        ' at least one row.
        Dim dt = CType(RunSqlAccessR(sqltxt, -10, 0), DataTable)

        If Not IsDBNull(dt.Rows(0).Item("SchoolLogo")) Then 'logo exists
            ' The logo is stored as a byte array and decoded through a MemoryStream. The decoded
            ' Image is disposed explicitly after drawing, and the stream is disposed by its Using
            ' block.
            Dim PhotoB() As Byte = CType(dt.Rows(0).Item("SchoolLogo"), Byte())
            If Not PhotoB Is Nothing Then
                Using stm As New MemoryStream(PhotoB, 0, PhotoB.Length)
                    ' Position to first Write the logo binary stream that is coming from the database to memory
                    stm.Write(PhotoB, 0, PhotoB.Length)

                    'Initiate new dimensions for the logo according to the binary stream (logo in this case)
                    Dim logoImg As Image = Image.FromStream(stm, True)
                    ' Starts from the logo's native size and rescales it in three passes. Each
                    ' pass multiplies width and height by the same factor, so the aspect ratio is
                    ' kept.
                    TMPRect = New RectangleF(x, y, logoImg.Width, logoImg.Height)

                    'Prepare the photo in order to fit to the page
                    Dim ph As Double = TMPRect.Height
                    Dim pw As Double = TMPRect.Width


                    'Make sure that the bottom of the photo won't go beyond the Default Image bottom
                    'e.MarginBounds.Top + Default Image Height
                    Do While ph + y > DefaultImage(1)
                        ' Shrinks by 1% per pass until y + ph is at most 179. For example, with y
                        ' = 100 a 300-high logo shrinks until ph is 79 or less.
                        ph *= 0.99
                        pw *= 0.99
                    Loop
                    Dim ph1 As Integer = CInt(ph)
                    Dim pw1 As Integer = CInt(pw)
                    TMPRect = New RectangleF(x, y, pw1, ph1)

                    'Make sure that the photo is bigger or equal to the Default Image 
                    ph = TMPRect.Height
                    pw = TMPRect.Width
                    Do While ph < DefaultImage(1)
                        ' Grows by 1% per pass until the height is at least 179. Starting from ph
                        ' = 79, it ends at about 180.
                        ph *= 1.01
                        pw *= 1.01
                    Loop
                    ph1 = CInt(ph)
                    pw1 = CInt(pw)
                    TMPRect = New RectangleF(x, y, pw1, ph1)

                    'Make sure that the rectangle width is smaller than the page width
                    ph = TMPRect.Height
                    pw = TMPRect.Width
                    Do While pw > e.MarginBounds.Width - DefaultImage(0)
                        ' Shrinks again until the width leaves room for the 138-wide photo box.
                        ' With a 650 margin width, for example, the logo may be at most 512 wide.
                        ph *= 0.99
                        pw *= 0.99
                    Loop
                    ph1 = CInt(ph)
                    pw1 = CInt(pw)
                    TMPRect = New RectangleF(x, y, pw1, ph1)
                    ' The school-name rectangle will start at this x, the logo's right edge.
                    PhotoRightHead = CInt(TMPRect.Width + e.MarginBounds.Left)
                    'Draw image to the graphic
                    e.Graphics.DrawImage(logoImg, TMPRect)
                    logoImg.Dispose()
                End Using
            End If
        Else
            'Do Nothing as in this case we will just print the whole thing without a logo
        End If

        'Reset Y location to the top margin
        y = e.MarginBounds.Top
        'RECTANGLE SCHOOL NAME AND PHOTO

        'Initiate new dimensions for the default image 
        TMPRect = New RectangleF(CInt(e.MarginBounds.Right - DefaultImage(0)), y, DefaultImage(0), DefaultImage(1))
        ' The photo box is anchored to the right margin: its left edge is Right − 138 and it runs
        ' 179 down from the top margin. Its outline is drawn whether or not a photo exists.
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)

        'Get student's photo from DB
        Dim dtPhoto As DataTable = Nothing
        Dim amNumber As Long
        ' The photo query uses a numeric AM. An AM that is not a plain integer under the invariant
        ' culture skips the query and leaves dtPhoto as Nothing, which leads to the placeholder
        ' text.
        If Long.TryParse(myAM, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, amNumber) Then
            sqltxt = "SELECT Photo FROM Students WHERE AM=" & amNumber.ToString(System.Globalization.CultureInfo.InvariantCulture)
            dtPhoto = CType(RunSqlAccessR(sqltxt, -10, 0), DataTable)
        End If
        ' The placeholder branch is taken for an unparsable AM, no matching row, or a null Photo.
        If dtPhoto IsNot Nothing AndAlso dtPhoto.Rows.Count > 0 AndAlso Not IsDBNull(dtPhoto.Rows(0).Item("Photo")) Then
            'Draw the student's image on the blank image we already drawn
            Dim PhotoB() As Byte = CType(dtPhoto.Rows(0).Item("Photo"), Byte())
            If Not PhotoB Is Nothing Then
                Using stm As New MemoryStream(PhotoB, 0, PhotoB.Length)
                    stm.Write(PhotoB, 0, PhotoB.Length)
                    Using photoImg As Image = Image.FromStream(stm, True)
                        ' The photo is stretched to exactly 138 by 179, so its own aspect ratio is
                        ' not kept.
                        e.Graphics.DrawImage(photoImg, TMPRect)
                    End Using
                End Using
            End If
        Else
            'Add text to Photo rectangles
            SF.Alignment = StringAlignment.Center
            ' Alignment is switched to Center only for this placeholder and restored to Near
            ' afterwards, because SF is shared with all later text.
            e.Graphics.DrawString("Πρόσφατη Φωτογραφία", FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)
            SF.Alignment = StringAlignment.Near
        End If
        ' <----- Rectangle of Photo

        'RECTANGLE SCHOOL NAME AND PHOTO----­>

        'Update Y location according to the photo's height
        y += TMPRect.Height

        'SCHOOL NAME -----> 
        SF.Alignment = StringAlignment.Center
        ' The school name fills the gap between the logo (or the 100-unit default) and the photo
        ' box, over the full 179-unit header height. Example: Left 100, Width 650, no logo gives
        ' start 200 and width 750 − 138 − 200 = 412.
        TMPRect = New RectangleF(PhotoRightHead, e.MarginBounds.Top, CInt(e.MarginBounds.Width + e.MarginBounds.Left - DefaultImage(0) - PhotoRightHead), DefaultImage(1))

        'Make sure that the schoolname printing is not overlapping with the right default image
        e.Graphics.DrawString(CStr(dtSch.Rows(0).Item("SchoolName")), FontSchoolName14, System.Drawing.Brushes.Black, TMPRect, SF)
        '<----- SCHOOL NAME 
        SF.Alignment = StringAlignment.Center
        ' At this point y is the top margin plus 179, just under the header band.
        x = e.MarginBounds.Left
        ' The card title is centred in a full-width strip 20 high.
        TMPRect = New RectangleF(x, y, e.MarginBounds.Width, 20)
        e.Graphics.DrawString("ΑΤΟΜΙΚΟ ΔΕΛΤΙΟ ΜΑΘΗΤΗ/ΤΡΙΑΣ", FontRPTextB, System.Drawing.Brushes.Black, TMPRect, SF)
        y += TMPRect.Height
        SF.Alignment = StringAlignment.Near
        SF.LineAlignment = StringAlignment.Center
        TMPRect = New RectangleF(x, y, e.MarginBounds.Width, 20)
        ' Section headers are a light-grey band with bold text and an outline. The band is filled
        ' first so the text and the border paint over it.
        e.Graphics.FillRectangle(System.Drawing.Brushes.LightGray, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        e.Graphics.DrawString("Α. ΣΤΟΙΧΕΙΑ ΜΑΘΗΤΗ/ΜΑΘΗΤΡΙΑΣ:", FontRPTextB, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)


        'Student's Info------->
        y += TMPRect.Height
        ' The registration number is right-aligned (Far) in a full-width box 40 high.
        SF.Alignment = StringAlignment.Far
        TMPRect = New RectangleF(x, y, e.MarginBounds.Width, 40)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        e.Graphics.DrawString("Αρ. Μητρώου μαθητή/τριας: " & dtStudent.Rows(0).Item("AM"), FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)

        x = e.MarginBounds.Left
        y += TMPRect.Height
        ' The names box is 120 high, and the half-width rectangle splits it in two: surnames go on
        ' the left and first names on the right.
        TMPRect = New RectangleF(x, y, e.MarginBounds.Width, 120)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)

        TMPRect = New RectangleF(x, y, CSng(e.MarginBounds.Width / 2), 120)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        y += 10


        'FIRST NAME
        SF.Alignment = StringAlignment.Near
        SecondHead = "Επώνυμο: "
        ' W and H are read after each WriteText2p call. W moves x past the label so the value
        ' follows it on the same line, and H moves y down to the next line.
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = CStr(dtStudent.Rows(0).Item("LastName"))
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        ' The right column starts at the page's horizontal midpoint, the same split used by the
        ' half-width rectangles.
        x = CSng(e.MarginBounds.Width / 2 + e.MarginBounds.Left)
        SecondHead = "Όνομα: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = CStr(dtStudent.Rows(0).Item("FirstName"))
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        'FIRST NAME

        x = e.MarginBounds.Left
        y += H
        ' Captions under each name state the alphabet: Greek characters here, Roman characters
        ' under the second pair of names.
        SecondHead = "(Ελληνικοί χαρακτήρες)"
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x = CSng(e.MarginBounds.Width / 2 + e.MarginBounds.Left)
        SecondHead = "(Ελληνικοί χαρακτήρες)"
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)

        'ROMAN NAME
        y += 20
        ' The extra 20, then H, then 10 separate the Greek name pair from the Roman name pair
        ' inside the same 120-high box.
        x = e.MarginBounds.Left
        y += H
        y += 10
        SecondHead = "Επώνυμο: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        ' ToString turns a DBNull Roman name into empty text.
        SecondHead = dtStudent.Rows(0).Item("LastNameRoman").ToString
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x = CSng(e.MarginBounds.Width / 2 + e.MarginBounds.Left)
        SecondHead = "Όνομα: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = dtStudent.Rows(0).Item("FirstNameRoman").ToString
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x = e.MarginBounds.Left
        y += H
        SecondHead = "(Ρομανικοί χαρακτήρες)"
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x = CSng(e.MarginBounds.Width / 2 + e.MarginBounds.Left)
        SecondHead = "(Ρομανικοί χαρακτήρες)"
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)

        'RECTANGLE 'place of birth'
        x = e.MarginBounds.Left
        y += H
        TMPRect = New RectangleF(x, y, e.MarginBounds.Width, 40)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        TMPRect = New RectangleF(x, y, CSng(e.MarginBounds.Width / 2), 40)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        ' Text is placed 20 units below the top of this 40-high box.
        y += 20
        SecondHead = "Τόπος γέννησης: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = dtStudent.Rows(0).Item("BirthPlace").ToString
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x = CSng(e.MarginBounds.Width / 2 + e.MarginBounds.Left)
        SecondHead = "Ημερομηνία Γέννησης: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        If Not IsDBNull(dtStudent.Rows(0).Item("DateOfBirth")) Then
            ' A null birth date prints blank. Otherwise the format gives weekday, two-digit day,
            ' abbreviated month and four-digit year, with names taken from the current culture.
            SecondHead = CDate(dtStudent.Rows(0).Item("DateOfBirth")).ToString("dddd, dd MMM yyyy")
        Else
            SecondHead = ""
        End If
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)

        ' <----- ROW

        x = e.MarginBounds.Left
        y += H
        ' The identity-document block has a fixed height of 170, whatever the five text rows
        ' inside it use.
        TMPRect = New RectangleF(x, y, e.MarginBounds.Width, 170)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        ' MaxY keeps the bottom of the 170-high box so the next section can start under it.
        MaxY = CInt(y + TMPRect.Height)
        y += 10

        'ID
        SecondHead = "1. Αρ. Δελτίου Ταυτότητας: "
        ' Each of the five numbered rows starts at the left margin, 10 units below the previous
        ' row's height H.
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = dtStudent.Rows(0).Item("ID").ToString
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        y += H
        ' <----- ROW

        y += 10
        x = e.MarginBounds.Left
        SecondHead = "2. Αρ. Διαβατηρίου (για υπηκόους ξένων χωρών): "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = dtStudent.Rows(0).Item("Passport").ToString
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        y += H
        ' <----- ROW

        ' ROW ----->
        y += 10
        x = e.MarginBounds.Left
        SecondHead = "3. Αρ.  Αιτητή Διεθνούς Προστασίας (ARC): "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = dtStudent.Rows(0).Item("ARC").ToString
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        y += H
        ' <----- ROW

        ' ROW ----->
        y += 10
        x = e.MarginBounds.Left
        SecondHead = "4. Αρ. Πολιτικού Πρόσφυγα: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = dtStudent.Rows(0).Item("PoliticalRefugeeNo").ToString
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        y += H
        ' <----- ROW

        ' ROW ----->
        y += 10
        x = e.MarginBounds.Left
        SecondHead = "5. Έτος άφιξης στην Κύπρο (στην περίπτωση αλλοδαπού/ής μαθητή/τριας): "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        If IsDBNull(dtStudent.Rows(0).Item("ArrivalYear")) Then
            SecondHead = ""
        Else
            ' A stored arrival year of 0 is treated like null and printed blank.
            SecondHead = CStr(If(dtStudent.Rows(0).Item("ArrivalYear") = 0, "", dtStudent.Rows(0).Item("ArrivalYear")))
        End If
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        y += H
        ' <----- ROW

        'RELIGIOUS STATUS, CITIZENSHIP----->

        y += 10
        ' y jumps to MaxY, the bottom of the 170-high box, which replaces the cursor built up by
        ' the rows above.
        y = MaxY
        x = e.MarginBounds.Left
        TMPRect = New RectangleF(x, y, e.MarginBounds.Width, 40)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        TMPRect = New RectangleF(x, y, CSng(e.MarginBounds.Width / 2), 40)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        ' MaxY moves to the bottom of the 40-high religion/citizenship row.
        MaxY = CInt(y + TMPRect.Height)
        y += 20

        SecondHead = "Θρήσκευμα: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = dtStudent.Rows(0).Item("ReligiousStatus").ToString
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x = CSng(e.MarginBounds.Width / 2 + e.MarginBounds.Left)
        SecondHead = "Υπηκοότητα: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = dtStudent.Rows(0).Item("Citizenship").ToString
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        y += H

        'RELIGIOUS STATUS, CITIZENSHIP----<
        x = e.MarginBounds.Left
        'NATIVE LANGUAGE----->
        TMPRect = New RectangleF(x, y, e.MarginBounds.Width, 30)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        ' MaxY tracks the bottom of the 30-high native-language box.
        MaxY = CInt(y + TMPRect.Height)
        y += 10
        SecondHead = "Μητρική γλώσσα/γλώσσες: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        ' Joins every other-info row that has a non-empty native language with ", ". Two rows X
        ' and Y build "X, Y, ", and the last two characters are cut to give "X, Y". With no rows
        ' the text stays empty and no cut is made.
        Dim flrows() As DataRow = dtOtherInfo.Select("StudentNativeLanguage <>''")
        Dim TMPText As String = ""
        For Each r As DataRow In flrows
            TMPText += r.Item("StudentNativeLanguage") & ", "
        Next
        If flrows.Count > 0 Then TMPText = Strings.Left(TMPText, TMPText.Length - 2)
        SecondHead = TMPText
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        y += H

        'NATIVE LANGUAGE----<
        x = e.MarginBounds.Left
        ' ADDRESS   ----->
        TMPRect = New RectangleF(x, y, e.MarginBounds.Width, 70)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        ' MaxY marks the bottom of the 70-high address box, which the contacts row snaps to.
        MaxY = CInt(y + TMPRect.Height)
        y += 10
        SecondHead = "Διεύθυνση Διαμονής: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = dtStudent.Rows(0).Item("HomeAddress").ToString
        ' The address is the only value here drawn with 2 and an explicit width instead of 1 and
        ' -1.
        WriteText2p(e, SecondHead, W, H, 2, FontRPText, CInt(x), CInt(y), SF, FontBrush, CInt(e.MarginBounds.Width - x), 20)
        y += H

        x = e.MarginBounds.Left

        SecondHead = "Τ.Τ.: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = dtStudent.Rows(0).Item("PostalCode").ToString
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        x += 50 '30 for empty space and 20 for 1.5 left and right border
        SecondHead = "Δήμος/Κοινότητα: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = dtStudent.Rows(0).Item("TownVillage").ToString
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        ' ADDRESS   -----<

        ' CONTACTS   ----->
        y = MaxY
        ' y returns to MaxY, the bottom of the address box, whatever the address text consumed.
        x = e.MarginBounds.Left
        TMPRect = New RectangleF(x, y, e.MarginBounds.Width, 40)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        TMPRect = New RectangleF(x, y, CSng(e.MarginBounds.Width / 2), 40)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        ' MaxY marks the bottom of the contacts row, where the parent heading starts.
        MaxY = CInt(y + TMPRect.Height)
        y += 20
        SecondHead = "Τηλ. οικίας: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = dtStudent.Rows(0).Item("HomeLandLine").ToString
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x = CSng(e.MarginBounds.Width / 2 + e.MarginBounds.Left)
        SecondHead = "Αρ. Κινητού Τηλ.: "
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        x += W
        SecondHead = dtStudent.Rows(0).Item("StMobNo").ToString
        WriteText2p(e, SecondHead, W, H, 1, FontRPText, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        ' CONTACTS   -----<

        'PARENT INFO HEADING -----
        y = MaxY
        x = e.MarginBounds.Left
        TMPRect = New RectangleF(x, y, e.MarginBounds.Width, 20)
        e.Graphics.FillRectangle(System.Drawing.Brushes.LightGray, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        e.Graphics.DrawString("Β. Στοιχεία Γονέων/Κηδεμόνων:", FontRPTextB, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)

        'PARENT INFO HEADING -----<
        y += TMPRect.Height

        'TWO SQUARES
        Dim C1 As Integer = CInt(e.MarginBounds.Width * 10 / 32)
        ' Parent-table columns take 10/32, 11/32 and 11/32 of the margin width; a 640 width gives
        ' 200, 220 and 220.
        Dim C2 As Integer = CInt(e.MarginBounds.Width * 11 / 32)
        Dim C3 As Integer = CInt(e.MarginBounds.Width * 11 / 32)
        ' H1 is the standard row height. The communication-language row uses twice this, and the
        ' last row takes whatever height remains.
        Dim H1 As Integer = 30
        TMPRect = New RectangleF(x, y, C1, H1)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C2, H1)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)

        SF.Alignment = StringAlignment.Center
        SecondHead = "Πατέρας/Κηδεμόνας"
        ' The column headings are centred, and Near is restored before the label rows.
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)

        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C3, H1)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        SF.Alignment = StringAlignment.Center
        SecondHead = "Μητέρα/Κηδεμόνας"
        WriteText2p(e, SecondHead, W, H, 1, FontRPTextB, CInt(x), CInt(y), SF, FontBrush, -1, 20)
        y += TMPRect.Height

        x = e.MarginBounds.Left
        SF.Alignment = StringAlignment.Near
        TMPRect = New RectangleF(x, y, C1, H1)
        ' In each row, column 1 holds the bold label, column 2 the father's value and column 3 the
        ' mother's, with every cell outlined.
        e.Graphics.DrawString("Επώνυμο:", FontRPTextB, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C2, H1)
        e.Graphics.DrawString(dtStudent.Rows(0).Item("FatherLastName").ToString, FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C3, H1)
        e.Graphics.DrawString(dtStudent.Rows(0).Item("MotherLastName").ToString, FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        x = e.MarginBounds.Left
        y += TMPRect.Height

        SF.Alignment = StringAlignment.Near
        SF.LineAlignment = StringAlignment.Center

        TMPRect = New RectangleF(x, y, C1, H1)
        e.Graphics.DrawString("Όνομα:", FontRPTextB, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C2, H1)
        e.Graphics.DrawString(dtStudent.Rows(0).Item("FatherName").ToString, FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C3, H1)
        e.Graphics.DrawString(dtStudent.Rows(0).Item("MotherName").ToString, FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)

        x = e.MarginBounds.Left
        y += TMPRect.Height
        SF.Alignment = StringAlignment.Near
        SF.LineAlignment = StringAlignment.Center
        TMPRect = New RectangleF(x, y, C1, H1)
        e.Graphics.DrawString("Χώρα Καταγωγής:", FontRPTextB, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C2, H1)
        e.Graphics.DrawString(dtStudent.Rows(0).Item("F_Origin").ToString, FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C3, H1)
        e.Graphics.DrawString(dtStudent.Rows(0).Item("M_Origin").ToString, FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)

        x = e.MarginBounds.Left
        y += TMPRect.Height
        SF.Alignment = StringAlignment.Near
        SF.LineAlignment = StringAlignment.Center
        TMPRect = New RectangleF(x, y, C1, H1)
        e.Graphics.DrawString("Κοινότητα/Πόλη Καταγωγής:", FontRPTextB, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C2, H1)
        e.Graphics.DrawString(dtStudent.Rows(0).Item("F_Origin_Town").ToString, FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C3, H1)
        e.Graphics.DrawString(dtStudent.Rows(0).Item("M_Origin_Town").ToString, FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)

        x = e.MarginBounds.Left
        y += TMPRect.Height
        SF.Alignment = StringAlignment.Near
        SF.LineAlignment = StringAlignment.Center
        TMPRect = New RectangleF(x, y, C1, 2 * H1)
        e.Graphics.DrawString("Γλώσσα επικοινωνίας με το παιδί:", FontRPTextB, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C2, 2 * H1)
        e.Graphics.DrawString(dtStudent.Rows(0).Item("FatherCommunicationLanguage").ToString, FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)
        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C3, 2 * H1)
        e.Graphics.DrawString(dtStudent.Rows(0).Item("MotherCommunicationLanguage").ToString, FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)

        x = e.MarginBounds.Left
        y += TMPRect.Height
        ' The last row stretches to the bottom margin: H1 = Top + Height − y. For example, Top
        ' 100, Height 900 and y 850 give 150.
        H1 = CInt(e.MarginBounds.Height - y + e.MarginBounds.Top)
        SF.Alignment = StringAlignment.Near
        SF.LineAlignment = StringAlignment.Center
        TMPRect = New RectangleF(x, y, C1, H1)
        e.Graphics.DrawString("Εκτοπισμένος (ΝΑΙ/ΟΧΙ). Αν ναι, δηλώστε από πού (Κοινότητα/Πόλη) και αριθμό προσφυγικής ταυτότητας.:", FontRPTextB, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)

        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C2, H1)
        ' OrElse short-circuits, so a null FatherRefugee prints "ΟΧΙ" without reaching the = 0
        ' comparison. Any non-zero value prints "ΝΑΙ" followed by the origin and the ID on
        ' separate lines.
        e.Graphics.DrawString(If(IsDBNull(dtStudent.Rows(0).Item("FatherRefugee")) OrElse dtStudent.Rows(0).Item("FatherRefugee") = 0, "ΟΧΙ",
                                    "ΝΑΙ" & vbCrLf & dtStudent.Rows(0).Item("FatherRefugee_From").ToString & vbCrLf &
                                    dtStudent.Rows(0).Item("FatherRefugee_ID").ToString), FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)

        x += TMPRect.Width
        TMPRect = New RectangleF(x, y, C3, H1)
        ' The mother's column applies the same null-or-zero rule to the MotherRefugee fields.
        e.Graphics.DrawString(If(IsDBNull(dtStudent.Rows(0).Item("MotherRefugee")) OrElse dtStudent.Rows(0).Item("MotherRefugee") = 0, "ΟΧΙ",
                                    "ΝΑΙ" & vbCrLf & dtStudent.Rows(0).Item("MotherRefugee_From").ToString & vbCrLf &
                                    dtStudent.Rows(0).Item("MotherRefugee_ID").ToString), FontRPText, System.Drawing.Brushes.Black, TMPRect, SF)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)

        x = e.MarginBounds.Left
        y = e.MarginBounds.Top
        ' Outlines the whole margin area last, so the frame encloses every section.
        TMPRect = New RectangleF(x, y, e.MarginBounds.Width, e.MarginBounds.Height)
        e.Graphics.DrawRectangle(Pens.Black, TMPRect.Left, TMPRect.Top, TMPRect.Width, TMPRect.Height)


        'PARENT INFO HEADING -----<
        PageNo += 1


        ' PageNo was advanced just above. HasMorePages = True makes the print engine raise
        ' PrintPage again for the card's next page.
        e.HasMorePages = True
        ' Releases the fonts and the StringFormat, mirroring the DisposeAll call on the
        ' early-return path.
        DisposeAll(FontMain, FontSchoolName16, FontSchoolName16Bold, FontSchoolName14, FontTitle, FontRP16, FontRPHead, FontRPText, FontRPTextB, FontRPText11, FontRPText11B, FontRPTextSub, FontRPTextSmlB, FontMainR, FontMainBU, FontMainR2, FontMainR3, SF)
    End Sub

End Class
