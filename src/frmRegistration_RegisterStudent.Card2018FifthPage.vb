' Draws one registration block of a student's registration card onto a print page, starting at
' vertical position y and leaving y just below the block's closing line. The caller picks the
' block with RecToPrint, 0 to 2, and must pass the updated y on to the next call. The procedure
' queries the student, all of the student's registrations and several Settings flags. It picks the
' registration whose Class starts with the letter for that block, then draws the rows from top to
' bottom. Most rows use ink that is black or gray depending on whether that registration is the
' student's latest one and whether it has a re-registration receipt.
Imports System.Drawing.Printing

Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

#Region "Print Registration Card"

    ''' <summary>
    ''' RecToPrint indexes the four ClassSearch arrays of three entries each, so only 0, 1 and 2 are
    ''' valid; any other value throws. y is ByRef and is moved down after every row, so the Single
    ''' heights added to it are converted to Integer each time.
    ''' </summary>
    Private Sub PrintCard2018_Page5(ByVal RecToPrint As Integer, ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef y As Integer)

        Dim TextPosX As Integer = e.MarginBounds.Left
        Dim StrLength As Integer

        Dim r As RectangleF
        Dim LineTop As Single
        ' LineLimit with EllipsisCharacter trimming means text longer than its rectangle is cut to
        ' whole lines and ends in an ellipsis instead of spilling into the next field.
        Dim sf As New StringFormat(StringFormatFlags.LineLimit)
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.LineAlignment = StringAlignment.Center

        Dim TitleFont As New Font("Arial", 14, FontStyle.Bold)
        Dim SubTitleFont As New Font("Arial", 12, FontStyle.Bold)
        Dim RegularFont As New Font("Arial", 10, FontStyle.Regular)
        Dim BoldFont As New Font("Arial", 10, FontStyle.Bold)
        Dim CrossOutFont As New Font("Arial", 10, FontStyle.Strikeout)
        Dim Str As String = ""
        Dim BlackBrush As Brush = Brushes.Black
        Dim GrayBrush As Brush = Brushes.Gray
        Dim FilledGrayBrush As Brush = Brushes.Gray
        Dim BlackPen As Pen = Pens.Black
        Dim GrayPen As Pen = Pens.Gray

        Dim TitleString As String = "Έντυπο Εγγραφής Μαθητών/τριων 2016-2017"

        ' fFont and fPen are the current ink. They start black and are switched to gray or back to
        ' black at three points below, so each section uses the ink set just before it.
        Dim fFont As Brush = BlackBrush
        Dim fPen As Pen = BlackPen

        Dim TextFromLeft As String = ""
        Dim TextFromLeftToPrint As String = ""
        Dim TextWidth As Integer = 0
        Dim SchoolGrFontWidth As Integer = 0
        Dim Spaces As Integer = 0
        Dim row1 As Integer = 0
        Dim FinalRow1 As Integer = 0
        Dim FirstRec As Boolean = False
        Dim LastRec As Boolean = False
        Dim rgResults As String
        Dim PrintRegField As Boolean = False

        Dim TitleYTop As Integer

        Dim RowsPerRec As Integer
        Dim strSQL As String
        Dim dtReg1 As DataTable
        Dim dsSel As DataRow()

        ' The student row is read from Rows(0) with no count check, so _StudentID must match an
        ' existing student or the next line throws.
        strSQL = "SELECT tblRegistration_StudentsID, AM, ID, LastName, FirstName FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        Dim dtStd As DataTable = RunSqlAccessR(strSQL, -10, 0)

        Dim AM As String = dtStd.Rows(0).Item("AM")
        Dim rowStd As DataRow = dtStd.Rows(0)

        Dim BloodDot As Integer = 0

        Dim rc As Integer = 0
        Dim nr As Integer = 0
        Dim mr As Integer = 0

        ' AM is put into the SQL without quotes, so the query expects a numeric AM. Registrations
        ' are sorted by SchoolYear, which is what makes the table's last row the latest
        ' registration in the test further down.
        strSQL = "Select * From tblRegistration_Registration Where AM = " & AM & " order by SchoolYear"
        dtReg1 = RunSqlAccessR(strSQL, -10, 0)

        Dim rowReg As DataRow = Nothing

        Dim PrintAM As Boolean = True

        Str = "SELECT PrintRegSep, PrintAM FROM Settings"
        Dim dtReg2 As Object = RunSqlAccessR(Str, -10, 0)

        ' PrintAM stays True unless Settings has a row with a non-null PrintAM. When it is False,
        ' the registry-number value is left blank but its label still prints.
        If dtReg2.Rows.Count > 0 Then
            If Not IsDBNull(dtReg2.Rows(0).Item("PrintAM")) Then
                PrintAM = dtReg2.Rows(0).Item("PrintAM")
            End If
        End If

        ' Class names are matched by prefix against four alphabets in turn: Greek capitals, their
        ' Latin look-alikes, digits, then a second Greek set. For RecToPrint = 1, the search tries
        ' "Β%", then "B%", then "2%", then "Ε%". The first hit wins, and rowReg stays Nothing if
        ' none match.
        Dim ClassSearch() = {"Α", "Β", "Γ"}
        Dim ClassSearch2() = {"A", "B", "Γ"}
        Dim ClassSearch3() = {"1", "2", "3"}
        Dim ClassSearch4() = {"Δ", "Ε", "ΣΤ"}

        If dtReg1.Rows.Count > 0 Then
            dsSel = dtReg1.Select("Class Like '" & ClassSearch(RecToPrint) & "%'")
            If dsSel.Length > 0 Then rowReg = dsSel(0)
            If dsSel.Length = 0 Then
                dsSel = dtReg1.Select("Class Like '" & ClassSearch2(RecToPrint) & "%'")
                If dsSel.Length > 0 Then rowReg = dsSel(0)
            End If
            If dsSel.Length = 0 Then
                dsSel = dtReg1.Select("Class Like '" & ClassSearch3(RecToPrint) & "%'")
                If dsSel.Length > 0 Then rowReg = dsSel(0)
            End If
            If dsSel.Length = 0 Then
                dsSel = dtReg1.Select("Class Like '" & ClassSearch4(RecToPrint) & "%'")
                If dsSel.Length > 0 Then rowReg = dsSel(0)
            End If
        End If


        ' DataRow does not override Equals, so this is a reference test. It is True only when the
        ' row found by Select is the same object as the last row of the SchoolYear-ordered table.
        Dim LastRecForThisRec As Boolean = If(Not IsNothing(rowReg) And dtReg1.Rows.Count > 0, Object.Equals(rowReg, dtReg1.Rows(dtReg1.Rows.Count - 1)), False)
        ' W1 means the latest registration has no re-registration receipt. The precedence is
        ' (LastRecForThisRec And Not IsNothing) AndAlso, so reReceiptNo is only read when rowReg
        ' exists.
        Dim LastRecForThisRecW1 As Boolean = (LastRecForThisRec And Not IsNothing(rowReg) AndAlso rowReg.Item("reReceiptNo").ToString = "")

        ' Only a W1 block draws its first section in black; earlier registrations and
        ' re-registered ones are grayed.
        If Not LastRecForThisRecW1 Then
            fFont = GrayBrush
            fPen = GrayPen
        End If


        Str = "SELECT CardToPrint FROM Settings"
        Dim dtsets As DataTable = RunSqlAccessR(Str, -10, 0)
        Dim CardToPrint As Integer = 0
        ' CardToPrint is read from Rows(0) without a count check, so the Settings table must have
        ' a row. A null value leaves it 0, which keeps the generic title and hides the
        ' transfer-subjects row.
        If Not IsDBNull(dtsets.Rows(0).Item("CardToPrint")) Then CardToPrint = dtsets.Rows(0).Item("CardToPrint")

        Dim RepTitle = "Έντυπο Εγγραφής Μαθητών/τριων"
        Select Case CardToPrint
            Case 1 : RepTitle = "Έντυπο Εγγραφής Μαθητών/τριών Γυμνασίου"
            Case 2 : RepTitle = "Έντυπο Εγγραφής Μαθητών/τριών Λυκείου"
            Case 5 : RepTitle = "Έντυπο Εγγραφής Μαθητών/τριών Τεχνικής Σχολής"
        End Select


        'Print Title 
        RowsPerRec = 28
        StrLength = 300

        r = New RectangleF(TextPosX, y, StrLength, RowsPerRec)

        ' The card heading, the student box and the name, ID and registry rows are drawn only
        ' above the first block. Blocks 1 and 2 go straight to their own subtitle.
        If RecToPrint = 0 Then
            'First Lines first record
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            r = New RectangleF(TextPosX, y, e.MarginBounds.Width, RowsPerRec)
            e.Graphics.DrawString(RepTitle, SubTitleFont, BlackBrush, r, sf)
            y += r.Height

            ' The second addition leaves one empty row of 28 between the title and the student
            ' box.
            y += r.Height

            ' The frame is two rows high (56) and is drawn before its contents, enclosing the name
            ' row and the ID/registry row that follow.
            r = New RectangleF(TextPosX, y, e.MarginBounds.Width, 2 * RowsPerRec)
            e.Graphics.DrawRectangle(BlackPen, r.Left, r.Top, r.Width, r.Height)

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center

            r = New RectangleF(TextPosX, y, 220, 20)
            e.Graphics.DrawString("Ονοματεπώνυμο Μαθητή/τριας:", RegularFont, BlackBrush, r, sf)
            TextPosX += r.Width

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center

            r = New RectangleF(TextPosX, y, e.MarginBounds.Width - 220, RowsPerRec)
            e.Graphics.DrawString(rowStd("LastName") & " " & rowStd("FirstName"), BoldFont, BlackBrush, r, sf)
            TextPosX = e.MarginBounds.Left
            y += r.Height

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center

            r = New RectangleF(TextPosX, y, 120, RowsPerRec)
            e.Graphics.DrawString("Αρ. Ταυτότητας:", RegularFont, BlackBrush, r, sf)
            TextPosX += r.Width

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center

            ' The ID row splits the margin width in halves. With a width of 650, the ID label is
            ' 120, the ID value 325 - 120 = 205, the registry label 100 and the value 325 - 100 =
            ' 225, which adds up to 650.
            r = New RectangleF(TextPosX, y, e.MarginBounds.Width / 2 - 120, RowsPerRec)
            e.Graphics.DrawString(rowStd("ID").ToString, BoldFont, BlackBrush, r, sf)
            TextPosX += r.Width

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center

            r = New RectangleF(TextPosX, y, 100, RowsPerRec)
            e.Graphics.DrawString("Αρ. Μητρώου:", RegularFont, BlackBrush, r, sf)
            TextPosX += r.Width

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center

            r = New RectangleF(TextPosX, y, e.MarginBounds.Width / 2 - 100, RowsPerRec)
            e.Graphics.DrawString(If(PrintAM, rowStd("AM").ToString, ""), BoldFont, BlackBrush, r, sf)

            y += r.Height
            TextPosX = e.MarginBounds.Left


            y += r.Height


            r = New RectangleF(TextPosX, y, StrLength, RowsPerRec)
            e.Graphics.DrawString("Πρώτη Εγγραφή", SubTitleFont, fFont, r, sf)

        ElseIf RecToPrint = 1 Then
            r = New RectangleF(TextPosX, y, StrLength, RowsPerRec)
            e.Graphics.DrawString("Δεύτερη Εγγραφή", SubTitleFont, fFont, r, sf)
        ElseIf RecToPrint = 2 Then
            r = New RectangleF(TextPosX, y, StrLength, RowsPerRec)
            e.Graphics.DrawString("Τρίτη Εγγραφή", SubTitleFont, fFont, r, sf)
        End If

        y += r.Height

        ' PrintOMP is True only when the setting exists, is non-null and is truthy. It makes the
        ' OMP value print in brackets after the class and after the re-registration segment.
        Str = "SELECT PrintOMPWithClass FROM Settings"
        Dim dtOMP As Object = RunSqlAccessR(Str, -10, 0)

        Dim PrintOMP As Boolean = False
        If dtOMP.Rows.Count > 0 Then
            If Not IsDBNull(dtOMP.Rows(0).Item("PrintOMPWithClass")) Then
                If dtOMP.Rows(0).Item("PrintOMPWithClass") Then
                    PrintOMP = True
                End If
            End If
        End If


        'Print Class Date
        Dim SchoolGrWidth As Integer = e.MarginBounds.Width / 4

        StrLength = 50

        r = New RectangleF(TextPosX, y, 50, RowsPerRec)

        e.Graphics.DrawString("Τάξη: ", RegularFont, fFont, r, sf)
        TextPosX += r.Width

        r = New RectangleF(TextPosX, y, SchoolGrWidth - 50, RowsPerRec)
        If Not IsNothing(rowReg) Then
            If PrintOMP Then
                e.Graphics.DrawString(rowReg("Class") & " [" & rowReg("OMP") & "]", BoldFont, fFont, r, sf)
            Else

                e.Graphics.DrawString(rowReg("Class"), BoldFont, fFont, r, sf)
            End If
        End If

        TextPosX += r.Width

        r = New RectangleF(TextPosX, y, 55, RowsPerRec)

        e.Graphics.DrawString("Τμήμα: ", RegularFont, fFont, r, sf)
        TextPosX += r.Width

        r = New RectangleF(TextPosX, y, SchoolGrWidth - 55, RowsPerRec)
        If Not IsNothing(rowReg) Then
            e.Graphics.DrawString(rowReg("Segment"), BoldFont, fFont, r, sf)
        End If
        TextPosX += r.Width

        ' Far alignment right-justifies both rectangles. The year value fills the last 80 units of
        ' the margin, and its label ends where the value begins, so both hug the right edge.
        sf.Alignment = StringAlignment.Far
        r = New RectangleF(e.MarginBounds.Width - 80 + e.MarginBounds.Left, y, 80, RowsPerRec)
        If Not IsNothing(rowReg) Then
            e.Graphics.DrawString(rowReg("SchoolYear"), BoldFont, fFont, r, sf)
        End If

        r = New RectangleF(e.MarginBounds.Width - 180 + e.MarginBounds.Left, y, 100, RowsPerRec)
        e.Graphics.DrawString("Σχολικό Έτος: ", RegularFont, fFont, r, sf)


        TextPosX = e.MarginBounds.Left
        y += r.Height

        sf.Alignment = StringAlignment.Near
        r = New RectangleF(TextPosX, y, 140, RowsPerRec)

        e.Graphics.DrawString("Σχολείο προέλευσης: ", RegularFont, fFont, r, sf)
        TextPosX += r.Width


        ' The school-of-origin value gets whatever width is left from the current TextPosX to the
        ' right margin.
        r = New RectangleF(TextPosX, y, e.MarginBounds.Width - TextPosX + e.MarginBounds.Left, RowsPerRec)
        If Not IsNothing(rowReg) Then
            e.Graphics.DrawString(rowReg("SchoolOfOrigin"), BoldFont, fFont, r, sf)
        End If
        TextPosX = e.MarginBounds.Left
        y += r.Height

        'Print marks on row
        TextFromLeft = ""
        ' Each of the three outcome words is always printed: bold when its flag is set and struck
        ' through when it is not, so the reader sees which applies. Slashes separate the first two
        ' from the next; the third has none. Each piece starts where the previous one ended,
        ' because TextPosX is advanced by TextWidth after every WriteText2p call.
        If Not IsNothing(rowReg) Then
            If rowReg.Item("Promoted") Then
                TextFromLeft = "Προήχθη"
                TextFromLeftToPrint = TextFromLeft
                WriteText2p(e, TextFromLeftToPrint, TextWidth, SchoolGrFontWidth, 1, BoldFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
                TextPosX += TextWidth
                TextFromLeftToPrint = "/"
                WriteText2p(e, TextFromLeftToPrint, TextWidth, SchoolGrFontWidth, 1, RegularFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
                TextPosX += TextWidth
            Else
                TextFromLeft = "Προήχθη"
                TextFromLeftToPrint = TextFromLeft
                WriteText2p(e, TextFromLeftToPrint, TextWidth, SchoolGrFontWidth, 1, CrossOutFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
                TextPosX += TextWidth
                TextFromLeftToPrint = "/"
                WriteText2p(e, TextFromLeftToPrint, TextWidth, SchoolGrFontWidth, 1, RegularFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
                TextPosX += TextWidth
            End If

            If rowReg.Item("Katetaxthi") Then
                TextFromLeft = "Κατετάχθη"
                TextFromLeftToPrint = TextFromLeft
                WriteText2p(e, TextFromLeftToPrint, TextWidth, SchoolGrFontWidth, 1, BoldFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
                TextPosX += TextWidth
                TextFromLeftToPrint = "/"
                WriteText2p(e, TextFromLeftToPrint, TextWidth, SchoolGrFontWidth, 1, RegularFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
                TextPosX += TextWidth
            Else

                TextFromLeft = "Κατετάχθη"
                TextFromLeftToPrint = TextFromLeft
                WriteText2p(e, TextFromLeftToPrint, TextWidth, SchoolGrFontWidth, 1, CrossOutFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
                TextPosX += TextWidth
                TextFromLeftToPrint = "/"
                WriteText2p(e, TextFromLeftToPrint, TextWidth, SchoolGrFontWidth, 1, RegularFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
                TextPosX += TextWidth
            End If

            If rowReg.Item("Stasimos") Then
                TextFromLeft = "Στάσιμος/η"
                TextFromLeftToPrint = TextFromLeft
                WriteText2p(e, TextFromLeftToPrint, TextWidth, SchoolGrFontWidth, 1, BoldFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
                TextPosX += TextWidth
            Else
                TextFromLeft = "Στάσιμος/η"
                TextFromLeftToPrint = TextFromLeft
                WriteText2p(e, TextFromLeftToPrint, TextWidth, SchoolGrFontWidth, 1, CrossOutFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
                TextPosX += TextWidth
            End If


        End If

        r = New RectangleF(e.MarginBounds.Width - 80 + e.MarginBounds.Left, y, 80, RowsPerRec)
        If Not IsNothing(rowReg) Then
            ' A FinalGrade of 0 is shown as an empty field rather than "0".
            e.Graphics.DrawString(If(rowReg("FinalGrade") = 0, "", rowReg("FinalGrade")), BoldFont, fFont, r, sf)
        End If

        r = New RectangleF(e.MarginBounds.Width - 200 + e.MarginBounds.Left, y, 120, RowsPerRec)
        e.Graphics.DrawString("Βαθμός Έτους: ", RegularFont, fFont, r, sf)
        TextPosX = e.MarginBounds.Left
        y += r.Height

        ' The transfer-subjects row is drawn only when CardToPrint is 1. Otherwise the y advance
        ' below still adds the height of the last rectangle (the grade label, 28), so a blank row
        ' of the same height remains.
        If CardToPrint = 1 Then
            sf.LineAlignment = StringAlignment.Near
            r = New RectangleF(TextPosX, y, 240, RowsPerRec)
            e.Graphics.DrawString("Αν μεταφέρει μαθήματα διευκρινίστε: ", RegularFont, fFont, r, sf)

            TextPosX += r.Width

            r = New RectangleF(TextPosX, y, e.MarginBounds.Width - 240, RowsPerRec)
            If Not IsNothing(rowReg) Then
                e.Graphics.DrawString(rowReg("TransferSubjects"), BoldFont, fFont, r, sf)
            End If
        End If

        TextPosX = e.MarginBounds.Left
        y += r.Height

        sf.LineAlignment = StringAlignment.Near
        r = New RectangleF(TextPosX, y, 140, RowsPerRec)
        e.Graphics.DrawString("Άλλες παρατηρήσεις: ", RegularFont, fFont, r, sf)

        TextPosX += r.Width

        ' The comments value is clipped at three quarters of the margin width, measured from the
        ' left margin.
        r = New RectangleF(TextPosX, y, e.MarginBounds.Width * 3 / 4 + e.MarginBounds.Left - TextPosX, RowsPerRec)
        If Not IsNothing(rowReg) Then
            e.Graphics.DrawString(rowReg("Comments"), BoldFont, fFont, r, sf)
        End If
        sf.LineAlignment = StringAlignment.Center

        sf.Alignment = StringAlignment.Far

        TextPosX = e.MarginBounds.Left
        y += r.Height

        SchoolGrWidth = e.MarginBounds.Width * 3 / 4


        r = New RectangleF(TextPosX, y, SchoolGrWidth, RowsPerRec)
        TextPosX += r.Width

        sf.Alignment = StringAlignment.Near
        TextPosX = e.MarginBounds.Left
        r = New RectangleF(TextPosX, y, 200, RowsPerRec)
        TextFromLeftToPrint = "Αρ. Αποδ. Πληρωμής ΓΛ 273Β: "
        ' The receipt label is written through WriteText2p so that the receipt number starts right
        ' after the label's measured width, instead of at the fixed 200 set in the rectangle
        ' above.
        WriteText2p(e, TextFromLeftToPrint, TextWidth, SchoolGrFontWidth, 1, BoldFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
        TextPosX += TextWidth

        r = New RectangleF(TextPosX, y, 100, RowsPerRec)
        sf.Alignment = StringAlignment.Near
        If Not IsNothing(rowReg) Then
            e.Graphics.DrawString(rowReg("ReceiptNo"), BoldFont, fFont, r, sf)
        End If
        TextPosX += r.Width

        'Parent Receipt true?
        Str = "SELECT ParentReceipt FROM Settings"
        Dim dtPR As DataTable = RunSqlAccessR(Str, -10, 0)
        Dim ParentReceipt As Boolean = False
        If dtPR.Rows.Count > 0 Then
            If Not IsDBNull(dtPR.Rows(0).Item("ParentReceipt")) Then
                If dtPR.Rows(0).Item("ParentReceipt") Then ParentReceipt = True
            End If
        End If

        ' The 150-wide slot for the parent-receipt label is skipped even when ParentReceipt is
        ' False, so the row's spacing does not change with the setting.
        r = New RectangleF(TextPosX, y, 150, RowsPerRec)
        If ParentReceipt Then
            e.Graphics.DrawString("Αρ. Απόδειξης (ΕΚΔ.): ", RegularFont, fFont, r, sf)
        End If
        TextPosX += r.Width

        r = New RectangleF(TextPosX, y, 100, RowsPerRec)
        sf.Alignment = StringAlignment.Near
        If Not IsNothing(rowReg) Then
            If ParentReceipt Then e.Graphics.DrawString(rowReg("ExcursionReceiptNo"), BoldFont, fFont, r, sf)
        End If

        sf.Alignment = StringAlignment.Far
        TextPosX = e.MarginBounds.Left
        y += r.Height


        ' W2 is the mirror of W1: the latest registration that does carry a re-registration
        ' receipt. At most one of W1 and W2 can be True.
        Dim LastRecForThisRecW2 As Boolean = If(LastRecForThisRec And Not IsNothing(rowReg) AndAlso rowReg.Item("reReceiptNo").ToString <> "", True, False)


        ' From here on the re-registration line uses its own ink. It is black only for W2 and gray
        ' otherwise, and it keeps the gray/black ink set earlier when rowReg is Nothing.
        If Not IsNothing(rowReg) Then
            fFont = BlackBrush
            fPen = BlackPen

            If LastRecForThisRecW2 = False Then
                fFont = GrayBrush
                If LastRecForThisRecW1 Then fFont = FilledGrayBrush
            End If
        End If


        r = New RectangleF(TextPosX, y, 375, RowsPerRec)

        Dim rgSegment As String = ""
        If Not IsNothing(rowReg) Then
            If Not IsDBNull(rowReg.Item("reSegment")) Then rgSegment = rowReg.Item("reSegment")

            ' The brackets are added only when PrintOMP is on and reOMP is non-empty, so the
            ' segment never shows a stray "[]".
            If PrintOMP And rowReg.Item("reOMP").ToString <> "" Then
                rgSegment += " [" & rowReg.Item("reOMP") & "]"
            End If

        End If

        sf.Alignment = StringAlignment.Near
        TextPosX = e.MarginBounds.Left


        rgResults = "Επανεγγραφή Στάσιμου: Τμήμα: " & rgSegment
        WriteText2p(e, rgResults, TextWidth, SchoolGrFontWidth, 1, BoldFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
        TextPosX += TextWidth

        Dim reSchoolYear As String = ""
        If Not IsNothing(rowReg) Then
            If Not IsDBNull(rowReg.Item("reSchoolYear")) Then reSchoolYear = rowReg.Item("reSchoolYear")
        End If

        rgResults = "Σχολικό Έτος: " & reSchoolYear
        WriteText2p(e, rgResults, TextWidth, SchoolGrFontWidth, 1, BoldFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
        TextPosX += TextWidth


        ' The receipt text is built as the number plus ")" and then written after the if-block.
        ' When there is no re-registration receipt, an empty string is written instead.
        If Not IsNothing(rowReg) AndAlso rowReg.Item("reReceiptNo").ToString <> "" Then
            rgResults = "(ΓΛ 273Β: "
            WriteText2p(e, rgResults, TextWidth, SchoolGrFontWidth, 1, BoldFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
            TextPosX += TextWidth

            rgResults = rowReg.Item("reReceiptNo")

            rgResults += ")"
        Else
            rgResults = ""
        End If
        WriteText2p(e, rgResults, TextWidth, SchoolGrFontWidth, 1, BoldFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
        TextPosX += TextWidth

        If ParentReceipt Then
            If Not IsNothing(rowReg) Then
                ' The excursion receipt number is compared with "" without a null check, so this
                ' part expects ExcursionreReceiptNo to hold a value whenever ParentReceipt is on.
                If rowReg.Item("ExcursionreReceiptNo") <> "" Then
                    rgResults = "(ΕΚΔ.: "
                    WriteText2p(e, rgResults, TextWidth, SchoolGrFontWidth, 1, BoldFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
                    TextPosX += TextWidth

                    rgResults = rowReg.Item("ExcursionreReceiptNo") & ")"
                    WriteText2p(e, rgResults, TextWidth, SchoolGrFontWidth, 1, BoldFont, TextPosX, y, sf, fFont, -1, RowsPerRec)
                    TextPosX += TextWidth

                End If
            End If
        End If

        ' This row moves y by SchoolGrFontWidth, not by a rectangle height. That value starts at 0
        ' and is only passed through the WriteText2p calls above.
        y += SchoolGrFontWidth

        ' The signature area always uses black ink, whatever ink the re-registration line used.
        fFont = BlackBrush
        fPen = BlackPen

        TextPosX = e.MarginBounds.Left
        'Last Sign

        SchoolGrWidth = e.MarginBounds.Width / 3
        sf.Alignment = StringAlignment.Center
        r = New RectangleF(TextPosX, y, SchoolGrWidth, RowsPerRec)
        If LastRecForThisRecW1 Or LastRecForThisRecW2 Then e.Graphics.DrawString("Υπογραφή Γονέα/Κηδεμόνα", RegularFont, fFont, r, sf)
        TextPosX += r.Width
        r = New RectangleF(TextPosX, y, SchoolGrWidth, RowsPerRec)
        e.Graphics.DrawString("Ημερομηνία", RegularFont, fFont, r, sf)
        TextPosX += r.Width
        r = New RectangleF(TextPosX, y, SchoolGrWidth, RowsPerRec)
        e.Graphics.DrawString("Υπογραφή υπεύθυνου εγγραφής", RegularFont, fFont, r, sf)
        TextPosX = e.MarginBounds.Left
        y += r.Height

        y += r.Height

        r = New RectangleF(TextPosX, y, SchoolGrWidth, RowsPerRec)
        If LastRecForThisRecW1 Or LastRecForThisRecW2 Then e.Graphics.DrawString("_____________________________", RegularFont, fFont, r, sf)
        TextPosX += r.Width
        r = New RectangleF(TextPosX, y, SchoolGrWidth, RowsPerRec)

        ' For a re-registered latest record, the date and registrant come from the re* columns;
        ' otherwise from RegDate and Registrant. A null value prints empty. The date format uses
        ' the current culture's day and month names.
        If LastRecForThisRecW2 Then

            e.Graphics.DrawString(If(Not IsNothing(rowReg) AndAlso Not IsDBNull(rowReg.Item("reRegDate")), CDate(rowReg.Item("reRegDate")).ToString("ddd, dd MMM yyyy"), ""), RegularFont, fFont, r, sf)
        Else
            e.Graphics.DrawString(If(Not IsNothing(rowReg) AndAlso Not IsDBNull(rowReg.Item("RegDate")), CDate(rowReg.Item("RegDate")).ToString("ddd, dd MMM yyyy"), ""), RegularFont, fFont, r, sf)
        End If

        TextPosX += r.Width
        r = New RectangleF(TextPosX, y, SchoolGrWidth, RowsPerRec)
        If LastRecForThisRecW2 Then
            e.Graphics.DrawString(If(Not IsNothing(rowReg) AndAlso Not IsDBNull(rowReg.Item("reRegistrant")), rowReg.Item("reRegistrant"), ""), RegularFont, fFont, r, sf)


        Else
            e.Graphics.DrawString(If(Not IsNothing(rowReg) AndAlso Not IsDBNull(rowReg.Item("Registrant")), rowReg.Item("Registrant"), ""), RegularFont, fFont, r, sf)
        End If


        TextPosX = e.MarginBounds.Left
        y += r.Height

        ' The full-width line marks the end of this block, and y rests on it for the next call.
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, y, e.MarginBounds.Left + e.MarginBounds.Width, y)

        ' Only the StringFormat and the five fonts created here are handed to DisposeAll. The
        ' brushes and pens come from the shared Brushes and Pens objects and are left alone.
        DisposeAll(sf, TitleFont, SubTitleFont, RegularFont, BoldFont, CrossOutFont)

    End Sub



#End Region

End Class
