' Draws one printed page of a student's registration card straight onto the PrintPage graphics.
' The data comes from the student row found by _StudentID, the other-info and registration rows
' found by that student's AM, and the Settings table. The page is built from bordered table cells
' placed at a running cursor, MyMarginLeft and MyMarginTop. Each row resets the cursor to the left
' margin and steps it down by the last cell's height, so every cell in a row must share one
' height. Fonts and one StringFormat are created on each call and handed to DisposeAll on both
' exit paths, and the method reads class state set elsewhere: _StudentID to pick the student and
' PageNo, which it advances.
Imports Melvirel.MyModule

Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the second page of the registration card for the student in _StudentID. It covers both
    ''' parents' details, family status, siblings at home, sole custody (Γ2) and daily care (Γ3),
    ''' then sets HasMorePages so printing continues. Every table row starts again at
    ''' e.MarginBounds.Left and moves down by the height of the rectangle drawn last.
    ''' </summary>
    Private Sub PrintCard2018_Page2(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' sqlQ is reused for every query in turn. ToWrite carries the text passed to WriteText2p
        ' in the header and Γ2 blocks.
        Dim sqlQ, ToWrite, ToWrite1, ToWrite2, ToWrite3, ToWrite4, sClassCaption As String
        ' MyMarginLeft and MyMarginTop form the drawing cursor. Each cell is created at the
        ' cursor, and the cursor is then moved right by the cell's width or down by its height, so
        ' the order of these updates sets the table layout.
        Dim MyMarginLeft As Single = e.MarginBounds.Left
        Dim FontSizeNormal As Integer = 12
        Dim MainFontName As String = "Arial"
        Dim FontStyleNormal As FontStyle = FontStyle.Regular
        Dim FontStyleBold As FontStyle = FontStyle.Bold
        Dim FontStyleBoldUnderline As FontStyle = FontStyle.Underline Or FontStyle.Bold
        Dim MyMarginTop As Single = e.MarginBounds.Top
        Dim w As Integer = 0
        Dim MyRectangle As RectangleF
        Dim LHP As Single
        Dim ST As Single = 0
        ' Every Font created from here on is passed to DisposeAll at both exits, the early return
        ' and the end of the method. A font added to this list also has to be added to both
        ' DisposeAll calls.
        Dim currentFont As New Font(MainFontName, FontSizeNormal, FontStyleBold)
        Dim TitleFont As New Font("Arial", 18, FontStyle.Regular)
        Dim TitleFont1 As New Font("Arial", 18, FontStyle.Bold)
        Dim TitleFont2 As New Font("Arial", 16, FontStyle.Bold)
        Dim TitleFont3 As New Font("Arial", 14, FontStyle.Bold)
        Dim FontTitleNormal As New Font("Arial", 14, FontStyle.Regular)
        Dim TitleFont4 As New Font("Arial", 12, FontStyle.Bold)
        ' Across the page, TitleFont6 (Arial 10 bold) is used for labels and headings and
        ' TitleFont5 (Arial 10 regular) for database values. TitleFont7 is used for the Γ3
        ' question and TitleFont10 for the small note under the child count.
        Dim TitleFont5 As New Font("Arial", 10, FontStyle.Regular)
        Dim TitleFont6 As New Font("Arial", 10, FontStyle.Bold)
        Dim TitleFont7 As New Font("Arial", 11, FontStyle.Regular)
        Dim TitleFont8 As New Font("Arial", 11, FontStyle.Bold)
        Dim TitleFont9 As New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)
        Dim TitleFont10 As New Font("Arial", 8, FontStyle.Bold)
        Dim FontSizeBig As New Font(MainFontName, FontSizeNormal + 10, FontStyleBoldUnderline)
        Dim FontSizeBoldUnderline As New Font(MainFontName, FontSizeNormal, FontStyleBoldUnderline)
        Dim FontSizeNormalStyle As New Font(MainFontName, FontSizeNormal, FontStyleNormal)
        Dim FontSizeNormalStyleBold As New Font(MainFontName, FontSizeNormal - 3, FontStyleNormal)
        ' Brushes.Black is a shared system brush, which is why it is not in the DisposeAll lists.
        Dim TextBrush As Brush = Brushes.Black
        Dim LineNo As Integer = 1
        ' This single StringFormat is shared by every block and is changed as the page is drawn,
        ' so each block sets Alignment and LineAlignment itself before drawing. LineLimit shows
        ' only whole lines that fit the rectangle, and any overflow is cut off with an ellipsis.
        Dim AlignMiddleCenter As StringFormat = New StringFormat(StringFormatFlags.LineLimit) With {.Trimming = StringTrimming.EllipsisCharacter, .LineAlignment = StringAlignment.Center}
        ' dt1 holds the student row, dt3 the Settings row used only for its count, dt4 the
        ' other-info rows and dt5 the registration rows.
        Dim dt1, dt2, dt3, dt5 As DataTable
        ' dr4 is reused for three different Select results in turn: siblings, guardians and child
        ' keepers.
        Dim dr4() As DataRow = Nothing
        ' ST1 is a row counter. In the sibling table it is the printed row number, and in Γ2 it is
        ' the index into InfoString.
        Dim ST1 As Integer

        Dim WEEK1, WEEK2 As Integer
        Dim A0, A1, A2, A3, A4, A5 As Integer
        Dim width1 As Integer
        Dim i1 As Integer
        Dim TextWidth As Integer, TextHeight As Integer
        Dim WriteText3 As String
        Dim PrintRegSep, PrintAM, PrintNow As Boolean
        Dim PrintSettings As Object
        Dim firstline As Integer
        Dim InfoString() As String
        Dim dummy() As Integer
        Dim i As Integer, Counter As Integer
        Dim dt4 As DataTable
        Dim SchoolName As String
        Dim M1 As Integer

        '******************************************************************************************************************************************
        ' Αναζήτηση στοιχείων μαθητή
        '******************************************************************************************************************************************
        sqlQ = "SELECT * FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        ' Assumes the student row exists. An empty result makes Rows(0) throw, and so does a
        ' DBNull AM when it is converted to String.
        dt1 = RunSqlAccessR(sqlQ, -10)
        ' AM, taken from the student row, is the key for both later queries. Everything below that
        ' reads dt4 depends on it.
        Dim AM As String = dt1.Rows(0)("AM")
        '****************************
        sqlQ = "SELECT * FROM tblRegistration_OtherInfo WHERE AM='" & Replace(AM, "'", "''") & "'"
        ' Replace doubles any single quote in AM, so a value with an apostrophe still forms one
        ' SQL string literal. The code treats dt4 as a set of rows and filters it in memory with
        ' Select for each section.
        dt4 = RunSqlAccessR(sqlQ, -10)
        '******************************************************************************************************************************************
        ' Αναζήτηση εγγραφής μαθητή
        '******************************************************************************************************************************************
        sqlQ = "SELECT * FROM tblRegistration_Registration WHERE AM='" & Replace(AM, "'", "''") & "'"
        ' Uses the same AM key and the same quote doubling as the other-info query above.
        dt5 = RunSqlAccessR(sqlQ, -10)

        PrintRegSep = False
        PrintNow = True
        sqlQ = ("SELECT PrintRegSep, PrintAM FROM Settings")
        ' PrintSettings is declared As Object, so Rows and Item below are late-bound and resolved
        ' at run time. Both flags are taken from the first Settings row only.
        PrintSettings = RunSqlAccessR(sqlQ, -10)
        ' PrintRegSep becomes True only when the setting is present, non-null and true. A missing
        ' row or a null keeps False.
        If PrintSettings.Rows.Count > 0 AndAlso IsDBNull(PrintSettings.Rows(0).Item("PrintRegSep")) = False Then If PrintSettings.Rows(0).Item("PrintRegSep") Then PrintRegSep = True
        ' PrintNow keeps its default of True unless a non-null PrintAM value is stored.
        If PrintSettings.Rows.Count > 0 AndAlso IsDBNull(PrintSettings.Rows(0).Item("PrintAM")) = False Then PrintNow = PrintSettings.Rows(0).Item("PrintAM")
        ' One unit of the 48-part grid that the later tables use. The Double result is rounded
        ' into the Integer, for example 650 / 48 = 13.54 → 14.
        width1 = (e.MarginBounds.Width) / 48


        '******************************************************************************************************************************************
        ' Αναζήτηση ονόματος σχολείου
        '******************************************************************************************************************************************
        sqlQ = "SELECT SchoolName FROM Settings"
        ' Only the row count of this result is tested. The SchoolName value itself is not read on
        ' this page.
        dt3 = RunSqlAccessR(sqlQ, -10)
        ' With no Settings row the method returns before drawing anything. HasMorePages is never
        ' set to True, so the print job ends on this page.
        If dt3.Rows.Count = 0 Then
            ' The message box is modal and is raised from inside the PrintPage event, so printing
            ' pauses until the user closes it.
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            ' The same fonts and StringFormat as at the normal exit are released before returning,
            ' so the early exit leaves no allocation behind.
            DisposeAll(currentFont, TitleFont, TitleFont1, TitleFont2, TitleFont3, FontTitleNormal, TitleFont4, TitleFont5, TitleFont6, TitleFont7, TitleFont8, TitleFont9, TitleFont10, FontSizeBig, FontSizeBoldUnderline, FontSizeNormalStyle, FontSizeNormalStyleBold, AlignMiddleCenter)
            Exit Sub
        End If
        '******************************************************************************************************************************************
        TextWidth = 0
        ' TextWidth and TextHeight start at zero. The two header calls to WriteText2p come first,
        ' and the values are read back only in the Γ2 loops to move the cursor.
        TextHeight = 0
        WriteText3 = ""
        ReDim dummy(1)
        dummy(0) = 138
        dummy(1) = 179
        i = 0
        ' The shared StringFormat starts with near alignment and vertical centring. Each block
        ' below sets these again before it draws.
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        AlignMiddleCenter.Alignment = StringAlignment.Near

        ' The cursor is put back at the margin origin before the first table row is drawn.
        MyMarginTop = e.MarginBounds.Top
        MyMarginLeft = e.MarginBounds.Left
        ' The three columns of the parent table split the width 10/32, 11/32 and 11/32. Each
        ' result is rounded into an Integer, so the row can be a pixel short: width 650 gives 203
        ' + 223 + 223 = 649.
        A0 = e.MarginBounds.Width * 10 / 32
        A1 = e.MarginBounds.Width * 11 / 32
        A2 = e.MarginBounds.Width * 11 / 32
        ' Standard row height for the parent table.
        M1 = 40

        ' The top-left header cell is left empty, above the label column.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, M1)
        ' DrawRectangle only outlines the cell. Text for a cell is drawn into the same rectangle,
        ' either before or after the border.
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        ' Moving right by the width just drawn puts the next cell flush against this one.
        MyMarginLeft = MyMarginLeft + MyRectangle.Width

        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, M1)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        AlignMiddleCenter.Alignment = StringAlignment.Center
        ToWrite = "Πατέρας/Κηδεμόνας"
        ' The heading goes through WriteText2p with the cell's top-left coordinates instead of
        ' MyRectangle. The shared StringFormat has just been set to Center for it.
        WriteText2p(e, ToWrite, TextWidth, TextHeight, 1, TitleFont6, MyMarginLeft, MyMarginTop, AlignMiddleCenter, TextBrush, -1, 20)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width

        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, M1) 'a2
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        ' Alignment is set again here even though it is already Center, which keeps each cell
        ' independent of the one before it.
        AlignMiddleCenter.Alignment = StringAlignment.Center
        ToWrite = "Μητέρα/Κηδεμόνας"
        WriteText2p(e, ToWrite, TextWidth, TextHeight, 1, TitleFont6, MyMarginLeft, MyMarginTop, AlignMiddleCenter, TextBrush, -1, 20)
        ' Top moves down only after all three header cells, so they share one line.
        MyMarginTop = MyMarginTop + MyRectangle.Height

        '*****************************
        MyMarginLeft = e.MarginBounds.Left
        ' Each parent row below follows the same pattern: a bold label in the A0 column, the
        ' father's value in A1 and the mother's value in A2, all M1 high. For this first data row
        ' the cursor was already moved down after the header.
        AlignMiddleCenter.Alignment = StringAlignment.Near
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, M1)
        ' The label is drawn before its border. Both use the same rectangle, so the text is laid
        ' out within the cell's bounds.
        e.Graphics.DrawString("Επάγγελμα:", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, M1)
        ' ToString on a DBNull value gives an empty string, so a missing field prints as a blank
        ' cell instead of throwing.
        e.Graphics.DrawString(dt1.Rows(0)("F_Profession").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        ' The cursor steps right by A1, the father's cell, so the mother's cell starts where it
        ' ends.
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, M1)
        e.Graphics.DrawString(dt1.Rows(0)("M_Profession").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginLeft = e.MarginBounds.Left
        ' From here on, each row adds the previous MyRectangle.Height to the top before drawing.
        ' The rectangle last drawn is the mother's cell, M1 = 40 high, so the rows stack with no
        ' gap or overlap.
        MyMarginTop = MyMarginTop + MyRectangle.Height
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, M1)
        ' This long label relies on wrapping inside the A0 column and the 40-high cell.
        ' Lengthening it can push text past the lines that fit.
        e.Graphics.DrawString("Διεύθυνση Μόνιμης Διαμονής:", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, M1)
        e.Graphics.DrawString(dt1.Rows(0)("FatherHomeAddress").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, M1)
        e.Graphics.DrawString(dt1.Rows(0)("MotherHomeAddress").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginLeft = e.MarginBounds.Left
        MyMarginTop = MyMarginTop + MyRectangle.Height
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, M1)
        ' The father's and mother's e-mail values come from separate columns, F_Email and M_Email.
        e.Graphics.DrawString("Ηλεκτρονική Διεύθυνση: ", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, M1)
        e.Graphics.DrawString(dt1.Rows(0)("F_Email").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, M1)
        e.Graphics.DrawString(dt1.Rows(0)("M_Email").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginLeft = e.MarginBounds.Left
        MyMarginTop = MyMarginTop + MyRectangle.Height
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, M1)
        ' Work addresses follow the same three-cell pattern as the home address row.
        e.Graphics.DrawString("Διεύθυνση Εργασίας: ", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, M1)
        e.Graphics.DrawString(dt1.Rows(0)("F_WorkAddress").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, M1)
        e.Graphics.DrawString(dt1.Rows(0)("M_WorkAddress").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginLeft = e.MarginBounds.Left
        MyMarginTop = MyMarginTop + MyRectangle.Height
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, M1)
        e.Graphics.DrawString("Τηλέφωνα", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, M1)
        ' The "Τηλέφωνα" row is only a sub-heading for the three numbered phone rows below, so its
        ' value cells are left blank.
        e.Graphics.DrawString("", TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, M1)
        e.Graphics.DrawString("", TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginLeft = e.MarginBounds.Left
        MyMarginTop = MyMarginTop + MyRectangle.Height
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, M1)
        ' The three numbered phone rows give home, mobile and work numbers, each as father then
        ' mother, read from separate columns.
        e.Graphics.DrawString("1. Οικίας: ", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, M1)
        e.Graphics.DrawString(dt1.Rows(0)("FatherHomePhone").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, M1)
        e.Graphics.DrawString(dt1.Rows(0)("MotherHomePhone").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginLeft = e.MarginBounds.Left
        MyMarginTop = MyMarginTop + MyRectangle.Height
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, M1)
        e.Graphics.DrawString("2. Κινητό: ", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, M1)
        ' Mobile numbers come from F_MobPhone and M_MobPhone and are printed as ToString text, so
        ' a null prints blank.
        e.Graphics.DrawString(dt1.Rows(0)("F_MobPhone").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, M1)
        e.Graphics.DrawString(dt1.Rows(0)("M_MobPhone").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginLeft = e.MarginBounds.Left
        MyMarginTop = MyMarginTop + MyRectangle.Height
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, M1)
        e.Graphics.DrawString("3. Εργασίας: ", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, M1)
        ' Work phones complete the numbered list. The education row below is the last row of the
        ' parent table.
        e.Graphics.DrawString(dt1.Rows(0)("F_WorkPhone").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, M1)
        e.Graphics.DrawString(dt1.Rows(0)("M_WorkPhone").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginLeft = e.MarginBounds.Left
        MyMarginTop = MyMarginTop + MyRectangle.Height
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        ' Double height, 2 * M1 = 80, gives room for the long label and for education values that
        ' wrap to a second line.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, 2 * M1) '2
        e.Graphics.DrawString("Επίπεδο Μόρφωσης. (Παρακαλώ υπογραμμίστε.)", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, 2 * M1) '2  
        ' Education values are drawn with near alignment and vertical centring. A value that wraps
        ' uses the extra height of the double row.
        e.Graphics.DrawString(dt1.Rows(0)("F_Education").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, 2 * M1) '2
        e.Graphics.DrawString(dt1.Rows(0)("M_Education").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginTop = MyMarginTop + MyRectangle.Height
        MyMarginLeft = e.MarginBounds.Left
        ' The cursor moved down by 80, the height of the education row, so the section bar starts
        ' right under it. The bar is filled before the text and the border, because a fill drawn
        ' afterwards would paint over the text.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width, 20)
        e.Graphics.FillRectangle(Brushes.LightGray, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        e.Graphics.DrawString("Γ. Οικογενειακή Κατάσταση:", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginTop = MyMarginTop + MyRectangle.Height
        MyMarginLeft = e.MarginBounds.Left
        ' The Γ1 line is a plain 20-high full-width row with no fill. It reuses the near alignment
        ' left over from the bar above.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width, 20)
        e.Graphics.DrawString("Γ1.", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginTop = MyMarginTop + MyRectangle.Height
        ' Family-status grid in 48ths: 7, 14 and 14. A3 takes the remainder, so the row always
        ' reaches the right margin despite rounding. Width 672 gives 98, 196, 196 and 182.
        A0 = 7 * e.MarginBounds.Width / 48
        A1 = 14 * e.MarginBounds.Width / 48
        A2 = 14 * e.MarginBounds.Width / 48
        A3 = e.MarginBounds.Width - A0 - A1 - A2
        MyMarginLeft = e.MarginBounds.Left
        AlignMiddleCenter.Alignment = StringAlignment.Center
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        ' The empty first cell sits above the Father/Mother label column, so the three status
        ' headings line up with the tick columns below.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, 20)
        e.Graphics.DrawString("", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, 20)
        ' Each status heading is filled grey first, then labelled, then outlined. The same order
        ' keeps the fill from covering the text.
        e.Graphics.FillRectangle(Brushes.LightGray, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        e.Graphics.DrawString("Μένει με την οικογένεια", TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, 20)
        e.Graphics.FillRectangle(Brushes.LightGray, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        e.Graphics.DrawString("Δεν μένει με την οικογένεια", TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        ' The last column uses A3, the remainder width, so the heading row ends exactly at the
        ' right margin.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A3, 20)
        e.Graphics.FillRectangle(Brushes.LightGray, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        e.Graphics.DrawString("Απεβίωσε", TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginLeft = e.MarginBounds.Left
        MyMarginTop = MyMarginTop + MyRectangle.Height
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        ' The status rows are 40 high. The father's label cell is filled grey like the headings.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, 40)
        e.Graphics.FillRectangle(Brushes.LightGray, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        e.Graphics.DrawString("Πατέρας", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        ' The tick cells are centred horizontally, while the grey label cell before them uses near
        ' alignment.
        AlignMiddleCenter.Alignment = StringAlignment.Center
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, 40)
        ' FatherLivingStatus is shown by column: 1 ticks "lives with family", 2 ticks "does not
        ' live with family", 0 ticks "deceased". A null or any other value leaves all three boxes
        ' empty. The IsDBNull test must come first, with AndAlso, because comparing DBNull to an
        ' Integer throws.
        e.Graphics.DrawString(If(IsDBNull(dt1.Rows(0)("FatherLivingStatus")) = False AndAlso dt1.Rows(0)("FatherLivingStatus") = 1, "☑", "□"), TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter) 'Mod20.1
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, 40) 'MOD6
        e.Graphics.DrawString(If(IsDBNull(dt1.Rows(0)("FatherLivingStatus")) = False AndAlso dt1.Rows(0)("FatherLivingStatus") = 2, "☑", "□"), TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter) 'mod20.1
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A3, 40)
        ' A status of 0 ticks the third column. Only one of the three tests can match a given
        ' value, so at most one box per row is ticked.
        e.Graphics.DrawString(If(IsDBNull(dt1.Rows(0)("FatherLivingStatus")) = False AndAlso dt1.Rows(0)("FatherLivingStatus") = 0, "☑", "□"), TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter) 'MOD20.1
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginLeft = e.MarginBounds.Left
        ' The top moves down by 40, the height of the father's status row.
        MyMarginTop = MyMarginTop + MyRectangle.Height
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, 40)
        e.Graphics.FillRectangle(Brushes.LightGray, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        ' The mother's row repeats the father's layout, with the same grey label cell and the same
        ' three tick columns.
        e.Graphics.DrawString("Μητέρα", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        AlignMiddleCenter.Alignment = StringAlignment.Center
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, 40)
        ' MotherLivingStatus uses the same codes as the father's row: 1, 2 and 0.
        e.Graphics.DrawString(If(IsDBNull(dt1.Rows(0)("MotherLivingStatus")) = False AndAlso dt1.Rows(0)("MotherLivingStatus") = 1, "☑", "□"), TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter) 'MOD20.1
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, 40)
        e.Graphics.DrawString(If(IsDBNull(dt1.Rows(0)("MotherLivingStatus")) = False AndAlso dt1.Rows(0)("MotherLivingStatus") = 2, "☑", "□"), TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter) 'MOD20.1
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A3, 40)
        e.Graphics.DrawString(If(IsDBNull(dt1.Rows(0)("MotherLivingStatus")) = False AndAlso dt1.Rows(0)("MotherLivingStatus") = 0, "☑", "□"), TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter) 'MOD20.1
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        '*****************************
        MyMarginLeft = e.MarginBounds.Left
        ' The cursor moves down by the 40 of the mother's row before the child-count frame begins.
        MyMarginTop = MyMarginTop + MyRectangle.Height
        ' One 40-high border is drawn first. The two 20-high text lines below, the child count and
        ' its note, sit inside it without borders of their own.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width, 40)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        ' The label takes 16/48 of the margin width; a width of 672 gives 224. The value cell that
        ' follows starts where the label ends.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, (16 * e.MarginBounds.Width) / 48, 20)
        e.Graphics.DrawString("Αριθμός παιδιών στην οικογένεια:", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        ' The width is whatever is left of the row after the label. For example, Left 50 and Width
        ' 672 with the label ending at x = 274 give 672 - 274 + 50 = 448.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width - MyMarginLeft + e.MarginBounds.Left, 20)
        ' NoOfChildren is drawn as ToString text, so a null prints as an empty value.
        e.Graphics.DrawString(dt1.Rows(0)("NoOfChildren").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        MyMarginLeft = e.MarginBounds.Left
        MyMarginTop = MyMarginTop + MyRectangle.Height
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width, 20)
        ' TitleFont10, Arial 8 bold, makes this note smaller than the labels around it.
        e.Graphics.DrawString("(Συμπεριλαμβανομένου του/της μαθητή/τριας)", TitleFont10, Brushes.Black, MyRectangle, AlignMiddleCenter)
        MyMarginLeft = e.MarginBounds.Left
        MyMarginTop = MyMarginTop + MyRectangle.Height
        ' A second 40-high frame holds only the sibling table heading. Its text is drawn into a
        ' rectangle of the same size, with no separate cells.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width, 40)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width, 40)
        e.Graphics.DrawString("Στοιχεία παιδιών της οικογένειας που ζουν στο ίδιο σπίτι με τον/τη μαθητή/τρια:", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        '*****************************
        MyMarginTop = MyMarginTop + MyRectangle.Height
        ' Sibling table grid in 48ths: 4, 16 and 8, with A3 taking the remainder (20/48). Width
        ' 672 gives 56, 224, 112 and 280.
        A0 = 4 * e.MarginBounds.Width / 48
        A1 = 16 * e.MarginBounds.Width / 48
        A2 = 8 * e.MarginBounds.Width / 48
        A3 = e.MarginBounds.Width - A0 - A1 - A2
        MyMarginLeft = e.MarginBounds.Left
        AlignMiddleCenter.Alignment = StringAlignment.Center
        ' Far places the headers at the bottom of their 40-high cells.
        AlignMiddleCenter.LineAlignment = StringAlignment.Far
        ' The header row is 40 high. The first sibling row steps down by this height, and later
        ' rows step by 30.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, 40)
        e.Graphics.DrawString("α/α", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, 40)
        e.Graphics.DrawString("Ονοματεπώνυμο", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        ' The year header uses near alignment, while the year values below are centred.
        AlignMiddleCenter.Alignment = StringAlignment.Near
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, 40)
        e.Graphics.DrawString("Έτος Γέννησης", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        AlignMiddleCenter.Alignment = StringAlignment.Near
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A3, 40)
        ' The last header is the longest and goes in A3, the widest column. With bottom alignment
        ' it wraps upward from the bottom of its cell.
        e.Graphics.DrawString("Ιδιότητα (ανήλικος, στρατιώτης, φοιτητής)", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)

        '*********************************************************************
        ST1 = 1
        ' One row is printed per sibling with a non-empty BrotherName. Nothing caps the count, so
        ' more than six siblings extend the table further down the page.
        dr4 = dt4.Select("BrotherName<>''")
        ' Each row advances the top by MyRectangle.Height from the pass before. For the first
        ' sibling that is the 40-high header, and after that it is the 30-high row above.
        For Each dr In dr4
            MyMarginLeft = e.MarginBounds.Left
            MyMarginTop = MyMarginTop + MyRectangle.Height
            AlignMiddleCenter.Alignment = StringAlignment.Center
            AlignMiddleCenter.LineAlignment = StringAlignment.Far
            MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, 30)
            ' The row number is ST1 followed by a dot, so the siblings print as 1., 2., 3. in the
            ' order Select returned them.
            e.Graphics.DrawString(ST1 & ".", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
            e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
            MyMarginLeft = MyMarginLeft + MyRectangle.Width
            MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, 30)
            ' YearOfBirth and Occupation below are converted with ToString, so a DBNull in either
            ' prints as a blank cell.
            e.Graphics.DrawString(dr("BrotherName"), TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
            e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
            MyMarginLeft = MyMarginLeft + MyRectangle.Width
            AlignMiddleCenter.Alignment = StringAlignment.Center
            MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, 30)
            ' The year column is centred, while the occupation column that follows is
            ' left-aligned.
            e.Graphics.DrawString(dr("YearOfBirth").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
            e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
            MyMarginLeft = MyMarginLeft + MyRectangle.Width
            AlignMiddleCenter.Alignment = StringAlignment.Near
            MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A3, 30)
            e.Graphics.DrawString(dr("Occupation").ToString, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
            e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
            ' After the loop ST1 is one past the last sibling number, so the padding rows below go
            ' on with the next number.
            ST1 = ST1 + 1
        Next
        '*********************************************************************
        For ST2 = ST1 To 6
            ' Padding rows fill the table up to six rows, and the loop bound is fixed when the
            ' loop starts. With two siblings ST1 is 3, so rows 3 to 6 print blank, four rows in
            ' all. With six or more siblings ST1 is at least 7 and no padding row is drawn.
            MyMarginLeft = e.MarginBounds.Left
            MyMarginTop = MyMarginTop + MyRectangle.Height
            AlignMiddleCenter.Alignment = StringAlignment.Center
            AlignMiddleCenter.LineAlignment = StringAlignment.Far
            MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, 30)
            ' The number printed is ST1, which goes up together with ST2 on each pass, so the
            ' padding rows continue the sibling numbering.
            e.Graphics.DrawString(ST1 & ".", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
            e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
            MyMarginLeft = MyMarginLeft + MyRectangle.Width
            MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A1, 30)
            e.Graphics.DrawString("", TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
            e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
            MyMarginLeft = MyMarginLeft + MyRectangle.Width
            AlignMiddleCenter.Alignment = StringAlignment.Center
            MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A2, 30)
            e.Graphics.DrawString("", TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
            e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
            MyMarginLeft = MyMarginLeft + MyRectangle.Width
            AlignMiddleCenter.Alignment = StringAlignment.Near
            MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A3, 30)
            e.Graphics.DrawString("", TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
            e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
            ST1 = ST1 + 1
        Next
        '*****************************
        MyMarginLeft = e.MarginBounds.Left
        MyMarginTop = MyMarginTop + MyRectangle.Height
        ' Fixed 100-high Γ2 frame. The 40-high question, two 20-high answer lines and the 20-high
        ' note fill exactly 100, provided each WriteText2p line moves down by 20.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width, 100)
        ' The outer frame is drawn first, and the label column and text are placed inside it
        ' without a border of their own around the answer area.
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        ' A0 still holds the sibling grid's first column, 4/48 of the width, so the Γ2 label
        ' column lines up with the α/α column above.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, 100) '2
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        e.Graphics.DrawString("Γ2.", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        ' The question fills the rest of the width beside the label column and is 40 high. The
        ' cursor moves down by that 40 before the answer lines.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width - A0, 40)
        e.Graphics.DrawString("Στην περίπτωση που η γονική μέριμνα του παιδιού ασκείται αποκλειστικά από τον ένα εκ  των δύο γονέων, παρακαλούμε όπως δηλώσετε το όνομά του/της:", TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)
        MyMarginTop = MyMarginTop + MyRectangle.Height
        ' Guardian lines start at the left edge of the area beside the Γ2 label column.
        firstline = MyMarginLeft
        '******************************************************************************************************************************************
        'ORIZW GONEIS 
        ST1 = 0
        ' Each non-empty Guardian gets the next label, starting at α. InfoString has four entries,
        ' so a fifth non-empty Guardian row would index past the end and throw.
        dr4 = dt4.Select("Guardian<>''")
        ' Each guardian line is drawn in two WriteText2p calls on the same top: a bold letter
        ' label, then the name in the regular font.
        For Each dr In dr4
            ' InfoString is rebuilt on each pass with the same four labels, and ST1 chooses which
            ' one is used.
            InfoString = {"α.", "β.", "γ.", "δ."}
            MyMarginLeft = firstline
            AlignMiddleCenter.Alignment = StringAlignment.Near
            AlignMiddleCenter.LineAlignment = StringAlignment.Center
            ToWrite = InfoString(ST1)
            WriteText2p(e, ToWrite, TextWidth, TextHeight, 1, TitleFont6, MyMarginLeft, MyMarginTop, AlignMiddleCenter, TextBrush, -1, 20)
            ' The cursor moves right by TextWidth as it stands after the label call, so the name
            ' starts right after the label.
            MyMarginLeft = MyMarginLeft + TextWidth
            ToWrite = dr("Guardian")
            WriteText2p(e, ToWrite, TextWidth, TextHeight, 1, TitleFont5, MyMarginLeft, MyMarginTop, AlignMiddleCenter, TextBrush, -1, 20)
            ' The top moves down by the TextHeight left by the name call. That one value sets the
            ' spacing between guardian lines.
            MyMarginTop = MyMarginTop + TextHeight
            ST1 = ST1 + 1
        Next
        '******************************************************************************
        For i1 = ST1 To 1
            ' The bound is fixed when the loop starts. With no guardians it runs for 0 and 1 and
            ' adds blank α and β lines. With one guardian it adds a blank β, and with two or more
            ' it adds nothing, so Γ2 always shows at least two lines.
            InfoString = {"α.", "β.", "γ.", "δ."}
            MyMarginLeft = firstline
            AlignMiddleCenter.Alignment = StringAlignment.Near
            AlignMiddleCenter.LineAlignment = StringAlignment.Center
            ' The label is taken by ST1, which starts equal to i1 and goes up with it, so the
            ' blank lines continue the lettering.
            ToWrite = InfoString(ST1)
            WriteText2p(e, ToWrite, TextWidth, TextHeight, 1, TitleFont6, MyMarginLeft, MyMarginTop, AlignMiddleCenter, TextBrush, -1, 20)

            MyMarginLeft = MyMarginLeft + TextWidth
            ToWrite = ""
            ' The blank value still goes through WriteText2p, and the line advance below uses the
            ' TextHeight that this call leaves.
            WriteText2p(e, ToWrite, TextWidth, TextHeight, 1, TitleFont5, MyMarginLeft, MyMarginTop, AlignMiddleCenter, TextBrush, -1, 20)
            MyMarginTop = MyMarginTop + TextHeight
            ST1 = ST1 + 1
        Next
        '******************************************************************************
        MyMarginLeft = firstline
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        ' The note spans from firstline to the right margin. With Left 50, Width 672 and firstline
        ' 106, the width is 672 - 106 + 50 = 616.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width - firstline + e.MarginBounds.Left, 20)
        e.Graphics.DrawString("(Να επισυναφθεί εκχωρητήριο διάταγμα αρμόδιου δικαστηρίου)", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        MyMarginLeft = e.MarginBounds.Left
        '*******************************
        MyMarginTop = MyMarginTop + MyRectangle.Height
        ' Fixed 90-high Γ3 frame: a 40-high question, a 20-high answer line and a 20-high note use
        ' 80 of it.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width, 90)
        ' The Γ3 frame begins right after the Γ2 note. Its top therefore depends on how many
        ' guardian lines were printed above.
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        ' A0 is still the sibling grid's first column, so the Γ3 label column matches the Γ2 label
        ' column.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, A0, 90)
        e.Graphics.DrawString("Γ3.", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        MyMarginLeft = MyMarginLeft + MyRectangle.Width
        ' firstline now marks the left edge beside the Γ3 label column.
        firstline = MyMarginLeft
        ' The question fills the space to the right margin and is 40 high. It uses TitleFont7,
        ' Arial 11, which is larger than the Γ2 question text.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width - MyMarginLeft + e.MarginBounds.Left, 40)
        e.Graphics.DrawString("Στην περίπτωση εν διαστάσει ή διαζευγμένων γονέων, δηλώστε το όνομα του γονέα που είναι υπεύθυνος/η για την καθημερινή φύλαξη, φροντίδα και  επιμέλεια του παιδιού: ", TitleFont7, Brushes.Black, MyRectangle, AlignMiddleCenter)
        MyMarginTop = MyMarginTop + MyRectangle.Height
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center

        ' Every non-empty ChildKeeper is printed on one line, joined with ", ".
        dr4 = dt4.Select("ChildKeeper <>''")
        ' t collects the names of everyone responsible for daily care, each followed by ", ".
        Dim t As String = ""
        For Each dr In dr4
            t = t + (dr("ChildKeeper") & ", ")
        Next
        ' The guard is needed because with no matches t is empty, and Left with a length of -2
        ' throws. With matches, the trailing ", " is cut off: "A, B, " becomes "A, B".
        If dr4.Count > 0 Then
            t = Strings.Left(t, t.Length - 2)
        End If
        ' The keeper line starts at the Γ3 content edge and runs to the right margin, on one
        ' 20-high line. Names that do not fit are cut off with an ellipsis.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width - MyMarginLeft + e.MarginBounds.Left, 20)
        e.Graphics.DrawString(t, TitleFont5, Brushes.Black, MyRectangle, AlignMiddleCenter)

        MyMarginTop = MyMarginTop + MyRectangle.Height
        AlignMiddleCenter.Alignment = StringAlignment.Near
        AlignMiddleCenter.LineAlignment = StringAlignment.Center
        ' MyMarginLeft still equals firstline here, so this width is the same as that of the
        ' keeper line above.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width - firstline + e.MarginBounds.Left, 20)
        e.Graphics.DrawString("(Να επισυναφθεί εκχωρητήριο διάταγμα αρμόδιου δικαστηρίου)", TitleFont6, Brushes.Black, MyRectangle, AlignMiddleCenter)

        ' PageNo is advanced before the event returns. HasMorePages = True makes PrintDocument
        ' raise PrintPage again, so this page is never the last one.
        PageNo += 1
        e.HasMorePages = True

        ' Drawing goes on after HasMorePages is set, because the flag is read only after this
        ' event returns.
        MyMarginLeft = e.MarginBounds.Left
        MyMarginTop = e.MarginBounds.Top
        ' A border around the whole margin area is drawn last, as an outline over content that is
        ' already on the page.
        MyRectangle = New RectangleF(MyMarginLeft, MyMarginTop, e.MarginBounds.Width, e.MarginBounds.Height)
        e.Graphics.DrawRectangle(Pens.Black, MyRectangle.Left, MyRectangle.Top, MyRectangle.Width, MyRectangle.Height)
        ' The same list as the early exit. The fonts and the StringFormat are created on each
        ' call, so each page releases its own.
        DisposeAll(currentFont, TitleFont, TitleFont1, TitleFont2, TitleFont3, FontTitleNormal, TitleFont4, TitleFont5, TitleFont6, TitleFont7, TitleFont8, TitleFont9, TitleFont10, FontSizeBig, FontSizeBoldUnderline, FontSizeNormalStyle, FontSizeNormalStyleBold, AlignMiddleCenter)
        '*******
    End Sub
End Class
