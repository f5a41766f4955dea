' Draws the second page of a student's registration card onto a print page. It covers family
' status, siblings living at home, custody and parental-responsibility declarations, a non-parent
' guardian, emergency contacts and three yes/no consents. Data comes from Access queries keyed
' first by the student ID and then by the AM value read from that student's row, plus the Settings
' table. Layout is one top-down pass: TopMargin is the running y position and LeftMargin the
' running x, and table columns are fractions of the margin width in 48ths. One StringFormat is
' reused with its alignment reset before each block, and free text goes through WriteText2p, whose
' IndentL/IndentH values are read back as offsets. The method ends by advancing the shared PageNo,
' requesting another page and disposing its fonts.
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

#Region " Print"

    ''' <summary>
    ''' Expects _StudentID to identify an existing student row, because dt3.Rows(0) is read with no
    ''' count check and every student-field section reads from it. Positions are Singles taken from
    ''' MarginBounds, but column widths are Integers. Each table row therefore computes its last
    ''' column as the remainder, which keeps the row exactly as wide as the margin.
    ''' </summary>
    Private Sub PrintCard2018_lim_Page2(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' LeftMargin and TopMargin together form the drawing cursor. Each block resets LeftMargin
        ' to MarginBounds.Left at the start of a row and advances TopMargin by the height of the
        ' row it just drew.
        Dim LeftMargin As Single = e.MarginBounds.Left
        Dim FontSize As Integer = 12
        Dim FontFace As String = "Arial"
        Dim FontStyleRegular As FontStyle = FontStyle.Regular
        Dim FontStyleBold As FontStyle = FontStyle.Bold
        Dim FontStyleUnderlineBold As FontStyle = CType(FontStyle.Bold Or FontStyle.Underline, FontStyle)
        Dim TopMargin As Single = e.MarginBounds.Top
        Dim CurrentY As Integer = 0
        Dim MyRect As RectangleF
        Dim DataGridCell_Double As Single = 0
        ' Fonts are created on each call and released by DisposeAll, both on the early exit and at
        ' the end. A font added here must be added to both DisposeAll lists, or its GDI handle is
        ' not released.
        Dim NameFont As New Font(FontFace, FontSize, FontStyleBold)
        Dim TitleFont As New Font("Arial", 18, FontStyle.Regular)
        Dim TitleBoldFont As New Font("Arial", 18, FontStyle.Bold)
        Dim TitleBoldFont_16_Bold As New Font("Arial", 16, FontStyle.Bold)
        Dim LargeFont_14 As New Font("Arial", 14, FontStyle.Bold)
        Dim LargeFont_14_Regular As New Font("Arial", 14, FontStyle.Regular)
        Dim MediumFont_12 As New Font("Arial", 12, FontStyle.Bold)
        Dim SmallFont_10 As New Font("Arial", 10, FontStyle.Regular)
        Dim SmallFont_10_Bold As New Font("Arial", 10, FontStyle.Bold)
        Dim LargeFont_11 As New Font("Arial", 11, FontStyle.Regular)
        Dim LargeFont_11_Bold As New Font("Arial", 11, FontStyle.Bold)
        Dim SmallFont_10_Italic_Bold As New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)
        Dim TinyFont_8_Bold As New Font("Arial", 8, FontStyle.Bold)
        Dim NameUnderlineBoldFont As New Font(FontFace, FontSize + 10, FontStyleUnderlineBold)
        Dim NameUnderlineBoldFont_Medium As New Font(FontFace, FontSize, FontStyleUnderlineBold)
        Dim NameFont_Medium As New Font(FontFace, FontSize, FontStyleRegular)
        Dim NameFont_Small As New Font(FontFace, FontSize - 3, FontStyleRegular)
        ' Brushes.Black is a shared stock brush, so it is left out of the DisposeAll lists.
        Dim Brush As Brush = Brushes.Black
        Dim N As Integer = 1
        ' LineLimit makes DrawString show only lines that fit completely inside the rectangle, and
        ' EllipsisCharacter marks text cut off that way. Long values are therefore trimmed instead
        ' of spilling into neighbouring cells. Alignment and LineAlignment on this single object
        ' change throughout, so every block sets them again before drawing.
        Dim MyStringFormat As New StringFormat(StringFormatFlags.LineLimit) With {
            .Trimming = StringTrimming.EllipsisCharacter,
            .LineAlignment = StringAlignment.Center
        }
        ' Reused for each DataTable.Select below; every section overwrites it before reading it.
        Dim MyDataRows() As DataRow = Nothing
        Dim SQL As String
        ' _StudentID is concatenated without quotes, so it must be a numeric key. The result must
        ' contain at least one row, since Rows(0) is read directly below and by the family-status,
        ' children-count and guardian sections.
        SQL = "SELECT * FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        Dim dt3 As DataTable = RunSqlAccessR(SQL, -10, 0)
        ' AM links the student row to the OtherInfo and Registration tables. Single quotes in it
        ' are doubled in the next queries, so a value such as O'X stays a single SQL string
        ' literal.
        Dim AM As String = dt3.Rows(0)("AM")
        SQL = "SELECT * FROM tblRegistration_OtherInfo WHERE AM='" & Replace(AM, "'", "''") & "'"
        ' dt4 may hold several rows for the same AM. The sibling, custody,
        ' parental-responsibility, contact and consent sections each filter it with
        ' DataTable.Select instead of reading one row.
        Dim dt4 As DataTable = RunSqlAccessR(SQL, -10, 0)
        SQL = "SELECT * FROM tblRegistration_Registration WHERE AM='" & Replace(AM, "'", "''") & "'"
        Dim dt7 As DataTable = RunSqlAccessR(SQL, -10, 0)
        ' These defaults apply when Settings has no row or the column is DBNull; a stored value
        ' replaces them only when present.
        Dim PrintRegSep As Boolean = False
        Dim PrintAM As Boolean = True
        SQL = "SELECT PrintRegSep, PrintAM FROM Settings"
        Dim dt8 As Object = RunSqlAccessR(SQL, -10, 0)
        ' Rows.Count is tested first with AndAlso, so an empty Settings table never reaches
        ' Rows(0).
        If dt8.Rows.Count > 0 AndAlso Not IsDBNull(dt8.Rows(0).Item("PrintRegSep")) Then
            If dt8.Rows(0).Item("PrintRegSep") Then PrintRegSep = True
        End If
        If dt8.Rows.Count > 0 AndAlso Not IsDBNull(dt8.Rows(0).Item("PrintAM")) Then
            PrintAM = dt8.Rows(0).Item("PrintAM")
        End If
        Dim NameWidth As Integer
        NameWidth = e.MarginBounds.Width / 48
        SQL = "SELECT SchoolName FROM Settings"
        Dim dt2 As DataTable = RunSqlAccessR(SQL, -10, 0)
        ' Without a Settings row nothing is drawn. The user is told to set the school name and
        ' year, the fonts and format are released, and the method returns without setting
        ' HasMorePages. HasMorePages keeps its default False, so the print job ends after this
        ' page.
        If dt2.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf &
                       "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", vbInformation, "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(NameFont, TitleFont, TitleBoldFont, TitleBoldFont_16_Bold, LargeFont_14, LargeFont_14_Regular,
                       MediumFont_12, SmallFont_10, SmallFont_10_Bold, LargeFont_11, LargeFont_11_Bold, SmallFont_10_Italic_Bold,
                       TinyFont_8_Bold, NameUnderlineBoldFont, NameUnderlineBoldFont_Medium, NameFont_Medium, NameFont_Small, MyStringFormat)
            Exit Sub
        End If
        ' IndentL and IndentH start at 0 and are only used as offsets after a WriteText2p call has
        ' run with them.
        Dim IndentL As Integer = 0
        Dim IndentH As Integer = 0
        Dim Text As String = ""
        Dim LandMark() As Integer = {138, 179}
        Dim MyCounter As Integer = 0
        MyStringFormat.LineAlignment = StringAlignment.Center
        MyStringFormat.Alignment = StringAlignment.Near
        ' MyRect is still the default RectangleF here, with Height 0, so this addition leaves
        ' TopMargin at MarginBounds.Top.
        TopMargin += MyRect.Height
        LeftMargin = e.MarginBounds.Left
        ' Γ1 heading: a 20-unit band across the full margin width. The light-gray fill comes
        ' first, then the text, then the border, so the border stays visible over the fill.
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 20)
        e.Graphics.FillRectangle(Brushes.LightGray, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        e.Graphics.DrawString("Γ1. Οικογενειακή Κατάσταση (Σημειώστε ☑ όπου ισχύει):", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        TopMargin += MyRect.Height
        ' Four-column grid in 48ths: 7 for the row label, 14 each for the first two status columns
        ' and the remainder for the third. Example with MarginBounds.Width 650: 7*650/48 = 94.79
        ' rounds to 95, and 14*650/48 = 189.58 rounds to 190 twice. The last column gets
        ' 650-95-190-190 = 175, so the row totals exactly 650.
        Dim NameWidth7, NameWidth14, NameWidth14b, NameWidth14c As Integer
        NameWidth7 = 7 * e.MarginBounds.Width / 48
        NameWidth14 = 14 * e.MarginBounds.Width / 48
        NameWidth14b = 14 * e.MarginBounds.Width / 48
        NameWidth14c = e.MarginBounds.Width - NameWidth7 - NameWidth14 - NameWidth14b
        LeftMargin = e.MarginBounds.Left
        MyStringFormat.Alignment = StringAlignment.Center
        MyStringFormat.LineAlignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth7, 20)
        ' The top-left header cell has no text; only its border is drawn.
        e.Graphics.DrawString("", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        ' Each cell advances LeftMargin by its own width, so the cells of a row touch without
        ' gaps.
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth14, 20)
        e.Graphics.DrawString("Μένει με την οικογένεια", SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth14b, 20)
        e.Graphics.DrawString("Δεν μένει με την οικογένεια", SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth14c, 20)
        e.Graphics.DrawString("Απεβίωσε", SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin = e.MarginBounds.Left
        TopMargin += MyRect.Height
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        ' Parent rows are 40 units high, twice the header, and the label is left-aligned.
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth7, 40)
        e.Graphics.DrawString("Πατέρας", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        ' Alignment switches to Center for the tick boxes; the next row sets Near again before
        ' drawing its label.
        MyStringFormat.Alignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth14, 40)
        ' FatherLivingStatus is compared as text: "1" ticks the first column, "2" the second and
        ' "0" the third, in header order. Any other value, including DBNull (whose ToString is
        ' empty), leaves all three boxes unticked.
        e.Graphics.DrawString(If(dt3.Rows(0)("FatherLivingStatus").ToString = "1", "☑", "□"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth14b, 40)
        e.Graphics.DrawString(If(dt3.Rows(0)("FatherLivingStatus").ToString = "2", "☑", "□"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth14c, 40)
        e.Graphics.DrawString(If(dt3.Rows(0)("FatherLivingStatus").ToString = "0", "☑", "□"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin = e.MarginBounds.Left
        TopMargin += MyRect.Height
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth7, 40)
        e.Graphics.DrawString("Μητέρα", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyStringFormat.Alignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth14, 40)
        ' Uses the same encoding as the father row, read from MotherLivingStatus.
        e.Graphics.DrawString(If(dt3.Rows(0)("MotherLivingStatus").ToString = "1", "☑", "□"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth14b, 40)
        e.Graphics.DrawString(If(dt3.Rows(0)("MotherLivingStatus").ToString = "2", "☑", "□"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth14c, 40)
        e.Graphics.DrawString(If(dt3.Rows(0)("MotherLivingStatus").ToString = "0", "☑", "□"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin = e.MarginBounds.Left
        TopMargin += MyRect.Height
        ' The outer border is drawn once at 40 units high. It encloses both the count line and the
        ' note beneath it, each 20 high, so neither line draws its own border.
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 40)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        ' The label takes 16/48 of the margin width, and the value cell starts where the label
        ' ends.
        MyRect = New RectangleF(LeftMargin, TopMargin, 16 * e.MarginBounds.Width / 48, 20)
        e.Graphics.DrawString("Αριθμός παιδιών στην οικογένεια:", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        LeftMargin += MyRect.Width
        ' Width = MarginBounds.Width - LeftMargin + MarginBounds.Left is the space from the
        ' current x to the right margin. Example: Left 100, Width 650 and LeftMargin 316.67 after
        ' the label give 650-316.67+100 = 433.33, so the cell ends at x 750.
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, 20)
        ' NoOfChildren is passed as an Object where DrawString expects a String, relying on VB's
        ' implicit conversion.
        e.Graphics.DrawString(dt3.Rows(0)("NoOfChildren"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        LeftMargin = e.MarginBounds.Left
        TopMargin += MyRect.Height
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 20)
        e.Graphics.DrawString("(Συμπεριλαμβανομένου του μαθητή)", TinyFont_8_Bold, Brushes.Black, MyRect, MyStringFormat)
        LeftMargin = e.MarginBounds.Left
        TopMargin += MyRect.Height
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 40)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 40)
        e.Graphics.DrawString("Στοιχεία παιδιών της οικογένειας που ζουν στο ίδιο σπίτι με τον/τη μαθητή/τρια:", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        TopMargin += MyRect.Height
        ' Sibling table columns are 4/48 for the number, 16/48 for the name, 8/48 for the year and
        ' the remainder for the status. As above, the last column absorbs rounding.
        Dim NameWidth4, NameWidth16, NameWidth8b, NameWidth8c As Integer
        NameWidth4 = 4 * e.MarginBounds.Width / 48
        NameWidth16 = 16 * e.MarginBounds.Width / 48
        NameWidth8b = 8 * e.MarginBounds.Width / 48
        NameWidth8c = e.MarginBounds.Width - NameWidth4 - NameWidth16 - NameWidth8b
        LeftMargin = e.MarginBounds.Left
        MyStringFormat.Alignment = StringAlignment.Center
        ' LineAlignment Far places the header and row text at the bottom of each cell.
        MyStringFormat.LineAlignment = StringAlignment.Far
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth4, 40)
        e.Graphics.DrawString("α/α", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth16, 40)
        e.Graphics.DrawString("Ονοματεπώνυμο", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyStringFormat.Alignment = StringAlignment.Near
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth8b, 40)
        e.Graphics.DrawString("Έτος Γέννησης", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyStringFormat.Alignment = StringAlignment.Near
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth8c, 40)
        e.Graphics.DrawString("Ιδιότητα (ανήλικος, στρατιώτης, φοιτητής)", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        ' Counter2 numbers the sibling rows from 1 in Select order, and it continues into the
        ' padding loop so numbering runs on without a gap.
        Dim Counter2 = 1
        ' Only OtherInfo rows whose BrotherName is not an empty string produce sibling rows.
        MyDataRows = dt4.Select("BrotherName<>''")
        For Each oRow2 As DataRow In MyDataRows
            LeftMargin = e.MarginBounds.Left
            ' TopMargin moves down by the previous MyRect height before each row: 40 after the
            ' header and 30 after each data row.
            TopMargin += MyRect.Height
            MyStringFormat.Alignment = StringAlignment.Center
            MyStringFormat.LineAlignment = StringAlignment.Far
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth4, 30)
            e.Graphics.DrawString(Counter2 & ".", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            LeftMargin += MyRect.Width
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth16, 30)
            ' BrotherName, YearOfBirth and Occupation are drawn as Objects through implicit
            ' conversion to String.
            e.Graphics.DrawString(oRow2("BrotherName"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            LeftMargin += MyRect.Width
            MyStringFormat.Alignment = StringAlignment.Center
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth8b, 30)
            e.Graphics.DrawString(oRow2("YearOfBirth"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            LeftMargin += MyRect.Width
            MyStringFormat.Alignment = StringAlignment.Near
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth8c, 30)
            e.Graphics.DrawString(oRow2("Occupation"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            Counter2 += 1
        Next
        ' Pads the table to five numbered rows with empty cells. Example: two siblings leave
        ' Counter2 at 3, so rows 3, 4 and 5 are drawn blank. With five or more siblings the loop
        ' does not run and no padding is added.
        For j = Counter2 To 5
            LeftMargin = e.MarginBounds.Left
            TopMargin += MyRect.Height
            MyStringFormat.Alignment = StringAlignment.Center
            MyStringFormat.LineAlignment = StringAlignment.Far
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth4, 30)
            e.Graphics.DrawString(Counter2 & ".", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            LeftMargin += MyRect.Width
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth16, 30)
            e.Graphics.DrawString("", SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            LeftMargin += MyRect.Width
            MyStringFormat.Alignment = StringAlignment.Center
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth8b, 30)
            e.Graphics.DrawString("", SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            LeftMargin += MyRect.Width
            MyStringFormat.Alignment = StringAlignment.Near
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth8c, 30)
            e.Graphics.DrawString("", SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            Counter2 += 1
        Next
        ' After the last row, TopMargin moves past it and then 20 more units of spacing before the
        ' Γ2 box.
        LeftMargin = e.MarginBounds.Left
        TopMargin += MyRect.Height
        TopMargin += 20
        ' The Γ2 box is drawn at a fixed height of 100 before its contents, so the number of
        ' answer lines does not change its size.
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 100)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Near
        ' The section label sits in a 30-wide column, and the question text starts to its right.
        MyRect = New RectangleF(LeftMargin, TopMargin, 30, 90)
        e.Graphics.DrawString("Γ2.", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        LeftMargin += MyRect.Width
        Dim LM As Integer = LeftMargin
        ' The question wraps inside a 40-high rectangle; because of LineLimit, only complete lines
        ' that fit are shown.
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, 40)
        e.Graphics.DrawString("Στην περίπτωση εν διαστάσει ή διαζευγμένων γονέων, δηλώστε το όνομα του γονέα που είναι υπεύθυνος/η για την καθημερινή φύλαξη, " &
            "φροντίδα και  επιμέλεια του παιδιού: ", LargeFont_11, Brushes.Black, MyRect, MyStringFormat)
        TopMargin += MyRect.Height
        ' Answer lines start back at the left margin. LM is reset to match and keeps that value
        ' through the Γ2 and Γ3 blocks.
        LeftMargin = e.MarginBounds.Left
        LM = LeftMargin
        Counter2 = 0
        ' Each non-empty ChildKeeper row gives one lettered line: the letter in bold, then the
        ' name shifted right by IndentL. The next line is placed IndentH lower. Both offsets are
        ' read back after the WriteText2p call that drew the preceding text.
        MyDataRows = dt4.Select("ChildKeeper <>''")
        For Each oRow2 As DataRow In MyDataRows
            Dim MyLeftLetters() As String = {"α.", "β.", "γ.", "δ."}
            LeftMargin = LM
            MyStringFormat.Alignment = StringAlignment.Near
            MyStringFormat.LineAlignment = StringAlignment.Center
            ' Letters come from a four-entry array indexed by Counter2 from 0, so the lettering
            ' runs from α. to δ.
            Text = MyLeftLetters(Counter2)
            WriteText2p(e, Text, IndentL, IndentH, 1, SmallFont_10_Bold, LeftMargin, TopMargin,
                         MyStringFormat, Brush, -1, 20)
            LeftMargin += IndentL
            Text = oRow2("ChildKeeper")
            WriteText2p(e, Text, IndentL, IndentH, 1, SmallFont_10, LeftMargin, TopMargin,
                         MyStringFormat, Brush, -1, 20)
            TopMargin += IndentH
            Counter2 += 1
        Next
        ' Pads the answers to two lines. With Counter2 at 0 (no rows), j runs 0 and 1 and prints
        ' blank α. and β. lines. With Counter2 at 1 it runs once, for β.; with 2 or more the loop
        ' is skipped.
        For j = Counter2 To 1
            Dim MyLeftLetters2() As String = {"α.", "β.", "γ.", "δ."}
            LeftMargin = LM
            MyStringFormat.Alignment = StringAlignment.Near
            MyStringFormat.LineAlignment = StringAlignment.Center
            Text = MyLeftLetters2(Counter2)
            WriteText2p(e, Text, IndentL, IndentH, 1, SmallFont_10_Bold, LeftMargin, TopMargin,
                             MyStringFormat, Brush, -1, 20)
            LeftMargin += IndentL
            Text = ""
            WriteText2p(e, Text, IndentL, IndentH, 1, SmallFont_10, LeftMargin, TopMargin,
                             MyStringFormat, Brush, -1, 20)
            TopMargin += IndentH
            Counter2 += 1
        Next
        LeftMargin = e.MarginBounds.Left
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        ' The court-order note goes directly under the answer lines, at the cursor's current y.
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LM, 20)
        e.Graphics.DrawString("(Να επισυναφθεί εκχωρητήριο διάταγμα αρμόδιου δικαστηρίου)", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        LeftMargin = e.MarginBounds.Left
        TopMargin += MyRect.Height
        ' 20 units of spacing come before the Γ3 box, which is drawn 80 high.
        TopMargin += 20
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 80)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Near
        MyRect = New RectangleF(LeftMargin, TopMargin, 30, 100)
        e.Graphics.DrawString("Γ3.", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        LeftMargin += MyRect.Width
        ' The text starts 30 units in with a width of MarginBounds.Width - 30, so it ends exactly
        ' at the right margin.
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - 30, 40)
        e.Graphics.DrawString("Στην περίπτωση που η γονική μέριμνα του παιδιού ασκείται αποκλειστικά από τον ένα εκ  των δύο γονέων, παρακαλούμε " &
            "όπως δηλώσετε το όνομά του/της:", SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        TopMargin += MyRect.Height
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        ' All non-empty Guardian values are joined into one line, and the trailing ", " is then
        ' cut off with Strings.Left. Example: values X and Y build "X, Y, " (6 characters), which
        ' is trimmed to 4 as "X, Y".
        MyDataRows = dt4.Select("Guardian<>''")
        Dim Names As String = ""
        For Each oRow2 As DataRow In MyDataRows
            Names += oRow2("Guardian") & ", "
        Next
        ' With no rows, Names is empty and Names.Length - 2 would be -2. This check keeps that
        ' negative length away from Strings.Left.
        If MyDataRows.Count > 0 Then
            Names = Strings.Left(Names, Names.Length - 2)
        End If
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, 20)
        e.Graphics.DrawString(Names, SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        TopMargin += MyRect.Height
        ' LM still holds MarginBounds.Left from the Γ2 block, so this note starts at the left
        ' margin.
        LeftMargin = LM
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LM, 20)
        e.Graphics.DrawString("(Να επισυναφθεί εκχωρητήριο διάταγμα αρμόδιου δικαστηρίου)", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        TopMargin += MyRect.Height
        TopMargin += 20
        NameWidth = 4 * e.MarginBounds.Width / 48
        ' The Γ4 box is drawn at a fixed height of 110 before any text is placed in it.
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 110)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Near
        MyRect = New RectangleF(LeftMargin, TopMargin, 30, 100)
        e.Graphics.DrawString("Γ4.", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        LeftMargin += MyRect.Width
        LM = LeftMargin
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, 20)
        e.Graphics.DrawString("Στην περίπτωση που ο κηδεμόνας είναι άλλος από τους γονείς, παρακαλώ συμπληρώστε:", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        TopMargin += MyRect.Height
        LeftMargin = e.MarginBounds.Left
        LM = e.MarginBounds.Left
        ' Each guardian field is a bold label followed by its value at x + IndentL. The cursor
        ' then moves down by IndentH and back to LM, and the pattern repeats for name, role and
        ' phone.
        Text = "Ονοματεπώνυμο: "
        WriteText2p(e, Text, IndentL, IndentH, 1, SmallFont_10_Bold, LeftMargin, TopMargin,
                                MyStringFormat, Brush, -1, 20)
        LeftMargin += IndentL
        ' First and last names are joined with a space. These guardian fields come from the
        ' student row, not from OtherInfo.
        Text = dt3.Rows(0)("GuardianName") & " " & dt3.Rows(0)("GuardianLastName")
        WriteText2p(e, Text, IndentL, IndentH, 1, SmallFont_10, LeftMargin, TopMargin,
                                MyStringFormat, Brush, -1, 20)
        TopMargin += IndentH
        LeftMargin = LM

        Text = "Ιδιότητα (π.χ. Κοινωνικός Λειτουργός, Ανάδοχος γονιός κ.λπ.): "
        WriteText2p(e, Text, IndentL, IndentH, 1, SmallFont_10_Bold, LeftMargin, TopMargin,
                                MyStringFormat, Brush, -1, 20)
        LeftMargin += IndentL
        Text = dt3.Rows(0)("GuardianProperty")
        WriteText2p(e, Text, IndentL, IndentH, 1, SmallFont_10, LeftMargin, TopMargin,
                                MyStringFormat, Brush, -1, 20)
        TopMargin += IndentH
        LeftMargin = LM

        Text = "Τηλέφωνο επικοινωνίας: "
        WriteText2p(e, Text, IndentL, IndentH, 1, SmallFont_10_Bold, LeftMargin, TopMargin,
                                MyStringFormat, Brush, -1, 20)
        LeftMargin += IndentL
        Text = dt3.Rows(0)("GuardianPhoneNumber")
        WriteText2p(e, Text, IndentL, IndentH, 1, SmallFont_10, LeftMargin, TopMargin,
                                MyStringFormat, Brush, -1, 20)
        TopMargin += IndentH
        LeftMargin = LM
        ' Adds 10 extra units above the note about the appointment document.
        TopMargin += 10
        Text = "(Να επισυναφθεί έγγραφο ανάθεσης)"
        WriteText2p(e, Text, IndentL, IndentH, 1, SmallFont_10_Bold, LeftMargin, TopMargin,
                                MyStringFormat, Brush, -1, 20)
        TopMargin += IndentH

        LeftMargin = e.MarginBounds.Left
        TopMargin += 20
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        ' The Δ. heading and its instruction are written once at the current y. The next block
        ' then fills a light-gray band over them and writes the same text again on top, so the
        ' visible heading sits on a shaded band.
        Text = "Δ."
        WriteText2p(e, Text, IndentL, IndentH, 1, SmallFont_10_Bold, LeftMargin, TopMargin,
                                MyStringFormat, Brush, -1, 20)
        LeftMargin += IndentL
        Text = "Δώστε τα στοιχεία ατόμου/ατόμων για άμεση επικοινωνία, σε περίπτωση που παραστεί έκτακτη ανάγκη " &
            "και δεν είναι εφικτή η επικοινωνία με κανέναν από τους γονείς/κηδεμόνες. "
        ' The width argument is the space from the current x to the right margin, so the long
        ' instruction wraps within the page; the other WriteText2p calls here pass -1 in that
        ' position.
        WriteText2p(e, Text, IndentL, IndentH, 2, SmallFont_10_Bold, LeftMargin, TopMargin,
                                MyStringFormat, Brush, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, 20)
        LeftMargin = e.MarginBounds.Left
        ' The band's height is IndentH as left by the previous WriteText2p call, so it follows the
        ' wrapped instruction text instead of using a constant.
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, IndentH)
        e.Graphics.FillRectangle(Brushes.LightGray, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        Text = "Δ."
        WriteText2p(e, Text, IndentL, IndentH, 1, SmallFont_10_Bold, LeftMargin, TopMargin,
                                MyStringFormat, Brush, -1, 20)
        LeftMargin += IndentL
        Text = "Δώστε τα στοιχεία ατόμου/ατόμων για άμεση επικοινωνία, σε περίπτωση που παραστεί έκτακτη ανάγκη " &
            "και δεν είναι εφικτή η επικοινωνία με κανέναν από τους γονείς/κηδεμόνες. "
        WriteText2p(e, Text, IndentL, IndentH, 2, SmallFont_10_Bold, LeftMargin, TopMargin,
                                MyStringFormat, Brush, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, 20)
        TopMargin += IndentH
        ' Contact table columns are 19/48 for the name, 11/48 for the phone and the remainder for
        ' the relationship.
        Dim NameWidth19, NameWidth11, NameWidth11b As Integer
        NameWidth19 = 19 * e.MarginBounds.Width / 48
        NameWidth11 = 11 * e.MarginBounds.Width / 48
        NameWidth11b = e.MarginBounds.Width - NameWidth19 - NameWidth11
        LeftMargin = e.MarginBounds.Left
        MyStringFormat.Alignment = StringAlignment.Center
        MyStringFormat.LineAlignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth19, 20)
        e.Graphics.DrawString("Όνομα", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth11, 20)
        e.Graphics.DrawString("Τηλέφωνο", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth11b, 20)
        e.Graphics.DrawString("Σχέση/συγγένεια με μαθητή/τρια", SmallFont_10_Bold, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        ' Rows are 25 units high for up to two contacts and shrink to 16 when there are three or
        ' more, so a longer list takes less vertical space.
        Dim MyLinesHeight As Integer = 25
        Counter2 = 1
        MyDataRows = dt4.Select("ContactPerson<>''")
        If MyDataRows.Count > 2 Then MyLinesHeight = 16
        For Each oRow2 As DataRow In MyDataRows
            LeftMargin = e.MarginBounds.Left
            TopMargin += MyRect.Height
            MyStringFormat.Alignment = StringAlignment.Near
            MyStringFormat.LineAlignment = StringAlignment.Center
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth19, MyLinesHeight)
            ' The name cell carries its own number prefix, for example "1." followed by the name,
            ' instead of a separate number column.
            e.Graphics.DrawString(Counter2 & "." & oRow2("ContactPerson"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            LeftMargin += MyRect.Width
            MyStringFormat.Alignment = StringAlignment.Center
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth11, MyLinesHeight)
            e.Graphics.DrawString(oRow2("ContactNumber"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            LeftMargin += MyRect.Width
            MyStringFormat.Alignment = StringAlignment.Near
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth11b, MyLinesHeight)
            e.Graphics.DrawString(oRow2("ContactRelationship"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            Counter2 += 1
        Next
        ' Pads the table to two rows. Example: one contact leaves Counter2 at 2, so a single blank
        ' row "2." is drawn. With no contacts rows 1 and 2 are blank; with two or more nothing is
        ' added.
        For j = Counter2 To 2
            LeftMargin = e.MarginBounds.Left
            TopMargin += MyRect.Height
            MyStringFormat.Alignment = StringAlignment.Near
            MyStringFormat.LineAlignment = StringAlignment.Center
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth19, MyLinesHeight)
            e.Graphics.DrawString(Counter2 & ".", SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            LeftMargin += MyRect.Width
            MyStringFormat.Alignment = StringAlignment.Center
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth11, MyLinesHeight)
            e.Graphics.DrawString("", SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            LeftMargin += MyRect.Width
            MyStringFormat.Alignment = StringAlignment.Near
            MyRect = New RectangleF(LeftMargin, TopMargin, NameWidth11b, MyLinesHeight)
            e.Graphics.DrawString("", SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
            e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
            Counter2 += 1
        Next
        TopMargin += MyRect.Height
        TopMargin += 20
        LeftMargin = e.MarginBounds.Left
        ' Section E columns are 6/48 each for yes and no, with the remainder for the statement.
        ' With Width 650: 6*650/48 = 81.25 rounds to 81, so w3 = 650-81-81 = 488.
        Dim w1 As Integer = 6 * e.MarginBounds.Width / 48
        Dim w2 As Integer = 6 * e.MarginBounds.Width / 48
        Dim w3 As Integer = e.MarginBounds.Width - w1 - w2
        ' A shaded 44-high band holds the section heading and the yes/no column captions.
        MyRect = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 44)
        e.Graphics.FillRectangle(Brushes.LightGray, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, w3, 44)
        e.Graphics.DrawString("E. Άλλες Πληροφορίες (Σημειώστε ν όπου ισχύει):", MediumFont_12, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyStringFormat.Alignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, w1, 44)
        e.Graphics.DrawString("ΝΑΙ", MediumFont_12, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, w2, 44)
        e.Graphics.DrawString("ΟΧΙ", MediumFont_12, Brushes.Black, MyRect, MyStringFormat)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        ' Each consent row first draws its three empty cell borders at the row's height, then
        ' writes the statement and the two marks into rectangles of the same size.
        MyLinesHeight = 50
        LeftMargin = e.MarginBounds.Left
        TopMargin += MyRect.Height
        MyRect = New RectangleF(LeftMargin, TopMargin, w3, MyLinesHeight)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, w1, MyLinesHeight)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, w2, MyLinesHeight)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        ' Yes is ticked when any OtherInfo row for this AM has LeaveAfter6 equal to 'ΝΑΙ'.
        ' Otherwise No is ticked, including when there are no OtherInfo rows, so exactly one of
        ' the two boxes carries a tick.
        MyDataRows = dt4.Select("LeaveAfter6='ΝΑΙ'")
        LeftMargin = e.MarginBounds.Left
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, w3, MyLinesHeight)
        e.Graphics.DrawString("Στην περίπτωση που απουσιάζει καθηγητής με τον οποίο το παιδί μου έχει μάθημα την τελευταία περίοδο, αποδέχομαι να του επιτραπεί να αποχωρήσει από το Σχολείο στην αρχή της περιόδου.",
                              SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        LeftMargin += MyRect.Width
        MyStringFormat.Alignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, w1, MyLinesHeight)
        e.Graphics.DrawString(If(MyDataRows.Count > 0, "☑", "□"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, w2, MyLinesHeight)
        e.Graphics.DrawString(If(MyDataRows.Count = 0, "☑", "□"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        ' The photo-consent row is 40 high and follows the same yes/no rule, applied to
        ' PublishPhotos.
        MyLinesHeight = 40
        LeftMargin = e.MarginBounds.Left
        TopMargin += MyRect.Height
        MyRect = New RectangleF(LeftMargin, TopMargin, w3, MyLinesHeight)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, w1, MyLinesHeight)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, w2, MyLinesHeight)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        MyDataRows = dt4.Select("PublishPhotos='ΝΑΙ'")
        LeftMargin = e.MarginBounds.Left
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, w3, MyLinesHeight)
        e.Graphics.DrawString("Αποδέχομαι τη δημοσιοποίηση φωτογραφικού υλικού ή και βίντεο του παιδιού μου, από δράσεις στο " &
                              "Σχολείο σε έντυπα ή και την ιστοσελίδα του Σχολείου.",
                              SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        LeftMargin += MyRect.Width
        MyStringFormat.Alignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, w1, MyLinesHeight)
        e.Graphics.DrawString(If(MyDataRows.Count > 0, "☑", "□"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, w2, MyLinesHeight)
        e.Graphics.DrawString(If(MyDataRows.Count = 0, "☑", "□"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        ' The activities-consent row is 50 high and follows the same rule, applied to
        ' OutOfSchoolActivities. Because of LineLimit, only the lines of its long statement that
        ' fit in 50 units are drawn.
        MyLinesHeight = 50
        LeftMargin = e.MarginBounds.Left
        TopMargin += MyRect.Height
        MyRect = New RectangleF(LeftMargin, TopMargin, w3, MyLinesHeight)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, w1, MyLinesHeight)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, w2, MyLinesHeight)
        e.Graphics.DrawRectangle(Pens.Black, MyRect.Left, MyRect.Top, MyRect.Width, MyRect.Height)
        MyDataRows = dt4.Select("OutOfSchoolActivities='ΝΑΙ'")
        LeftMargin = e.MarginBounds.Left
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, w3, MyLinesHeight)
        e.Graphics.DrawString("Αποδέχομαι τη συμμετοχή του παιδιού μου σε δραστηριότητες – δράσεις (π.χ. Όμιλοι, Εκδρομές, " &
                              "Επισκέψεις, Αθλητικοί Αγώνες, Συνέδρια, Διαγωνισμοί, κ.λ.π) εκτός Σχολείου και τη μεταφορά του με " &
                              "λεωφορείο, από και προς το Σχολείο.",
                              SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        LeftMargin += MyRect.Width
        MyStringFormat.Alignment = StringAlignment.Center
        MyRect = New RectangleF(LeftMargin, TopMargin, w1, MyLinesHeight)
        e.Graphics.DrawString(If(MyDataRows.Count > 0, "☑", "□"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)
        LeftMargin += MyRect.Width
        MyRect = New RectangleF(LeftMargin, TopMargin, w2, MyLinesHeight)
        e.Graphics.DrawString(If(MyDataRows.Count = 0, "☑", "□"), SmallFont_10, Brushes.Black, MyRect, MyStringFormat)

        ' PageNo is class-level state that persists across PrintPage events. Advancing it and
        ' setting HasMorePages to True asks the print system to raise another PrintPage event
        ' after this one.
        PageNo += 1
        e.HasMorePages = True
        ' Releases the same fonts and StringFormat as the early-exit path, once drawing is
        ' finished.
        DisposeAll(NameFont, TitleFont, TitleBoldFont, TitleBoldFont_16_Bold, LargeFont_14, LargeFont_14_Regular,
                   MediumFont_12, SmallFont_10, SmallFont_10_Bold, LargeFont_11, LargeFont_11_Bold, SmallFont_10_Italic_Bold,
                   TinyFont_8_Bold, NameUnderlineBoldFont, NameUnderlineBoldFont_Medium, NameFont_Medium, NameFont_Small, MyStringFormat)
    End Sub

#End Region

End Class
