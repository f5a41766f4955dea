' Draws a student's registration form onto the printer graphics, one page per PrintPage call: the
' class field PageNo picks the page, and the handler then advances PageNo and sets HasMorePages so
' the next call draws the next page. Every call reloads the student's registration row by
' _StudentID, the OtherInfo rows by that row's AM, and the Settings flags, so each page is drawn
' from freshly queried data. Layout uses two cursors, Px and Py, and one reused RectangleF. Each
' cell is placed at the cursors and drawn, then the cursors advance by that cell's width or
' height, with most widths multiples of CalcWidth so that full rows span 48 units. Pages 4 and 5
' hand their drawing to PrintCustomFieldsPage and PrintP2_New, and once the Try is entered, every
' font and the shared StringFormat are passed to DisposeAll in the Finally block on each way out.
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one page of the registration form per call. Page 1 holds the header, photo, student
    ''' details and parents. Page 2 holds work details, phones, family status, siblings and
    ''' guardians. Page 3 holds emergency contacts, the welfare questions and, when there are no
    ''' custom fields, the signatures. Page 4 prints custom-field questions, and page 5 prints the
    ''' three PrintP2_New sections.
    ''' </summary>
    Sub PrintDocument2_New_PrintPage(sender As Object, e As PrintPageEventArgs) 'Print Page Event Handler - Assembly Student's Data for Registration
        ' Sql is rebuilt before each query, with values concatenated into the text. AM is wrapped
        ' in quotes and its single quotes are doubled by Replace, so an AM such as ab'c becomes
        ' the literal 'ab''c' and stays inside the quotes.
        Dim Sql As String
        Dim dt As DataTable 'Students

        ' Px is the horizontal cursor: a cell is placed at Px, and Px then grows by that cell's
        ' width. Each new row puts Px back at MarginBounds.Left, so the column widths in a row
        ' decide where every later cell in that row starts.
        Dim Px As Single
        ' Px and Py start each call at the top-left margin. Pages 2 and 3 draw from these values
        ' without resetting them.
        Px = e.MarginBounds.Left

        ' Py is the vertical cursor. Most rows advance it by ImageArea.Height, so the height of
        ' whichever rectangle was built last decides how far the next row moves. Several steps
        ' below rebuild ImageArea only to get that height right.
        Dim Py As Single
        ' ImageArea is reused for every frame and every text cell. A frame is usually drawn first
        ' at full size, and text cells are then built inside it with smaller sizes, which is why
        ' the same position often appears twice in a row with different widths or heights.
        Dim ImageArea As RectangleF
        Dim i As Integer

        Dim StudentSurname As String
        Dim StudentName As String
        Dim OtherNames As String
        Dim AdminNumber As String
        Dim Sex As String

        Dim FontSizepx As Integer
        Dim FontSizepx1 As Integer
        Dim Fontpx As String
        Dim FontStyleBold As FontStyle = FontStyle.Bold
        Dim FontStyleBold1 As FontStyle
        ' FontStyle is a flags enumeration, so Or merges Bold and Underline into one style value.
        Dim FontStyleBoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim FontStyleNormal As FontStyle = FontStyle.Regular

        Py = e.MarginBounds.Top

        ' Font sizes given here without a unit are in points, the default unit of the Font
        ' constructor. FontSizepx is the base size for the three Fontpx-based fonts created
        ' further down.
        FontSizepx = 12
        Fontpx = "Arial"

        Dim FontDefault As Font
        Dim StudentSurnameFont As Font
        Dim StudentNameFont As Font
        Dim StudentSurnameFontSmall As Font
        Dim StudentNameFontSmall As Font
        Dim ClassNameFont As Font
        ' Each Font created in this block is passed to DisposeAll in the Finally block at the end.
        ' A font added here has to be added to that call as well, or it is not released when the
        ' page is done.
        FontDefault = New Font(Fontpx, FontSizepx, FontStyleBold)
        StudentSurnameFont = New Font("Arial", 18, FontStyle.Regular)
        StudentNameFont = New Font("Arial", 18, FontStyle.Bold)
        StudentSurnameFontSmall = New Font("Arial", 16, FontStyle.Bold)
        StudentNameFontSmall = New Font("Arial", 14, FontStyle.Bold)
        ClassNameFont = New Font("Arial", 12, FontStyle.Bold)

        ' These two 10-point fonts carry most of pages 1 to 3: BirthPlaceFontBold for labels and
        ' headings, and BirthPlaceFont for the values read from the database.
        Dim BirthPlaceFont As Font = New Font("Arial", 10, FontStyle.Regular)
        Dim BirthPlaceFontBold As Font = New Font("Arial", 10, FontStyle.Bold)

        'Font for Absence drawing
        Dim AbsenceLabelFont As Font = New Font("Arial", 11, FontStyle.Regular)
        ' LessonNameFont, 11-point bold, prints the Γ2 to Γ4 numbers, the Γ4 labels and the Γ2 and
        ' Γ4 attachment notes. AbsenceLabelFont, 11-point regular, prints the Γ and Δ paragraph
        ' text. AbsenceSignFont, 8-point bold, prints the small captions under the name rows and
        ' under the children count.
        Dim LessonNameFont As Font = New Font("Arial", 11, FontStyle.Bold)
        Dim AbsenceSumFont As Font = New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)
        Dim AbsenceSignFont As Font = New Font("Arial", 8, FontStyle.Bold)


        ' FontSizepx1 is 12 + 10 = 22 points. It is used only for the bold, underlined surname
        ' font created next.
        FontSizepx1 = FontSizepx + 10
        Dim StudentSurnameFontBoldUnderline As Font
        StudentSurnameFontBoldUnderline = New Font(Fontpx, FontSizepx1, FontStyleBoldUnderline)
        Dim StudentSurnameFontUnderline As Font
        StudentSurnameFontUnderline = New Font(Fontpx, FontSizepx, FontStyleBoldUnderline)
        Dim StudentNameFontNormal As Font
        StudentNameFontNormal = New Font(Fontpx, FontSizepx, FontStyleNormal)
        Dim LastUpdateFont As Font
        ' LastUpdateFont is 12 − 3 = 9 points, regular.
        LastUpdateFont = New Font(Fontpx, FontSizepx - 3, FontStyleNormal)

        Dim br As Brush
        br = Brushes.Black

        Dim totalwidth As Integer
        totalwidth = 1
        ' This single StringFormat is shared by every cell, and its Alignment and LineAlignment
        ' keep changing. That is why almost every block sets both again before drawing. LineLimit
        ' draws only lines that fit wholly in the cell, and EllipsisCharacter cuts long text with
        ' "...", so overlong values are shortened instead of spilling into the next cell.
        Dim format As New StringFormat(StringFormatFlags.LineLimit) With {
                .Trimming = StringTrimming.EllipsisCharacter,
                .LineAlignment = StringAlignment.Center
            }

        ' The Try has no Catch. An exception from a query, a missing column or a date conversion
        ' still propagates to the code that started printing, while the Finally block still hands
        ' the fonts and the StringFormat to DisposeAll.
        Try
        Dim dtReg As DataTable 'Registration
        Dim dtOtherInfo As DataTable 'Other Info
        Dim dtRegistration As DataTable 'Data Registration
        ' DR holds the result of each DataTable.Select call, and each section reassigns it before
        ' reading it. Select returns an empty array, never Nothing, when no row matches, so the
        ' Count checks and For Each loops below are safe to run on no data.
        Dim DR() As DataRow

        'STUDENT
        '-------
        Sql = "SELECT * FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        ' All of these queries run again on every page call, not only on page 1. Rows(0) requires
        ' that _StudentID matches a registration row; with no match this line throws before
        ' anything is drawn.
        dtReg = RunSqlAccessR(Sql) 'Registration
        ' StAM ties the other lookups to this student: OtherInfo, Registration, the Students photo
        ' and the custom-field answers are all filtered by it.
        Dim StAM As String = dtReg.Rows(0).Item("AM")

        'OTHER INFO
        '----------
        Sql = "SELECT * FROM tblRegistration_OtherInfo WHERE AM=" & "'" & Replace(StAM, "'", "''") & "'"
        ' dtOtherInfo can hold several rows for one student. Each section below selects only the
        ' rows whose own column is non-empty, so one row can supply a language, another a sibling
        ' and another a contact person.
        dtOtherInfo = RunSqlAccessR(Sql) 'Other Info

        'DATA REGISTRATION
        '-----------------
        Sql = "SELECT * FROM tblRegistration_Registration WHERE AM=" & "'" & Replace(StAM, "'", "''") & "'"
        dtRegistration = RunSqlAccessR(Sql) 'Registration Data


        'Settings 
        Dim PrintRegSep As Boolean = False
        Dim PrintAM As Boolean = True
        Dim SettingsSql As String = "SELECT PrintRegSep, PrintAM FROM Settings"
        ' SettingsDs is typed Object, so its Rows and Item members below are resolved at run time
        ' through late binding. Only the first Settings row is read.
        Dim SettingsDs As Object = RunSqlAccessR(SettingsSql)

        ' A missing Settings row or a null column keeps the defaults above: no separator page, and
        ' the AM number printed.
        If SettingsDs.Rows.Count > 0 Then
            ' IsDBNull is checked first because a null column value cannot be converted to the
            ' Boolean that the inner If needs.
            If Not IsDBNull(SettingsDs.Rows(0).Item("PrintRegSep")) Then
                ' Only a value that converts to True switches the separator on. A stored False
                ' leaves the default in place.
                If SettingsDs.Rows(0).Item("PrintRegSep") Then PrintRegSep = True
            End If
        End If

        If SettingsDs.Rows.Count > 0 Then
            ' Unlike PrintRegSep, PrintAM takes the stored value directly, so a stored False turns
            ' the AM number off on page 1.
            If Not IsDBNull(SettingsDs.Rows(0).Item("PrintAM")) Then PrintAM = SettingsDs.Rows(0).Item("PrintAM")
        End If


        ' Every column width on the form is a multiple of CalcWidth, and each full row adds up to
        ' 48 units. "/" gives a Double that is rounded to the nearest Integer on assignment, so
        ' the table can come out slightly narrower or wider than the margins. For example, a
        ' MarginBounds.Width of 627 gives 13.06, stored as 13, so full rows are 624 wide.
        Dim CalcWidth As Integer = e.MarginBounds.Width / 48

        ' Each PrintPage call draws one page, chosen by the class field PageNo, then advances
        ' PageNo and sets HasMorePages. Nothing in this handler sets PageNo back to 1, so it must
        ' already be 1 when a print run starts. A PageNo outside 1 to 5 draws nothing and, with
        ' HasMorePages left False, ends the job.
        If PageNo = 1 Then

            Dim dtSchool As DataTable
            Sql = "SELECT SchoolName FROM Settings"
            ' dtSchool is queried only on the page 1 call. Its first row's SchoolName fills the
            ' header beside the logo.
            dtSchool = RunSqlAccessR(Sql)

            ' With no Settings row the handler leaves before drawing anything. HasMorePages stays
            ' False, so the job ends after this one empty page.
            If dtSchool.Rows.Count = 0 Then
                ' MsgBox is modal, so this handler and the print run wait until the user closes
                ' the message.
                MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
                ' Exit Sub inside the Try still runs the Finally block, so the fonts and the
                ' format are released on this path too. PageNo stays 1.
                Exit Sub
            End If

            ' Page 1 sets both cursors again, to the same margin values they were given at the
            ' start of the handler.
            Px = e.MarginBounds.Left
            Py = e.MarginBounds.Top

            Dim ImageWidth As Integer
            ' Coordinates follow MarginBounds, which are in hundredths of an inch, so the 100-unit
            ' logo square is about one inch on each side. The header row uses the same 100 as its
            ' height.
            ImageWidth = 100
            ImageArea = New RectangleF(Px, Py, ImageWidth, ImageWidth)

            'LOGO
            '----
            'Detect if Photo Exists
            Dim PhotoSql As String = "SELECT SchoolLogo FROM Settings"
            ' The logo is read by a separate query, because dtSchool selected only SchoolName.
            Dim PhotoDs As DataTable = RunSqlAccessR(PhotoSql)

            ' A Settings row exists at this point, because the SchoolName query on the same table
            ' returned one. A null SchoolLogo just leaves the logo square empty.
            If Not IsDBNull(PhotoDs.Rows(0).Item("SchoolLogo")) Then
                ' The stored value is taken as the raw image bytes. The Object column value is
                ' converted implicitly to Byte(), which requires a binary column.
                Dim PhotoByte As Byte() = PhotoDs.Rows(0).Item("SchoolLogo")

                If Not PhotoByte Is Nothing Then

                    ' Image.FromStream needs its stream while the image is in use, so the image is
                    ' drawn inside the Using block, before the stream is disposed.
                    Using MS As New System.IO.MemoryStream(PhotoByte, 0, PhotoByte.Length)
                        MS.Write(PhotoByte, 0, PhotoByte.Length)
                        ' The True argument tells GDI+ to apply any color-management data embedded
                        ' in the image. Bytes that are not a valid image make FromStream throw,
                        ' which ends this call with an exception.
                        Using Img As Image = Image.FromStream(MS, True)
                            ' DrawImage with a destination rectangle scales the logo to fill the
                            ' whole 100 × 100 square, so the picture's proportions follow the
                            ' square.
                            e.Graphics.DrawImage(Img, ImageArea)
                        End Using

                    End Using 'MemoryStream

                End If 'If Not PhotoByte Is Nothing Then

            Else

            End If

            'TABLE borders
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, ImageWidth)
            ' This frame spans the full 48 units and the 100 height, so the logo and the school
            ' name share one outer border.
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            ' Reset to the 100-wide logo square so that Px moves past the logo. The school name
            ' then fills the remaining 48 * CalcWidth - 100.
            ImageArea = New RectangleF(Px, Py, ImageWidth, ImageWidth)
            Px = Px + ImageArea.Width


            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth - ImageWidth, ImageWidth)

            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth - ImageWidth, ImageWidth)
            ' The school name is centred both ways in the 18-point regular font. Its DataRow value
            ' is converted to String for DrawString.
            e.Graphics.DrawString(dtSchool.Rows(0).Item("SchoolName"), StudentSurnameFont, Brushes.Black, ImageArea, format)

            'Second Column
            Dim cA As Integer() = {138, 179}
            ' cA holds the photo box size: 138 wide and 179 tall. The title and section A cells
            ' are narrowed by cA(0) so that they stop at the photo's left edge. Their heights, 47
            ' + 22 + 110, add up to 179, so the photo box ends exactly where the names block
            ' starts.
            Px = e.MarginBounds.Left
            ' ImageArea is still the 100-high header cell here, so Py moves below the logo row.
            Py = Py + ImageArea.Height

            'TABLE borders
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth - cA(0), 47)
            ' The title cell stops at the photo box's left edge. With CalcWidth 13 it is 624 − 138
            ' = 486 wide and 47 high.
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth - cA(0), 47)
            e.Graphics.DrawString("ΑΤΟΜΙΚΟ ΔΕΛΤΙΟ ΜΑΘΗΤΗ/ΤΡΙΑΣ", StudentNameFontSmall, Brushes.Black, ImageArea, format)

            ' The photo box is anchored to the right edge of the 48-unit table.
            ImageArea = New RectangleF(e.MarginBounds.Left + 48 * CalcWidth - cA(0), Py, cA(0), cA(1))
            ' This frame's left edge is 48 * CalcWidth − 138 from the margin, which is the right
            ' end of the title cell, so the title and the photo meet without a gap.
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'Detect if Photo Exists
            Dim PhotoDsS As DataTable = RunSqlAccessR("SELECT Photo FROM Students WHERE AM=" & StAM)

            ' "Φωτογραφία" is printed in the box when the student has no Students row or has a
            ' null Photo. The format is still centred from the title above.
            If PhotoDsS.Rows.Count > 0 Then
                If Not IsDBNull(PhotoDsS.Rows(0).Item("Photo")) Then

                    Dim PhotoByte As Byte() = PhotoDsS.Rows(0).Item("Photo")

                    If Not PhotoByte Is Nothing Then


                        Using MS As New System.IO.MemoryStream(PhotoByte, 0, PhotoByte.Length)
                            MS.Write(PhotoByte, 0, PhotoByte.Length)
                            Using Img As Image = Image.FromStream(MS, True)
                                ' The photo is scaled to fill the whole 138 × 179 box, so its
                                ' proportions follow the box rather than the picture.
                                e.Graphics.DrawImage(Img, ImageArea)
                            End Using

                        End Using 'MemoryStream

                    End If 'If Not PhotoByte Is Nothing Then
                Else
                    e.Graphics.DrawString("Φωτογραφία", BirthPlaceFont, Brushes.Black, ImageArea, format)

                End If 'If Not IsDBNull
            Else
                e.Graphics.DrawString("Φωτογραφία", BirthPlaceFont, Brushes.Black, ImageArea, format)

            End If

            ' ImageArea is rebuilt here only so that the Py step below moves by the 47-high title
            ' row. If it were left as the 179-high photo box, every later row on page 1 would
            ' shift down by 132.
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 47)
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth - cA(0), 22)
            ' The grey fill is painted before the border. Drawing the border second keeps its
            ' black line on top; in the reverse order the fill would cover the border.
            e.Graphics.FillRectangle(Brushes.LightGray, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth - cA(0), 22)
            ' Section A's heading sits at the left, vertically centred, in the 10-point bold font.
            e.Graphics.DrawString("Α. ΣΤΟΙΧΕΙΑ ΜΑΘΗΤΗ/ΜΑΘΗΤΡΙΑΣ:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)


            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            ' This 110-high frame holds five 22-high lines: the ID row, the arrival row, one empty
            ' line and the two-line stay-permit text.
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth - cA(0), 110)
            ' The frame is drawn first, and the five lines are then placed inside it without
            ' borders of their own, so only the outer edge shows.
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            'ID
            ImageArea = New RectangleF(Px, Py, 12 * CalcWidth, 22)
            ' The ID row uses 12 + 6 + 14 + 5 = 37 units, which stays left of the photo box. With
            ' CalcWidth 13 that is 481 of the 486 available (624 − 138).
            e.Graphics.DrawString("Αρ. Δελτίου Ταυτότητας:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 6 * CalcWidth, 22)
            ' Values from Item are Object and are converted to String for DrawString. With the
            ' implicit conversion, a DBNull column raises InvalidCastException instead of printing
            ' blank, so these columns are expected to hold values.
            e.Graphics.DrawString(dtReg.Rows(0).Item("ID"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 14 * CalcWidth, 22)
            e.Graphics.DrawString("Αρ. Μητρώου μαθητή/τριας:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 5 * CalcWidth, 22)
            ' When PrintAM is False the cell is still laid out but printed empty, so the layout
            ' does not change.
            e.Graphics.DrawString(If(PrintAM, dtReg.Rows(0).Item("AM"), ""), BirthPlaceFont, Brushes.Black, ImageArea, format)

            'ARRIVAL
            Py = Py + ImageArea.Height
            Px = e.MarginBounds.Left
            ImageArea = New RectangleF(Px, Py, 12 * CalcWidth, 22)
            ' The arrival row is 12 + 21 + 15 = 48 units: the bold label, the explanation in the
            ' regular font, then the year.
            e.Graphics.DrawString("Έτος άφιξης στην Κύπρο", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 21 * CalcWidth, 22)
            e.Graphics.DrawString("(στην περίπτωση αλλοδαπού/πής μαθητή/τριας):", BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 15 * CalcWidth, 22)
            ' An ArrivalYear of 0 prints as blank.
            e.Graphics.DrawString(If(dtReg.Rows(0).Item("ArrivalYear") = 0, "", dtReg.Rows(0).Item("ArrivalYear")), BirthPlaceFont, Brushes.Black, ImageArea, format)

            ' Two steps of 22 leave one empty line before the stay-permit text.
            Py = Py + ImageArea.Height
            Py = Py + ImageArea.Height
            Px = e.MarginBounds.Left
            ImageArea = New RectangleF(Px, Py, 25 * CalcWidth, 22)
            ' The stay-permit label is split over two lines of 25 and 23 units. The permit number
            ' follows the second part in a 25-unit cell.
            e.Graphics.DrawString("Στην περίπτωση Υπηκόων Τρίτων Χωρών σημειώστε", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Py = Py + ImageArea.Height
            Px = e.MarginBounds.Left
            ImageArea = New RectangleF(Px, Py, 23 * CalcWidth, 22)
            e.Graphics.DrawString("τον αριθμό της άδειας παραμονής στην Κύπρο:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 25 * CalcWidth, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("StayPermitNumber"), BirthPlaceFont, Brushes.Black, ImageArea, format)


            'ROW Names
            Px = e.MarginBounds.Left
            ' Py is now at the bottom of the 110 frame: 22 for the ID row, 22 for the arrival row,
            ' 22 empty, and 44 for the two permit lines.
            Py = Py + ImageArea.Height


            'outer rectangle
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 110)
            ' The height 110 is 11 padding + 22 Greek names + 22 caption + 11 padding + 22 Roman
            ' names + 22 caption. These match the steps Py takes below, so the next block starts
            ' on this frame's bottom edge.
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'grass
            ImageArea = New RectangleF(Px, Py, 24 * CalcWidth, 110)
            ' Drawing the left 24-unit half as its own rectangle adds the vertical divider between
            ' the surname half and the first-name half.
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            ' This adds 11 units of top padding inside the names block; another 11 is added before
            ' the Roman names.
            Py = Py + 11


            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            'LAST NAME
            ImageArea = New RectangleF(Px, Py, 6 * CalcWidth, 22)
            ' Each half of the names block is 24 units: the left half holds label 6 + surname 18,
            ' and the right half holds label 4 + first name 20.
            e.Graphics.DrawString("Επώνυμο:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 18 * CalcWidth, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("LastName"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 4 * CalcWidth, 22)
            e.Graphics.DrawString("Όνομα:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 20 * CalcWidth, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("FirstName"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ' The caption cell starts 5 units higher so that it sits closer under the field it
            ' explains.
            ImageArea = New RectangleF(Px, Py - 5, 24 * CalcWidth, 22)
            ' The same caption is drawn twice, once under the surname half and once under the
            ' first-name half.
            e.Graphics.DrawString("(ελληνικοί χαρακτήρες)", AbsenceSignFont, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py - 5, 24 * CalcWidth, 22)
            e.Graphics.DrawString("(ελληνικοί χαρακτήρες)", AbsenceSignFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            Py = Py + 11
            'LAST NAME
            ImageArea = New RectangleF(Px, Py, 6 * CalcWidth, 22)
            e.Graphics.DrawString("Επώνυμο:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 18 * CalcWidth, 22)
            ' The second pair reads the Roman-character columns, with the same 6 + 18 and 4 + 20
            ' split as the Greek pair above.
            e.Graphics.DrawString(dtReg.Rows(0).Item("LastNameRoman"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 4 * CalcWidth, 22)
            e.Graphics.DrawString("Όνομα:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 20 * CalcWidth, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("FirstNameRoman"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ImageArea = New RectangleF(Px, Py - 5, 24 * CalcWidth, 22)
            e.Graphics.DrawString("(ρομανικοί χαρακτήρες)", AbsenceSignFont, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py - 5, 24 * CalcWidth, 22)
            e.Graphics.DrawString("(ρομανικοί χαρακτήρες)", AbsenceSignFont, Brushes.Black, ImageArea, format)


            Px = e.MarginBounds.Left
            ' Py is now 110 below the names frame's top, on its bottom edge, where the birth block
            ' starts.
            Py = Py + ImageArea.Height


            'outer rectangle
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            ' This 44-high block, like the phone, religion and language blocks after it, is 22 of
            ' padding above a single 22-high row.
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'grass
            ImageArea = New RectangleF(Px, Py, 24 * CalcWidth, 44)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Py = Py + 22

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            'BIRTHPLACE
            ImageArea = New RectangleF(Px, Py, 9 * CalcWidth, 22)
            ' The birth row splits into 9 + 15 on the left half and 12 + 12 on the right half, so
            ' each pair fills its 24 units.
            e.Graphics.DrawString("Τόπος γέννησης:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 15 * CalcWidth, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("BirthPlace"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 12 * CalcWidth, 22)
            e.Graphics.DrawString("Ημερομηνία Γέννησης:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 12 * CalcWidth, 22)
            ' CDate needs a value convertible to a date, so a null DateOfBirth raises an exception
            ' here. The "dddd, dd MMM yyyy" pattern uses the current culture's day and month
            ' names: the full day name, a two-digit day such as "05", the short month name and a
            ' four-digit year.
            e.Graphics.DrawString(CDate(dtReg.Rows(0).Item("DateOfBirth")).ToString("dddd, dd MMM yyyy"), BirthPlaceFont, Brushes.Black, ImageArea, format)


            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            ' The height 66 is 22 of top padding plus a 44-high address cell, which lets the
            ' address wrap to two lines.
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 66)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Py = Py + 22

            format.Alignment = StringAlignment.Near
            ' Near keeps the address label level with the first line of the address text, which is
            ' also top-aligned in its taller cell.
            format.LineAlignment = StringAlignment.Near

            'ADDRESS
            ImageArea = New RectangleF(Px, Py, 11 * CalcWidth, 22)
            ' Label 11 + address 37 fills the 48 units.
            e.Graphics.DrawString("Διεύθυνση Διαμονής:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ' Near starts wrapped address lines at the top of the 44-high cell; Center is restored
            ' right after for the following cells.
            format.LineAlignment = StringAlignment.Near
            ImageArea = New RectangleF(Px, Py, 37 * CalcWidth, 44)
            ' The three parts are always joined with ", ", so empty parts still leave their
            ' separators, for example "Street 1, , Town".
            e.Graphics.DrawString(dtReg.Rows(0).Item("HomeAddress") & ", " & dtReg.Rows(0).Item("PostalCode") & ", " & dtReg.Rows(0).Item("TownVillage"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            format.LineAlignment = StringAlignment.Center

            Px = e.MarginBounds.Left
            ' ImageArea is the 44-high address cell, so Py lands on the bottom edge of the 66
            ' frame.
            Py = Py + ImageArea.Height

            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'grass
            ImageArea = New RectangleF(Px, Py, 24 * CalcWidth, 44)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Py = Py + 22

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center


            'HOME PHONE
            ImageArea = New RectangleF(Px, Py, 7 * CalcWidth, 22)
            ' 7 + 17 on the left and 10 + 14 on the right keep each label and value pair inside
            ' its 24-unit half.
            e.Graphics.DrawString("Τηλ. οικίας:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 17 * CalcWidth, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("HomeLandLine"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 10 * CalcWidth, 22)
            e.Graphics.DrawString("Αρ. Κινητού Τηλ.:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 14 * CalcWidth, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("StMobNo"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'grass
            ImageArea = New RectangleF(Px, Py, 24 * CalcWidth, 44)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Py = Py + 22

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center


            'RELIGION / CITIZENSHIP
            ImageArea = New RectangleF(Px, Py, 7 * CalcWidth, 22)
            ' Religion and citizenship each use label 7 + value 17, one pair per half.
            e.Graphics.DrawString("Θρήσκευμα:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 17 * CalcWidth, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("ReligiousStatus"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 7 * CalcWidth, 22)
            e.Graphics.DrawString("Υπηκοότητα:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 17 * CalcWidth, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("Citizenship"), BirthPlaceFont, Brushes.Black, ImageArea, format)


            'LANGUAGE
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Py = Py + 22
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, 13 * CalcWidth, 22)
            ' Label 13 + language list 35 fills the 48 units.
            e.Graphics.DrawString("Μητρική γλώσσα/γλώσσες:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)


            Px = Px + ImageArea.Width

            ' For example, rows holding "Greek" and "English" build "Greek, English, ", and the
            ' last two characters are then cut to give "Greek, English". With no matching rows ML
            ' stays empty.
            DR = dtOtherInfo.Select("StudentNativeLanguage <>''")
            ' DR now holds only the rows whose StudentNativeLanguage is non-empty. In a
            ' DataTable.Select filter, a comparison with a null column is not true, so rows with a
            ' null value are also left out.
            Dim ML As String = ""
            For Each data As DataRow In DR
                ML += data.Item("StudentNativeLanguage") & ", "
            Next data
            ' The count check matters: cutting two characters from an empty ML would fail.
            If DR.Count > 0 Then ML = Strings.Left(ML, ML.Length - 2)

            ImageArea = New RectangleF(Px, Py, 35 * CalcWidth, 22)
            e.Graphics.DrawString(ML, BirthPlaceFont, Brushes.Black, ImageArea, format)

            ' The parent table uses label 15 + father 17 + mother 16 = 48 units.
            Dim SETcWidth As Integer = 15 * CalcWidth
            Dim SETcWidth1 As Integer = 17 * CalcWidth
            Dim SETcWidth2 As Integer = 16 * CalcWidth
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ' Two steps leave one empty 22-high line before the parents table.
            Py = Py + ImageArea.Height

            'FATHER MOTHER GUARDIAN
            ImageArea = New RectangleF(Px, Py, SETcWidth, 44)
            ' The three header cells are each filled grey and then outlined before any text is
            ' drawn, so the headings drawn afterwards sit on the grey.
            e.Graphics.FillRectangle(Brushes.LightGray, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth1, 44)
            e.Graphics.FillRectangle(Brushes.LightGray, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth2, 44)
            e.Graphics.FillRectangle(Brushes.LightGray, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Px = e.MarginBounds.Left
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, SETcWidth, 44)
            ' The row-label column is left-aligned, while the two parent headings after it are
            ' centred over their columns.
            e.Graphics.DrawString("Β. Στοιχεία Γονέων/Κηδεμόνων", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            format.Alignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, SETcWidth1, 44)
            e.Graphics.DrawString("Πατέρας/Κηδεμόνας", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth2, 44)
            e.Graphics.DrawString("Μητέρα/Κηδεμόνας", BirthPlaceFontBold, Brushes.Black, ImageArea, format)


            'LAST NAME
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            ' Alignment goes back to Near because the parent headings left it at Center. Every
            ' parent row sets both values again for the same reason.
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, SETcWidth, 44)
            e.Graphics.DrawString("Επώνυμο:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            ' In the parent rows the text is drawn first and the border after it. Each cell is 44
            ' high, and the per-cell frames together form the grid.
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth1, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("FatherLastName"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth2, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("MotherLastName"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'NAME
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, SETcWidth, 44)
            e.Graphics.DrawString("Όνομα:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth1, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("FatherName"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth2, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("MotherName"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'ORIGIN
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, SETcWidth, 44)
            e.Graphics.DrawString("Χώρα Καταγωγής:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth1, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("F_Origin"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth2, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("M_Origin"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'LANGUAGE RECEPTION
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, SETcWidth, 44)
            e.Graphics.DrawString("Γλώσσα επικοινωνίας με το παιδί:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth1, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("FatherCommunicationLanguage"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth2, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("MotherCommunicationLanguage"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'REFUGEE
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, SETcWidth, 44)
            ' The label has a hard line break after the yes/no question. The rest wraps inside the
            ' 44-high cell, and LineLimit drops any line that would not fit whole.
            e.Graphics.DrawString("Εκτοπισμένος (ΝΑΙ/ΟΧΙ):" & vbNewLine & "Aν ναι, δηλώστε από πού (Κοινότητα/Πόλη) και Αρ. Προσφυγικής Ταυτότητας", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth1, 44)
            ' Any non-zero FatherRefugee prints ΝΑΙ; only 0 prints ΟΧΙ. The same rule applies to
            ' MotherRefugee.
            e.Graphics.DrawString(If(dtReg.Rows(0).Item("FatherRefugee") = 0, "ΟΧΙ", "ΝΑΙ"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth2, 44)
            e.Graphics.DrawString(If(dtReg.Rows(0).Item("MotherRefugee") = 0, "ΟΧΙ", "ΝΑΙ"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'Profession
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, SETcWidth, 44)
            e.Graphics.DrawString("Επάγγελμα:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth1, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("F_Profession"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth2, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("M_Profession"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'ADDRESS
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, SETcWidth, 44)
            e.Graphics.DrawString("Διεύθυνση Μόνιμης Διαμονής:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth1, 44)
            ' Each parent address is one joined string in a 44-high cell, so at most about two
            ' lines of it show.
            e.Graphics.DrawString(dtReg.Rows(0).Item("FatherHomeAddress") & ", " & dtReg.Rows(0).Item("FatherPostalCode") & ", " & dtReg.Rows(0).Item("FatherTownVillage"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth2, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("MotherHomeAddress") & ", " & dtReg.Rows(0).Item("MotherPostalCode") & ", " & dtReg.Rows(0).Item("MotherTownVillage"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'E-MAIL
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, SETcWidth, 44)
            e.Graphics.DrawString("Ηλεκτρονική Διεύθυνση:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth1, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("F_Email"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth2, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("M_Email"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'Next page
            PageNo += 1
            e.HasMorePages = True
        ElseIf PageNo = 2 Then
            '-------------------PAGE TWO--------------------

            Dim SETcWidth3 As Integer = 21 * CalcWidth
            ' The page 2 columns are label 21 + father 14 + mother 13 = 48 units. Py still holds
            ' MarginBounds.Top from the start of the handler, so this page begins at the top
            ' margin.
            Dim SETcWidth4 As Integer = 14 * CalcWidth
            Dim SETcWidth5 As Integer = 13 * CalcWidth
            Dim cW As Integer


            'WORK ADDRESS
            Px = e.MarginBounds.Left

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ' Page 2's label column is 21 units, instead of the 15 used on page 1, so the parent
            ' columns narrow to 14 and 13.
            ImageArea = New RectangleF(Px, Py, SETcWidth3, 44)
            e.Graphics.DrawString("Διεύθυνση Εργασίας:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth4, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("F_WorkAddress"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth5, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("M_WorkAddress"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'TELEPHONES
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, SETcWidth3, 44)
            ' The father and mother cells of this heading row are drawn with empty text. Only
            ' their frames appear, keeping the three-column grid.
            e.Graphics.DrawString("Τηλέφωνα.", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth4, 44)
            e.Graphics.DrawString("", BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth5, 44)
            e.Graphics.DrawString("", BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'PHONE HOME
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ' The three phone rows are 22 high each, half the height of the other parent rows.
            ImageArea = New RectangleF(Px, Py, SETcWidth3, 22)
            e.Graphics.DrawString("1. Οικίας:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth4, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("FatherHomePhone"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth5, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("MotherHomePhone"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'PHONE MOBILE
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, SETcWidth3, 22)
            e.Graphics.DrawString("2. Κινητό:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth4, 22)
            ' DefaultTel 2 tags the father's mobile with " (SMS)" and 3 tags the mother's; any
            ' other value tags neither.
            e.Graphics.DrawString(dtReg.Rows(0).Item("F_MobPhone") & If(dtReg.Rows(0).Item("DefaultTel") = 2, " (SMS)", ""), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth5, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("M_MobPhone") & If(dtReg.Rows(0).Item("DefaultTel") = 3, " (SMS)", ""), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'PHONE WORK
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, SETcWidth3, 22)
            e.Graphics.DrawString("3. Εργασίας:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth4, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("F_WorkPhone"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth5, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("M_WorkPhone"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'Grade of Education
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, SETcWidth3, 44)
            e.Graphics.DrawString("Επίπεδο Μόρφωσης:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth4, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("F_Education"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, SETcWidth5, 44)
            e.Graphics.DrawString(dtReg.Rows(0).Item("M_Education"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            ' The family status table uses 7 + 14 + 14 + 13 = 48 units. These four variables are
            ' reused with new widths for the children table further down.
            Dim awC As Integer = 7 * CalcWidth
            Dim awC1 As Integer = 14 * CalcWidth
            Dim awC2 As Integer = 14 * CalcWidth
            Dim bC As Integer = 13 * CalcWidth


            'FAMILY STATUS
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ' The extra 22 leaves a blank line before section Γ.1.
            Py = Py + 22

            ' Section Γ.1's heading is a grey, 44-high band across all 48 units.
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            e.Graphics.FillRectangle(Brushes.LightGray, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Px = e.MarginBounds.Left

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            e.Graphics.DrawString("Γ.1 Οικογενειακή Κατάσταση", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center
            ' The first header cell is left blank; it sits above the Πατέρας and Μητέρα row
            ' labels.
            ImageArea = New RectangleF(Px, Py, awC, 22)
            e.Graphics.DrawString("", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, awC1, 22)
            e.Graphics.DrawString("Μένει με την οικογένεια", BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, awC2, 22)
            e.Graphics.DrawString("Δεν μένει με την οικογένεια", BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, bC, 22)
            e.Graphics.DrawString("Απεβίωσε", BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)


            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, awC, 44)
            e.Graphics.DrawString("Πατέρας", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ' Center applies to the three tick cells of this row. The next row resets Alignment to
            ' Near for its label.
            format.Alignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, awC1, 44)
            ' FatherLivingStatus 1 ticks "lives with the family", 2 ticks "does not live with the
            ' family" and 0 ticks "deceased". Any other value leaves all three boxes empty, and
            ' MotherLivingStatus follows the same rule.
            e.Graphics.DrawString(If(dtReg.Rows(0).Item("FatherLivingStatus").ToString = "1", "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, awC2, 44)
            ' Each box compares the column's ToString with one code, so the check works whether
            ' the column holds a number or text. DBNull.ToString gives an empty string, which
            ' matches none of the three codes.
            e.Graphics.DrawString(If(dtReg.Rows(0).Item("FatherLivingStatus").ToString = "2", "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, bC, 44)
            e.Graphics.DrawString(If(dtReg.Rows(0).Item("FatherLivingStatus").ToString = "0", "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, awC, 44)
            e.Graphics.DrawString("Μητέρα", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            format.Alignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, awC1, 44)
            e.Graphics.DrawString(If(dtReg.Rows(0).Item("MotherLivingStatus").ToString = "1", "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, awC2, 44)
            e.Graphics.DrawString(If(dtReg.Rows(0).Item("MotherLivingStatus").ToString = "2", "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, bC, 44)
            e.Graphics.DrawString(If(dtReg.Rows(0).Item("MotherLivingStatus").ToString = "0", "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            'NUMBER OF CHILDREN
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ' The children-count frame is 44 high: 22 for the label and number, and 22 for the
            ' small caption under it.
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, 16 * CalcWidth, 22)
            e.Graphics.DrawString("Αριθμός παιδιών στην οικογένεια:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 32 * CalcWidth, 22)
            ' NoOfChildren prints as stored, for example 3. The caption on the next line says the
            ' count includes the student.
            e.Graphics.DrawString(dtReg.Rows(0).Item("NoOfChildren"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 22)
            e.Graphics.DrawString("(Συμπεριλαμβανομένου του μαθητή)", AbsenceSignFont, Brushes.Black, ImageArea, format)

            'CHILDREN
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ' This 44-high frame holds only the section sentence; the table header follows
            ' directly below it.
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            e.Graphics.DrawString("Στοιχεία παιδιών της οικογένειας που ζουν στο ίδιο σπίτι με τον/τη μαθητή/τρια:", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            ' Py moves down by the full 44 of the sentence cell, to the top of the table header.
            Py = Py + ImageArea.Height

            ' The children table uses number 4 + name 16 + year 8 + status 20 = 48 units.
            awC = 4 * CalcWidth
            awC1 = 16 * CalcWidth
            awC2 = 8 * CalcWidth
            bC = 20 * CalcWidth


            Px = e.MarginBounds.Left
            format.Alignment = StringAlignment.Center
            ' Far puts the header text at the bottom of each 44-high cell. The data rows also use
            ' Far, so their text sits on the lower edge of each 22-high row.
            format.LineAlignment = StringAlignment.Far

            ImageArea = New RectangleF(Px, Py, awC, 44)
            e.Graphics.DrawString("α/α", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, awC1, 44)
            e.Graphics.DrawString("Ονοματεπώνυμο", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ' The year heading is left-aligned, although the year values below are centred.
            format.Alignment = StringAlignment.Near
            ImageArea = New RectangleF(Px, Py, awC2, 44)
            e.Graphics.DrawString("Έτος Γέννησης", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            format.Alignment = StringAlignment.Near
            ImageArea = New RectangleF(Px, Py, bC, 44)
            e.Graphics.DrawString("Ιδιότητα (ανήλικος, στρατιώτης, φοιτητής)", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            ' CN numbers the sibling rows from 1 and keeps counting into the blank rows below.
            Dim CN As Integer = 1

            ' One table row is drawn for each OtherInfo row with a non-empty BrotherName, in the
            ' order Select returns them. YearOfBirth and Occupation are taken from that same row.
            DR = dtOtherInfo.Select("BrotherName<>''")
            For Each data As DataRow In DR
                Px = e.MarginBounds.Left
                ' On the first pass ImageArea is the 44-high header cell, so the first row goes
                ' below the header; later passes step by 22.
                Py = Py + ImageArea.Height
                ' Both alignments are set at the start of each row, because the previous row ended
                ' with Alignment Near.
                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Far
                ImageArea = New RectangleF(Px, Py, awC, 22)
                ' The number column shows CN followed by a full stop, for example "1.".
                e.Graphics.DrawString(CN & ".", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
                Px = Px + ImageArea.Width
                ImageArea = New RectangleF(Px, Py, awC1, 22)
                e.Graphics.DrawString(data.Item("BrotherName"), BirthPlaceFont, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
                Px = Px + ImageArea.Width
                format.Alignment = StringAlignment.Center
                ImageArea = New RectangleF(Px, Py, awC2, 22)
                ' YearOfBirth is centred; Alignment goes back to Near for the occupation that
                ' follows.
                e.Graphics.DrawString(data.Item("YearOfBirth"), BirthPlaceFont, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
                Px = Px + ImageArea.Width
                format.Alignment = StringAlignment.Near
                ImageArea = New RectangleF(Px, Py, bC, 22)
                e.Graphics.DrawString(data.Item("Occupation"), BirthPlaceFont, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

                CN += 1
            Next data


            ' Pads the table with empty numbered rows up to row 5. With two siblings, CN is 3, so
            ' rows 3, 4 and 5 are drawn empty. With five or more siblings the loop does not run.
            ' The number comes from CN, not from i.
            For i = CN To 5

                Px = e.MarginBounds.Left
                ' With no siblings, this first padded row also steps by the 44-high header.
                Py = Py + ImageArea.Height

                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Far
                ImageArea = New RectangleF(Px, Py, awC, 22)
                ' A padded row shows only its number. The three other cells are framed with empty
                ' text.
                e.Graphics.DrawString(CN & ".", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
                Px = Px + ImageArea.Width
                ImageArea = New RectangleF(Px, Py, awC1, 22)
                e.Graphics.DrawString("", BirthPlaceFont, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
                Px = Px + ImageArea.Width
                format.Alignment = StringAlignment.Center
                ImageArea = New RectangleF(Px, Py, awC2, 22)
                e.Graphics.DrawString("", BirthPlaceFont, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
                Px = Px + ImageArea.Width
                format.Alignment = StringAlignment.Near
                ImageArea = New RectangleF(Px, Py, bC, 22)
                e.Graphics.DrawString("", BirthPlaceFont, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

                CN += 1
            Next i

            'GUARDIAN
            Px = e.MarginBounds.Left
            ' Two 22 steps leave one empty line after the last children row.
            Py = Py + ImageArea.Height
            Py = Py + ImageArea.Height

            ' The height 132 is 22 for the first line, 44 for the second text, two 22-high
            ' guardian lines and 22 for the note. The frame therefore fits exactly two guardian
            ' lines.
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 132)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center
            ' The Γ2 paragraph uses a 2-unit number column and a 46-unit text column. The guardian
            ' lines below use the same split.
            ImageArea = New RectangleF(Px, Py, 2 * CalcWidth, 22)
            e.Graphics.DrawString("Γ2.", LessonNameFont, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ' The extra 10 makes this text cell end 10 units beyond the right edge of the 48-unit
            ' frame, giving the one-line sentence that much more room before it is trimmed.
            ImageArea = New RectangleF(Px, Py, 46 * CalcWidth + 10, 22)
            e.Graphics.DrawString("Στην περίπτωση εν διαστάσει ή διαζευγμένων γονέων παρακαλούμε όπως δηλώσετε το όνομα του", AbsenceLabelFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            ' The rest of the sentence gets a full-width, 44-high cell, so it wraps to two lines.
            e.Graphics.DrawString("ατόμου που ασκεί  ή τα ονόματα των ατόμων που ασκούν τη γονική μέριμνα (κηδεμονία) του/της μαθητή/τριας με απόφαση Δικαστηρίου:", AbsenceLabelFont, Brushes.Black, ImageArea, format)

            ' CN now counts guardian lines from 0 and indexes Qt, which has labels for four lines
            ' only.
            CN = 0
            Dim Qt() As String = {"α.", "β.", "γ.", "δ."}

            DR = dtOtherInfo.Select("Guardian<>''")
            For Each OI As DataRow In DR
                Px = e.MarginBounds.Left
                ' The first step uses the 44-high text cell above; later steps use 22.
                Py = Py + ImageArea.Height

                format.Alignment = StringAlignment.Near
                format.LineAlignment = StringAlignment.Center

                ImageArea = New RectangleF(Px, Py, 2 * CalcWidth, 22)
                ' Each guardian line shows the letter label from Qt at index CN, then the Guardian
                ' text in the 46-unit column.
                e.Graphics.DrawString(Qt(CN), AbsenceLabelFont, Brushes.Black, ImageArea, format)
                Px = Px + ImageArea.Width
                ImageArea = New RectangleF(Px, Py, 46 * CalcWidth, 22)
                e.Graphics.DrawString(OI.Item("Guardian"), AbsenceLabelFont, Brushes.Black, ImageArea, format)
                CN += 1
            Next OI

            ' Pads to two guardian lines, α. and β. With no guardians both are drawn empty, with
            ' one guardian β. is added, and with two or more nothing is added.
            For EmptyRow As Integer = CN To 1
                Px = e.MarginBounds.Left
                Py = Py + ImageArea.Height

                format.Alignment = StringAlignment.Near
                format.LineAlignment = StringAlignment.Center

                ImageArea = New RectangleF(Px, Py, 2 * CalcWidth, 22)
                ' The label continues from CN where the guardian loop stopped. With one guardian,
                ' α. comes from the loop and β. is drawn here.
                e.Graphics.DrawString(Qt(CN), AbsenceLabelFont, Brushes.Black, ImageArea, format)
                Px = Px + ImageArea.Width
                ImageArea = New RectangleF(Px, Py, 46 * CalcWidth, 22)
                e.Graphics.DrawString("", AbsenceLabelFont, Brushes.Black, ImageArea, format)
                CN += 1
            Next

            Px = e.MarginBounds.Left
            ' With two guardian lines, Py lands on the last 22 of the 132 frame, which is where
            ' the court-order note goes.
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 22)
            e.Graphics.DrawString("(Να επισυναφθεί εκχωρητήριο διάταγμα αρμόδιου δικαστηρίου)", LessonNameFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            ' Two steps of the 22-high note leave one blank line before section Γ3.
            Py = Py + ImageArea.Height
            Py = Py + ImageArea.Height
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 66)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, 2 * CalcWidth, 22)
            e.Graphics.DrawString("Γ3.", LessonNameFont, Brushes.Black, ImageArea, format)

            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 47 * CalcWidth, 22)
            e.Graphics.DrawString("Δηλώστε το όνομα του γονέα που είναι υπεύθυνος/η για την καθημερινή φύλαξη και επιμέλεια του", AbsenceLabelFont, Brushes.Black, ImageArea, format)
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 22)
            ' The last word of the Γ3 sentence is carried to its own full-width line.
            e.Graphics.DrawString("παιδιού:", AbsenceLabelFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ' This joins all non-empty ChildKeeper values with ", ", the same way as the
            ' mother-tongue list.
            DR = dtOtherInfo.Select("ChildKeeper <>''")
            Dim CK As String = ""
            For Each data As DataRow In DR
                CK += data.Item("ChildKeeper") & ", "
            Next data
            ' The count check keeps the two-character cut away from an empty CK.
            If DR.Count > 0 Then CK = Strings.Left(CK, CK.Length - 2)

            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            ' The joined names are drawn in a full-width, 44-high cell, so a long list can wrap to
            ' a second line.
            e.Graphics.DrawString(CK, AbsenceLabelFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            ' Py moves down by the 44 of that cell before the Γ4 frame is drawn.
            Py = Py + ImageArea.Height

            ' The height 110 is five 22-high lines: heading, name, status, phone and the
            ' attachment note.
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 110)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            'ECHELON

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, 2 * CalcWidth, 22)
            e.Graphics.DrawString("Γ4.", LessonNameFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 46 * CalcWidth, 22)
            e.Graphics.DrawString("Στην περίπτωση που ο κηδεμόνας είναι άλλος από τους γονείς, παρακαλώ συμπληρώστε:", AbsenceLabelFont, Brushes.Black, ImageArea, format)
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ImageArea = New RectangleF(Px, Py, 10 * CalcWidth, 22)
            ' Each Γ4 line pairs an 11-point bold label with its value: 10 + 38, 30 + 18 and 13 +
            ' 35 units, each pair totalling 48.
            e.Graphics.DrawString("Ονοματεπώνυμο:", LessonNameFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 38 * CalcWidth, 22)
            ' Given name and surname are joined by a space, so with both empty only the space is
            ' drawn.
            e.Graphics.DrawString(dtReg.Rows(0).Item("GuardianName") & " " & dtReg.Rows(0).Item("GuardianLastName"), AbsenceLabelFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            ImageArea = New RectangleF(Px, Py, 30 * CalcWidth, 22)
            e.Graphics.DrawString("Ιδιότητα (π.χ. Κοινωνικός Λειτουργός, Ανάδοχος γονιός κ.λπ.):", LessonNameFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 18 * CalcWidth, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("GuardianProperty"), AbsenceLabelFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            ImageArea = New RectangleF(Px, Py, 13 * CalcWidth, 22)
            e.Graphics.DrawString("Τηλέφωνο επικοινωνίας:", LessonNameFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 35 * CalcWidth, 22)
            e.Graphics.DrawString(dtReg.Rows(0).Item("GuardianPhoneNumber"), AbsenceLabelFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height

            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 22)
            e.Graphics.DrawString("(Να επισυναφθεί έγγραφο ανάθεσης)", LessonNameFont, Brushes.Black, ImageArea, format)

            'Next page
            PageNo += 1
            e.HasMorePages = True
        ElseIf PageNo = 3 Then
            '------------------PAGE THREE--------------------

            'EMERGENCY CONTACT PERSON
            Dim contactC As Integer = 19 * CalcWidth
            ' The contact table splits the 48 units into name 19, phone 11 and relationship 18.
            Dim contactC1 As Integer = 11 * CalcWidth
            Dim contactC2 As Integer = 18 * CalcWidth

            ' Px is still the left margin and Py the top margin, both set at the start of the
            ' handler.
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            ' The grey band is 44 high and holds the two 22-high lines of the Δ text. The number
            ' column and the first line share its top half.
            e.Graphics.FillRectangle(Brushes.LightGray, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, 2 * CalcWidth, 22)
            e.Graphics.DrawString("Δ.", AbsenceLabelFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, 46 * CalcWidth, 22)
            e.Graphics.DrawString("Δώστε τα στοιχεία ατόμου/ατόμων για άμεση επικοινωνία σε περίπτωση που παραστεί", AbsenceLabelFont, Brushes.Black, ImageArea, format)
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 22)
            e.Graphics.DrawString("έκτακτη ανάγκη και δεν είναι εφικτή η επικοινωνία με κανέναν από τους γονείς/κηδεμόνες.", AbsenceLabelFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, contactC, 22)
            ' The column headings are centred and framed as a single 22-high row.
            e.Graphics.DrawString("Όνομα", BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, contactC1, 22)
            e.Graphics.DrawString("Τηλέφωνο", BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, contactC2, 22)
            e.Graphics.DrawString("Σχέση/συγγένεια με μαθητή/τρια", BirthPlaceFont, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            ' PageCNum numbers the contact rows from 1 and keeps counting into the blank rows.
            Dim PageCNum As Integer = 1

            ' Each OtherInfo row with a non-empty ContactPerson becomes one contact row, with its
            ' phone number and relationship taken from the same row.
            DR = dtOtherInfo.Select("ContactPerson<>''")
            For Each data As DataRow In DR
                Px = e.MarginBounds.Left
                Py = Py + ImageArea.Height
                format.Alignment = StringAlignment.Near
                format.LineAlignment = StringAlignment.Center
                ImageArea = New RectangleF(Px, Py, contactC, 22)
                ' The number and name are joined with no space, for example "1.Name".
                e.Graphics.DrawString(PageCNum & "." & data.Item("ContactPerson"), BirthPlaceFontBold, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
                Px = Px + ImageArea.Width
                format.Alignment = StringAlignment.Center
                ImageArea = New RectangleF(Px, Py, contactC1, 22)
                ' The phone number is centred. Alignment goes back to Near for the relationship,
                ' and the next row sets it again.
                e.Graphics.DrawString(data.Item("ContactNumber"), BirthPlaceFont, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
                Px = Px + ImageArea.Width
                format.Alignment = StringAlignment.Near
                ImageArea = New RectangleF(Px, Py, contactC2, 22)
                e.Graphics.DrawString(data.Item("ContactRelationship"), BirthPlaceFont, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
                PageCNum += 1
            Next data

            'Fill in additional empty rows
            For Ps As Integer = PageCNum To 2
                ' Pads the table to two contact rows. With no contacts, rows "1." and "2." are
                ' drawn blank; with one contact, only row "2." is added; with two or more, the
                ' loop body never runs.
                Px = e.MarginBounds.Left
                Py = Py + ImageArea.Height
                format.Alignment = StringAlignment.Near
                format.LineAlignment = StringAlignment.Center
                ImageArea = New RectangleF(Px, Py, contactC, 22)
                e.Graphics.DrawString(PageCNum & "." & "", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
                Px = Px + ImageArea.Width
                format.Alignment = StringAlignment.Center
                ImageArea = New RectangleF(Px, Py, contactC1, 22)
                e.Graphics.DrawString("", BirthPlaceFont, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
                Px = Px + ImageArea.Width
                format.Alignment = StringAlignment.Near
                ImageArea = New RectangleF(Px, Py, contactC2, 22)
                e.Graphics.DrawString("", BirthPlaceFont, Brushes.Black, ImageArea, format)
                e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
                PageCNum += 1
            Next Ps

            'DISABILITY / HEALTH
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ' Two steps of the 22-high last contact row leave a blank line before section E.
            Py = Py + ImageArea.Height

            ' The question table uses text 36 + ΝΑΙ 6 + ΟΧΙ 6 = 48 units.
            Dim HealthCL1 As Integer = 36 * CalcWidth
            Dim HealthCL2 As Integer = 6 * CalcWidth
            Dim HealthCL3 As Integer = 6 * CalcWidth

            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            e.Graphics.FillRectangle(Brushes.LightGray, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, HealthCL1, 44)
            ' The section heading and the ΝΑΙ and ΟΧΙ column headings each take a 44-high framed
            ' cell over the grey band.
            e.Graphics.DrawString("E. Γενικές Ερωτήσεις (Σημειώστε ν όπου ισχύει):", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            format.Alignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, HealthCL2, 44)
            e.Graphics.DrawString("ΝΑΙ", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL3, 44)
            e.Graphics.DrawString("ΟΧΙ", BirthPlaceFontBold, Brushes.Black, ImageArea, format)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ' These three 220-high frames enclose the first two questions, with no inner lines: 66
            ' for the question, 66 for its details, 44 for the next question and 44 for its
            ' details.
            ImageArea = New RectangleF(Px, Py, HealthCL1, 220)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL2, 220)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL3, 220)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            '#1 Student Health Worry
            Px = e.MarginBounds.Left
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ' The first question shares Py with the top of the 220-high frames, so it starts on
            ' the frames' first line.
            ImageArea = New RectangleF(Px, Py, HealthCL1, 66)
            e.Graphics.DrawString("Αντιμετωπίζει ο/η μαθητής/τρια κάποιο πρόβλημα υγείας (εγχειρήσεις, αλλεργίες, πρόσληψη φαρμάκων, σοβαρές/χρόνιες ασθένειες ή οποιασδήποτε μορφής αναπηρία);", BirthPlaceFont, Brushes.Black, ImageArea, format)
            ' ΝΑΙ is ticked when any OtherInfo row has health problem text, and ΟΧΙ otherwise. The
            ' details below show only the first such row. The details text reads DR again, so DR
            ' must not be reassigned in between.
            DR = dtOtherInfo.Select("StudentHealthProblems<>''")
            Px = Px + ImageArea.Width
            format.Alignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, HealthCL2, 66)
            e.Graphics.DrawString(If(DR.Count > 0, "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL3, 66)
            e.Graphics.DrawString(If(DR.Count = 0, "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            format.Alignment = StringAlignment.Near
            ' Near top-aligns the details so that they start just under the question, instead of
            ' sitting in the middle of the 66-high cell.
            format.LineAlignment = StringAlignment.Near
            ImageArea = New RectangleF(Px, Py, HealthCL1, 66)
            ' The first matching text follows the prompt's colon with no space, for example
            ' "...διευκρινίστε:Asthma". With no match only the prompt is drawn.
            e.Graphics.DrawString("Αν ναι, παρακαλούμε διευκρινίστε:" & If(DR.Count > 0, DR(0).Item("StudentHealthProblems"), ""), BirthPlaceFont, Brushes.Black, ImageArea, format)

            'Bullets (2.)
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center


            ImageArea = New RectangleF(Px, Py, HealthCL1, 44)
            e.Graphics.DrawString("Χρειάζεται να είναι κάποιο άτομο στο σχολείο ενήμερο σχετικά με το πιο πάνω σε περίπτωση που παραστεί ανάγκη; " &
                                                            " Εξηγήστε:", BirthPlaceFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            format.Alignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, HealthCL2, 44)
            ' DR is replaced here, before both the tick boxes and the details below read it.
            DR = dtOtherInfo.Select("StudentHealthProblems_Contact<>''")
            e.Graphics.DrawString(If(DR.Count > 0, "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL3, 44)
            e.Graphics.DrawString(If(DR.Count = 0, "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Near
            ImageArea = New RectangleF(Px, Py, HealthCL1, 44)
            ' Unlike the first question, this details cell has no prompt: it shows only the first
            ' non-empty contact text, or nothing.
            e.Graphics.DrawString(If(DR.Count > 0, DR(0).Item("StudentHealthProblems_Contact"), ""), BirthPlaceFont, Brushes.Black, ImageArea, format)

            'PUBLIC HELP
            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ' The height 110 is 22 for the question, 66 for the details and 22 for the attachment
            ' note.
            ImageArea = New RectangleF(Px, Py, HealthCL1, 110)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL2, 110)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL3, 110)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Px = e.MarginBounds.Left
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, HealthCL1, 22)
            ' The question fits on one 22-high line, so the tick cells are 22 high as well.
            e.Graphics.DrawString("Η οικογένεια λαμβάνει οποιοδήποτε βοήθημα από το κράτος;", BirthPlaceFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            format.Alignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, HealthCL2, 22)
            ' A non-empty PublicHelp_Any in any row counts as ΝΑΙ, and the text from the first
            ' such row fills in the details.
            DR = dtOtherInfo.Select("PublicHelp_Any<>''")
            e.Graphics.DrawString(If(DR.Count > 0, "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL3, 22)
            e.Graphics.DrawString(If(DR.Count = 0, "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Near
            ImageArea = New RectangleF(Px, Py, HealthCL1, 66)
            ' Same pattern as the health details: the prompt, followed directly by the first
            ' PublicHelp_Any value.
            e.Graphics.DrawString("Αν ναι, κατονομάστε το είδος του βοηθήματος:" & If(DR.Count > 0, DR(0).Item("PublicHelp_Any"), ""), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Near
            ImageArea = New RectangleF(Px, Py, HealthCL1, 22)
            e.Graphics.DrawString("(Να επισυναφθεί σχετική βεβαίωση)", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ' The height 66 is 44 for the question plus 22 for the attachment note.
            ImageArea = New RectangleF(Px, Py, HealthCL1, 66)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL2, 66)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL3, 66)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Px = e.MarginBounds.Left
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center
            ' This two-part question wraps inside a 44-high cell. The first part ends with a space
            ' and the second begins with one, so two spaces separate them.
            ImageArea = New RectangleF(Px, Py, HealthCL1, 44)
            e.Graphics.DrawString("Η οικογένεια λαμβάνει Δημόσιο Βοήθημα από το Γραφείο Ευημερίας ή " &
                                                          " επίδομα από το Ελάχιστο Εγγυημένο Εισόδημα;", BirthPlaceFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            format.Alignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, HealthCL2, 44)
            ' Only the exact text 'ΝΑΙ' counts as yes; any other value, including empty, ticks
            ' ΟΧΙ.
            DR = dtOtherInfo.Select("PublicHelp_EEE='ΝΑΙ'")
            e.Graphics.DrawString(If(DR.Count > 0, "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL3, 44)
            e.Graphics.DrawString(If(DR.Count = 0, "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Near
            ImageArea = New RectangleF(Px, Py, HealthCL1, 22)
            e.Graphics.DrawString("(Να επισυναφθεί σχετική βεβαίωση)", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ' The Facilities frames are 110 high. The question and its details share one cell, so
            ' there is no separate details line.
            ImageArea = New RectangleF(Px, Py, HealthCL1, 110)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL2, 110)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL3, 110)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Px = e.MarginBounds.Left
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Near
            ImageArea = New RectangleF(Px, Py, HealthCL1, 110)
            ' This is selected before the question text is drawn, because that text ends with the
            ' first Facilities value.
            DR = dtOtherInfo.Select("Facilities<>''")
            e.Graphics.DrawString("Ο/η μαθητής/τρια έχει εγκριθεί από την Επαρχιακή Επιτροπή Ειδικής Αγωγής και Εκπαίδευσης για " &
                                                             "διευκολύνσεις/απαλλαγές ή/και στήριξη. Αν ναι, διευκρινίστε:" & If(DR.Count > 0, DR(0).Item("Facilities"), ""), BirthPlaceFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            format.Alignment = StringAlignment.Center
            ' The tick cells go back to Center both ways, so the boxes sit in the middle of the
            ' 110-high cells.
            format.LineAlignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, HealthCL2, 110)
            e.Graphics.DrawString(If(DR.Count > 0, "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL3, 110)
            e.Graphics.DrawString(If(DR.Count = 0, "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            Px = e.MarginBounds.Left
            Py = Py + ImageArea.Height
            ' The last question's frames are 88 high, with the question and optional details again
            ' sharing one top-aligned cell.
            ImageArea = New RectangleF(Px, Py, HealthCL1, 88)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL2, 88)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL3, 88)
            e.Graphics.DrawRectangle(Pens.Black, ImageArea.Left, ImageArea.Top, ImageArea.Width, ImageArea.Height)

            Px = e.MarginBounds.Left
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Near
            ImageArea = New RectangleF(Px, Py, HealthCL1, 88)
            DR = dtOtherInfo.Select("OtherProblems<>''")
            ' Here the prompt ends with ": " before the value, for example "...συνοπτικά: text",
            ' unlike the earlier details, which follow the colon directly.
            e.Graphics.DrawString("Αντιμετωπίζει η οικογένεια άλλου είδους δυσκολίες ή προβλήματα;  Αν επιθυμείτε, μπορείτε να αναφερθείτε εδώ συνοπτικά: " & If(DR.Count > 0, DR(0).Item("OtherProblems"), ""), BirthPlaceFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, HealthCL2, 88)
            e.Graphics.DrawString(If(DR.Count > 0, "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)
            Px = Px + ImageArea.Width
            ImageArea = New RectangleF(Px, Py, HealthCL3, 88)
            e.Graphics.DrawString(If(DR.Count = 0, "☑", "□"), BirthPlaceFont, Brushes.Black, ImageArea, format)

            'Footer Text
            Px = e.MarginBounds.Left
            ' Py moves past the 88-high row to the footer line.
            Py = Py + ImageArea.Height
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center
            ImageArea = New RectangleF(Px, Py, 48 * CalcWidth, 44)
            ' The footer notice is a full-width, 44-high cell in bold. It is drawn whether or not
            ' the signatures follow.
            e.Graphics.DrawString("Τα πιο πάνω στοιχεία θα τυγχάνουν διαχείρισης εκ μέρους του Σχολείου σύμφωνα με" &
                                                        " τις πρόνοιες του ισχύοντος Περί Προστασίας Δεδομένων Προσωπικού Χαρακτήρα Νόμου του 2001.", BirthPlaceFontBold, Brushes.Black, ImageArea, format)

            Dim DiffQ As Boolean = False

            Dim dtQ As DataTable
            Dim QAsk As String
            ' Gets this student's custom-field answers, limited to enabled fields and sorted by
            ' CustomFieldOrder. Only the row count is used on this page.
            QAsk = "SELECT tblRegistration_OtherInfo.CustomFieldCode, CustomFieldAns, CustomFieldLongText FROM tblRegistration_OtherInfo JOIN tblRegistration_CustomFields ON tblRegistration_OtherInfo.CustomFieldCode=tblRegistration_CustomFields.CustomFieldCode WHERE CustomFieldEnabled=1 AND AM=" & "'" & Replace(StAM, "'", "''") & "'" & " ORDER BY CustomFieldOrder"
            ' dtQ uses the same per-student AM filter as the other queries, with the AM quoted and
            ' its single quotes doubled.
            dtQ = RunSqlAccessR(QAsk)

            DiffQ = dtQ.Rows.Count > 0

            ' Signatures go on this page only when there are no enabled custom-field answers.
            If Not DiffQ Then

                'Signatures
                Py = Py + ImageArea.Height
                Py = Py + ImageArea.Height
                Py = Py + ImageArea.Height
                Py = Py + ImageArea.Height

                ' By here Py is 176 below the footer's top: four steps of the 44-high footer cell,
                ' which clear the footer and leave 132 of blank space before the signature
                ' captions.
                Px = e.MarginBounds.Left
                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Center
                ' The signature area is three 16-unit columns: father, an empty gap, and mother,
                ' 48 units in all.
                ImageArea = New RectangleF(Px, Py, 16 * CalcWidth, 22)
                e.Graphics.DrawString("Υπογραφή Πατέρα/Κηδεμόνα", BirthPlaceFont, Brushes.Black, ImageArea, format)
                ' The middle 16 units are left empty as a gap between the two signatures.
                Px = Px + ImageArea.Width
                ImageArea = New RectangleF(Px, Py, 16 * CalcWidth, 22)
                Px = Px + ImageArea.Width
                ImageArea = New RectangleF(Px, Py, 16 * CalcWidth, 22)
                e.Graphics.DrawString("Υπογραφή Μητέρας/Κηδεμόνα", BirthPlaceFont, Brushes.Black, ImageArea, format)

                Px = e.MarginBounds.Left
                Py = Py + ImageArea.Height
                ' Two steps of the 22-high caption cell leave 44 of space, and the 44-high
                ' signature-line cells follow.
                Py = Py + ImageArea.Height
                format.Alignment = StringAlignment.Center
                ' Far alignment puts the signature line at the bottom of its 44-high cell.
                format.LineAlignment = StringAlignment.Far
                ImageArea = New RectangleF(Px, Py, 16 * CalcWidth, 44)
                ' The underscores form the signature line. With Alignment Center they sit in the
                ' middle of the 16-unit column.
                e.Graphics.DrawString("_____________________________", BirthPlaceFont, Brushes.Black, ImageArea, format)

                Px = Px + ImageArea.Width
                ' The middle cell is built only to move Px past the 16-unit gap; nothing is drawn
                ' in it.
                ImageArea = New RectangleF(Px, Py, 16 * CalcWidth, 44)

                Px = Px + ImageArea.Width
                ImageArea = New RectangleF(Px, Py, 16 * CalcWidth, 44)
                e.Graphics.DrawString("_____________________________", BirthPlaceFont, Brushes.Black, ImageArea, format)

            End If 'Not DiffQ


            ' Page 4 is always requested, even when no custom fields exist.
            PageNo += 1
            e.HasMorePages = True
        ElseIf PageNo = 4 Or PageNo = 5 Then

            'PAGE 4 - Print Custom Field Questions
            Dim NxtPg As Boolean = False
            ' Custom fields are printed only on the page-4 call. NxtPg is read after the call to
            ' decide whether the page-5 sections go on a page of their own.
            If PageNo = 4 Then
                PrintCustomFieldsPage(e, StAM, NxtPg)
            End If

            ' When NxtPg is True, the next call prints only the page-5 sections, and no separator
            ' page is added even if PrintRegSep is set.
            If NxtPg Then
                PageNo += 1
                e.HasMorePages = True
                Exit Sub
            End If

            ' The drawn space adds nothing visible. This page ends with the custom fields, and the
            ' PrintP2_New sections move to the next sheet.
            If PageNo = 4 And PrintRegSep Then
                ImageArea = New RectangleF(Px, Py, 16 * CalcWidth, 44)
                e.Graphics.DrawString(" ", BirthPlaceFont, Brushes.Black, ImageArea, format)
                ' PageNo becomes 5, so the next call skips the custom fields and goes straight to
                ' the PrintP2_New sections.
                PageNo += 1
                e.HasMorePages = True

                Exit Sub
            End If

            ' Without PrintRegSep, PageNo becomes 5 within this same call, so the block below
            ' draws on the same page as the custom fields.
            If PageNo = 4 And Not PrintRegSep Then
                PageNo += 1
            End If

            ' Page 5 never sets HasMorePages, so the job ends after it. The three PrintP2_New
            ' calls draw sections 0, 1 and 2 in that order, each given the same e and Py.
            If PageNo = 5 Then
                ' Py is set to the top margin before the sections, whether page 5 shares the
                ' custom-field sheet or starts a new one.
                Py = e.MarginBounds.Top

                PrintP2_New(0, e, Py)
                PrintP2_New(1, e, Py)
                PrintP2_New(2, e, Py)
            End If
        End If

        Finally
            ' Finally runs on normal completion, on each Exit Sub and on an exception, so the
            ' fonts and the shared StringFormat are handed to DisposeAll after every page,
            ' whichever branch ran.
            DisposeAll(FontDefault, StudentSurnameFont, StudentNameFont, StudentSurnameFontSmall, StudentNameFontSmall, ClassNameFont, BirthPlaceFont, BirthPlaceFontBold, AbsenceLabelFont, LessonNameFont, AbsenceSumFont, AbsenceSignFont, StudentSurnameFontBoldUnderline, StudentSurnameFontUnderline, StudentNameFontNormal, LastUpdateFont, format)
        End Try

    End Sub

End Class
