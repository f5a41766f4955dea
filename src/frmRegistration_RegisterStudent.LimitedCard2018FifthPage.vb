' Draws one year's block of a student's registration card onto a print page, selected by
' RecToPrint. It reads the student's row, every registration row for the student's AM ordered by
' SchoolYear, and the PrintAM and CardToPrint settings. It then picks the registration whose Class
' starts with that year's prefix. Layout runs top down: x returns to the left margin at each row
' while y grows, and y is ByRef so the caller can stack the three blocks one under another. A
' combo-box handler in the same class enables or clears the father-refugee text boxes.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' RecToPrint is expected to be 0, 1 or 2, because it indexes the three-element prefix arrays
    ''' below and any other value throws once registrations exist. Only 0 draws the card title and
    ''' student header. On return y points below this block, separator included, so the caller
    ''' passes it straight into the next call.
    ''' </summary>
    Private Sub PrintCard2018_lim_Page5(RecToPrint As Integer, e As PrintPageEventArgs, ByRef y As Integer)
        ' Each row starts at the left margin; later rows reset x to e.MarginBounds.Left rather
        ' than to this local.
        Dim x As Integer = e.MarginBounds.Left


        Dim drawRect As RectangleF

        'Font & Brushes Used
        Dim drawStringFormat = New StringFormat(StringFormatFlags.LineLimit)
        ' With LineLimit and ellipsis trimming, text longer than its rectangle is cut at the last
        ' whole line and ends in an ellipsis instead of spilling into the next field.
        drawStringFormat.Trimming = StringTrimming.EllipsisCharacter
        drawStringFormat.LineAlignment = StringAlignment.Center
        ' Fonts are created per call and released by DisposeAll at the end; the Brushes and Pens
        ' members are shared system objects and are not disposed.
        Dim drawFontBig = New Font("Arial", 14, FontStyle.Bold)
        Dim drawFontTitle = New Font("Arial", 12, FontStyle.Bold)
        Dim drawFont = New Font("Arial", 10, FontStyle.Regular)
        Dim drawFontBold = New Font("Arial", 10, FontStyle.Bold)
        Dim drawFontStrike = New Font("Arial", 10, FontStyle.Strikeout)
        Dim sSQL As String = ""
        Dim drawBrush = Brushes.Black
        Dim drawBrushRef = Brushes.Gray
        Dim DrawBrushSign = Brushes.Gray
        Dim drawPen = Pens.Black
        Dim drawPenRef = Pens.Gray


        ' Every part of the registration block is drawn with these two, so switching them to the
        ' gray pair greys out the whole block at once.
        Dim drawBrushLine = drawBrush
        Dim drawPenLine = drawPen


        ' The student row is read by _StudentID and Rows(0) is taken directly, so a missing
        ' student row throws here.
        sSQL = "SELECT tblRegistration_StudentsID, AM, ID, LastName, FirstName FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        Dim ds As DataTable = RunSqlAccessR(sSQL, -10, 0)
        Dim AM As String = ds.Rows(0)("AM")
        Dim dr3 = ds.Rows(0)

        Dim PrintedStrike = ""

        Dim x2 As Integer = 0
        Dim y2 As Integer = 0


        ' Sorting by SchoolYear makes the last row of ds2 the latest registration, which isLastRec
        ' depends on.
        sSQL = "Select tblRegistration_RegistrationID
      ,AM
      ,Class
      ,Segment
      ,SchoolYear
      ,RegistrationNumber
      ,SchoolOfOrigin
      ,Promoted
      ,Katetaxthi
      ,TransferSubjects
      ,Comments
      ,ReceiptNo
      ,RegDate
      ,Registrant
      ,reSchoolYear
      ,reSegment
      ,reRegDate
      ,reRegistrant
      ,reReceiptNo
      ,ExcursionReceiptNo
      ,ExcursionreReceiptNo
        ,[OMP]
      ,[FinalGrade]
      ,[Stasimos]
  From tblRegistration_Registration
Where AM = " & AM & " 
  order by SchoolYear"

        Dim ds2 As DataTable = RunSqlAccessR(sSQL, -10, 0)
        ' PrintAM defaults to True and is overridden only when Settings has a row with a non-null
        ' PrintAM.
        Dim PrintAmEnabled As Boolean = True
        'Read Settings to see if we must print the AM

        Dim ds4 As Object =
        RunSqlAccessR("SELECT PrintRegSep, PrintAM FROM Settings", -10, 0)

        If ds4.Rows.Count > 0 Then
            If Not IsDBNull(ds4.Rows(0).Item("PrintAM")) Then
                PrintAmEnabled = ds4.Rows(0).Item("PrintAM")
            End If
        End If


        ' Four prefix sets are tried in order for the same year index, so a Class written with
        ' Greek letters, Latin letters, digits or the upper-year Greek letters is still found. For
        ' example, RecToPrint = 1 tries 'Β%', then 'B%', then '2%', then 'Ε%'.
        Dim kla = ({"Α", "Β", "Γ"})
        Dim klaE = ({"A", "B", "Γ"})
        Dim klaL = ({"1", "2", "3"})
        Dim klaT = ({"Δ", "Ε", "ΣΤ"})
        Dim dr2 As DataRow = Nothing
        Dim klareg() As DataRow

        ' With no registrations at all, dr2 stays Nothing and every field below prints blank. The
        ' status words are still printed, all in bold.
        If ds2.Rows.Count > 0 Then
            ' The first row that matches is used; later sets are tried only while nothing has
            ' matched yet.
            klareg = ds2.Select("Class Like '" & kla(RecToPrint) & "%'")
            If klareg.Length > 0 Then
                dr2 = klareg(0)
            End If
            If (klareg.Length = 0) Then
                klareg = ds2.Select("Class Like '" & klaE(RecToPrint) & "%'")
                If klareg.Length > 0 Then
                    dr2 = klareg(0)
                End If
            End If
            If (klareg.Length = 0) Then
                klareg = ds2.Select("Class Like '" & klaL(RecToPrint) & "%'")
                If klareg.Length > 0 Then
                    dr2 = klareg(0)
                End If
            End If
            If (klareg.Length = 0) Then
                klareg = ds2.Select("Class Like '" & klaT(RecToPrint) & "%'")
                If klareg.Length > 0 Then
                    dr2 = klareg(0)
                End If
            End If
        End If

        ' Compares by reference: true only when the chosen row is the very last row of ds2, the
        ' latest school year.
        Dim isLastRec As Boolean = If(Not (IsNothing(dr2) = True) And ds2.Rows.Count > 0, dr2 Is ds2.Rows(ds2.Rows.Count - 1), False)

        Dim bCanSignReg1 As Boolean = (isLastRec And Not IsNothing(dr2) = True AndAlso dr2("reReceiptNo").ToString = "") 'May Sign for last registration
        bCanSignReg1 = True
        ' When signing is not allowed, the first-registration block is drawn with the gray brush
        ' and pen instead of black.
        If Not bCanSignReg1 Then
            drawBrushLine = drawBrushRef
            drawPenLine = drawPenRef

        End If


        'Βρισκω τους κωδικούς
        Dim sSQL2 As String = "SELECT CardToPrint FROM Settings"

        ' Rows(0) is read without a count check, so Settings must hold at least one row.
        Dim ds5 As DataTable =
       RunSqlAccessR(sSQL2, -10, 0)


        ' CardIndex stays 0 when CardToPrint is null, which keeps the generic title and hides the
        ' transfer-subjects row.
        Dim CardIndex As Integer = 0
        If (Not (IsDBNull(ds5.Rows(0)("CardToPrint")))) Then
            CardIndex = ds5.Rows(0)("CardToPrint")
        End If

        Dim CardTitle As String = "Έντυπο Εγγραφής Μαθητών/τριων"

        ' Values 2 and 3 give the same title; any value not listed keeps the generic title set
        ' above.
        Select Case (CardIndex)
            Case 1 ' Gymnasio
                CardTitle = "Έντυπο Εγγραφής Μαθητών/τριών Γυμνασίου"
            Case 3 ' Lykeio
                CardTitle = "Έντυπο Εγγραφής Μαθητών/τριών Λυκείου"
            Case 5
                CardTitle = "Έντυπο Εγγραφής Μαθητών/τριών Τεχνικής Σχολής"
            Case 2
                CardTitle = "Έντυπο Εγγραφής Μαθητών/τριών Λυκείου"
        End Select

        'Print Card Title
        Dim Hoffset As Integer = 20

        drawRect = New RectangleF(x, y, 300, Hoffset)
        ' Only the first block prints the title and the student header; later blocks start at
        ' whatever y the caller passes back.
        If RecToPrint = 0 Then
            drawStringFormat.Alignment = StringAlignment.Center
            drawStringFormat.LineAlignment = StringAlignment.Center
            drawRect = New RectangleF(x, y, e.MarginBounds.Width, Hoffset)
            e.Graphics.DrawString(CardTitle, drawFontTitle, drawBrush, drawRect, drawStringFormat)
            ' Advancing twice by the title height leaves a blank row between the title and the
            ' framed header.
            y = y + drawRect.Height
            y = y + drawRect.Height
            ' The frame is two rows tall and encloses the name row and the ID/AM row drawn next.
            drawRect = New RectangleF(x, y, e.MarginBounds.Width, 2 * Hoffset)
            e.Graphics.DrawRectangle(drawPen, drawRect.Left, drawRect.Top,
                 drawRect.Width, drawRect.Height)
            drawStringFormat.Alignment = StringAlignment.Near
            drawStringFormat.LineAlignment = StringAlignment.Center
            drawRect = New RectangleF(x, y, 220, 20)
            e.Graphics.DrawString("Ονοματεπώνυμο Μαθητή/τριας:", drawFont, drawBrush, drawRect, drawStringFormat)
            x = x + drawRect.Width
            drawStringFormat.Alignment = StringAlignment.Near
            drawStringFormat.LineAlignment = StringAlignment.Center
            ' The name fills the rest of the line after the 220-wide label.
            drawRect = New RectangleF(x, y, e.MarginBounds.Width - 220, Hoffset)

            e.Graphics.DrawString(dr3("LastName") & " " & dr3("FirstName"), drawFontBold, drawBrush, drawRect, drawStringFormat)

            x = e.MarginBounds.Left
            y = y + drawRect.Height
            drawStringFormat.Alignment = StringAlignment.Near
            drawStringFormat.LineAlignment = StringAlignment.Center
            drawRect = New RectangleF(x, y, 120, Hoffset)
            e.Graphics.DrawString("Αρ. Ταυτότητας:", drawFont, drawBrush, drawRect, drawStringFormat)
            x = x + drawRect.Width
            drawStringFormat.Alignment = StringAlignment.Near
            drawStringFormat.LineAlignment = StringAlignment.Center
            ' The ID value fills the left half after its label; for a margin width of 650, 325 −
            ' 120 gives 205.
            drawRect = New RectangleF(x, y, e.MarginBounds.Width / 2 - 120, Hoffset)
            e.Graphics.DrawString(dr3("ID"), drawFontBold, drawBrush, drawRect, drawStringFormat)
            x = x + drawRect.Width

            drawStringFormat.Alignment = StringAlignment.Near
            drawStringFormat.LineAlignment = StringAlignment.Center
            drawRect = New RectangleF(x, y, 100, Hoffset)
            e.Graphics.DrawString("Αρ. Μητρώου:", drawFont, drawBrush, drawRect, drawStringFormat)
            x = x + drawRect.Width
            drawStringFormat.Alignment = StringAlignment.Near
            drawStringFormat.LineAlignment = StringAlignment.Center
            ' The AM value fills the right half after its 100-wide label, so this row spans the
            ' full width: 120 + 205 + 100 + 225 = 650.
            drawRect = New RectangleF(x, y, e.MarginBounds.Width / 2 - 100, Hoffset)
            ' With PrintAM off, the label is still printed but the value is left blank.
            e.Graphics.DrawString(If(PrintAmEnabled, dr3("AM"), ""), drawFontBold, drawBrush, drawRect, drawStringFormat)

            y = y + drawRect.Height
            x = e.MarginBounds.Left
            ' The second advance leaves a gap row before the year heading.
            y = y + drawRect.Height

            drawRect = New RectangleF(x, y, 200, Hoffset)

            e.Graphics.DrawString("Πρώτη Εγγραφή", drawFontTitle, drawBrushLine, drawRect, drawStringFormat)
        ElseIf RecToPrint = 1 Then
            drawRect = New RectangleF(x, y, 200, Hoffset)

            e.Graphics.DrawString("Δεύτερη Εγγραφή", drawFontTitle, drawBrushLine, drawRect, drawStringFormat)
        ElseIf RecToPrint = 2 Then

            drawRect = New RectangleF(x, y, 200, Hoffset)

            e.Graphics.DrawString("Τρίτη Εγγραφή", drawFontTitle, drawBrushLine, drawRect, drawStringFormat)
        End If
        ' All three headings use a 200-wide rectangle, so the class label always starts 200 past
        ' the left margin.
        x = x + drawRect.Width
        ' A quarter of the margin width is stored as an Integer, so the Double result is rounded;
        ' 650 / 4 = 162.5 becomes 162.
        Dim iSegmentControl As Integer = e.MarginBounds.Width / (4 / 1)

        drawRect = New RectangleF(x, y, 50, Hoffset)
        e.Graphics.DrawString("Τάξη: ", drawFont, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width
        ' The class value gets the rest of the quarter after the 50-wide label; the segment field
        ' below does the same with 55.
        drawRect = New RectangleF(x, y, iSegmentControl - 50, Hoffset)
        If Not IsNothing(dr2) Then e.Graphics.DrawString(dr2("Class"), drawFontBold, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width

        drawRect = New RectangleF(x, y, 55, Hoffset)
        e.Graphics.DrawString("Τμήμα: ", drawFont, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width
        drawRect = New RectangleF(x, y, iSegmentControl - 55, Hoffset)
        If Not IsNothing(dr2) Then e.Graphics.DrawString(dr2("Segment"), drawFontBold, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width

        ' Far alignment right-aligns the school-year value and its label against the right margin.
        drawStringFormat.Alignment = StringAlignment.Far


        ' The value takes the last 80 units before the right margin. The 100-wide label just left
        ' of it ends exactly where the value begins, at width − 80.
        drawRect = New RectangleF(e.MarginBounds.Width - 80 + e.MarginBounds.Left, y, 80, Hoffset)
        If Not IsNothing(dr2) Then e.Graphics.DrawString(dr2("SchoolYear"), drawFontBold, drawBrushLine, drawRect, drawStringFormat)
        drawRect = New RectangleF(e.MarginBounds.Width - 180 + e.MarginBounds.Left, y, 100, Hoffset)
        e.Graphics.DrawString("Σχολικό Έτος: ", drawFont, drawBrushLine, drawRect, drawStringFormat)


        x = e.MarginBounds.Left
        y = y + drawRect.Height

        ' Near alignment is restored for the left-to-right rows that follow.
        drawStringFormat.Alignment = StringAlignment.Near
        drawRect = New RectangleF(x, y, 140, Hoffset)
        e.Graphics.DrawString("Σχολείο προέλευσης: ", drawFont, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width
        ' x already includes the left margin, so the width is measured to the right margin: left +
        ' width − x.
        drawRect = New RectangleF(x, y, e.MarginBounds.Width - x + e.MarginBounds.Left, Hoffset)
        If Not IsNothing(dr2) Then e.Graphics.DrawString(dr2("SchoolOfOrigin"), drawFontBold, drawBrushLine, drawRect, drawStringFormat)

        x = e.MarginBounds.Left
        y = y + drawRect.Height


        Dim FilrtrVal As String = ""

        ' The status row prints the three outcome words side by side. Each word is bold when its
        ' flag is set and struck out when not; WriteText2p places each piece at x, and x then
        ' moves on by x2.
        If Not IsNothing(dr2) Then

            ' The flag is converted to Boolean, so a null value in Promoted, Katetaxthi or
            ' Stasimos would throw here.
            If dr2.Item("Promoted") Then
                FilrtrVal = "Προήχθη"
                PrintedStrike = FilrtrVal
                WriteText2p(e, PrintedStrike, x2, y2, 1,
                            drawFontBold, x, y, drawStringFormat,
                            drawBrushLine, -1, Hoffset)
                x += x2

                PrintedStrike = "/"
                WriteText2p(e, PrintedStrike, x2, y2, 1,
                            drawFont, x, y, drawStringFormat,
                            drawBrushLine, -1, Hoffset)
                x += x2
            Else
                FilrtrVal = "Προήχθη"
                PrintedStrike = FilrtrVal
                WriteText2p(e, PrintedStrike, x2, y2, 1,
                            drawFontStrike, x, y, drawStringFormat,
                            drawBrushLine, -1, Hoffset)
                x += x2

                PrintedStrike = "/"
                WriteText2p(e, PrintedStrike, x2, y2, 1,
                            drawFont, x, y, drawStringFormat,
                            drawBrushLine, -1, Hoffset)
                x += x2
            End If

            If dr2.Item("Katetaxthi") Then
                FilrtrVal = "Κατετάχθη"
                PrintedStrike = FilrtrVal
                WriteText2p(e, PrintedStrike, x2, y2, 1,
                            drawFontBold, x, y, drawStringFormat,
                            drawBrushLine, -1, Hoffset)
                x += x2
                PrintedStrike = "/"
                WriteText2p(e, PrintedStrike, x2, y2, 1,
                            drawFont, x, y, drawStringFormat,
                            drawBrushLine, -1, Hoffset)
                x += x2
            Else
                FilrtrVal = "Κατετάχθη"
                PrintedStrike = FilrtrVal
                WriteText2p(e, PrintedStrike, x2, y2, 1,
                            drawFontStrike, x, y, drawStringFormat,
                            drawBrushLine, -1, Hoffset)
                x += x2
                PrintedStrike = "/"
                WriteText2p(e, PrintedStrike, x2, y2, 1,
                            drawFont, x, y, drawStringFormat,
                            drawBrushLine, -1, Hoffset)
                x += x2
            End If
            ' Stasimos is the last word on the row, so no slash follows it.
            If dr2.Item("Stasimos") Then
                FilrtrVal = "Στάσιμος/η"
                PrintedStrike = FilrtrVal
                WriteText2p(e, PrintedStrike, x2, y2, 1,
                            drawFontBold, x, y, drawStringFormat,
                            drawBrushLine, -1, Hoffset)
                x += x2
            Else
                FilrtrVal = "Στάσιμος/η"
                PrintedStrike = FilrtrVal
                WriteText2p(e, PrintedStrike, x2, y2, 1,
                            drawFontStrike, x, y, drawStringFormat,
                            drawBrushLine, -1, Hoffset)
                x += x2
            End If
        Else
            FilrtrVal = "Προήχθη"
            PrintedStrike = FilrtrVal
            WriteText2p(e, PrintedStrike, x2, y2, 1,
                        drawFontBold, x, y, drawStringFormat,
                        drawBrushLine, -1, Hoffset)
            x += x2

            PrintedStrike = "/"
            WriteText2p(e, PrintedStrike, x2, y2, 1,
                        drawFont, x, y, drawStringFormat,
                        drawBrushLine, -1, Hoffset)
            x += x2
            FilrtrVal = "Κατετάχθη"
            PrintedStrike = FilrtrVal
            WriteText2p(e, PrintedStrike, x2, y2, 1,
                        drawFontBold, x, y, drawStringFormat,
                        drawBrushLine, -1, Hoffset)
            x += x2
            PrintedStrike = "/"
            WriteText2p(e, PrintedStrike, x2, y2, 1,
                        drawFont, x, y, drawStringFormat,
                        drawBrushLine, -1, Hoffset)
            x += x2
            FilrtrVal = "Στάσιμος/η"
            PrintedStrike = FilrtrVal
            WriteText2p(e, PrintedStrike, x2, y2, 1,
                        drawFontBold, x, y, drawStringFormat,
                        drawBrushLine, -1, Hoffset)
            x += x2

        End If
        ' The grade sits in the last 80 units before the right margin; a grade of 0 prints as
        ' blank.
        drawRect = New RectangleF(e.MarginBounds.Width - 80 + e.MarginBounds.Left, y, 80, Hoffset)
        If Not IsNothing(dr2) Then e.Graphics.DrawString(If(dr2.Item("FinalGrade") = 0, "", dr2.Item("FinalGrade")), drawFontBold, drawBrushLine, drawRect, drawStringFormat)
        ' The 120-wide label starts at width − 200 and so ends at width − 80, where the grade
        ' rectangle begins.
        drawRect = New RectangleF(e.MarginBounds.Width - 200 + e.MarginBounds.Left, y, 120, Hoffset)
        e.Graphics.DrawString("Βαθμός Έτους: ", drawFont, drawBrushLine, drawRect, drawStringFormat)
        'TRANSFERSUBJECTS
        x = e.MarginBounds.Left
        y = y + drawRect.Height

        ' The transfer-subjects line appears only for CardIndex 1. The following y advance still
        ' reserves that row's height, so other cards show a blank line there.
        If CardIndex = 1 Then
            ' Top alignment lets longer text start at the top of its row; for other cards
            ' LineAlignment stays Center until it is reset below.
            drawStringFormat.LineAlignment = StringAlignment.Near
            drawRect = New RectangleF(x, y, 240, Hoffset)
            e.Graphics.DrawString("Αν μεταφέρει μαθήματα διευκρινίστε: ", drawFont, drawBrushLine, drawRect, drawStringFormat)
            x = x + drawRect.Width
            drawRect = New RectangleF(x, y, e.MarginBounds.Width - 240, Hoffset)
            If Not IsNothing(dr2) Then e.Graphics.DrawString(dr2("TransferSubjects"), drawFontBold, drawBrushLine, drawRect, drawStringFormat)
        End If

        x = e.MarginBounds.Left

        y = y + drawRect.Height
        drawStringFormat.LineAlignment = StringAlignment.Near
        drawRect = New RectangleF(x, y, 140, Hoffset)
        e.Graphics.DrawString("Άλλες παρατηρήσεις: ", drawFont, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width
        ' This width ends at three quarters of the margin width. Because x includes the left
        ' margin, the margin is added back: for a left of 100 and width of 650: 487.5 + 100 - 240 = 347.5.
        drawRect = New RectangleF(x, y, 3 * e.MarginBounds.Width / 4 + e.MarginBounds.Left - x, Hoffset)
        If Not IsNothing(dr2) Then e.Graphics.DrawString(dr2("Comments"), drawFontBold, drawBrushLine, drawRect, drawStringFormat)

        drawStringFormat.LineAlignment = StringAlignment.Center
        drawStringFormat.Alignment = StringAlignment.Far
        x = e.MarginBounds.Left
        y = y + drawRect.Height
        iSegmentControl = 3 * e.MarginBounds.Width / 4
        drawRect = New RectangleF(x, y, iSegmentControl, Hoffset)
        x = x + drawRect.Width
        drawStringFormat.Alignment = StringAlignment.Near
        x = e.MarginBounds.Left
        drawRect = New RectangleF(x, y, 200, Hoffset)
        ' The label is drawn through WriteText2p so that x then moves past it and the receipt
        ' number follows the label directly.
        PrintedStrike = "Αρ. Αποδ. Πληρωμής ΓΛ 273Β: "
        WriteText2p(e, PrintedStrike, x2, y2, 1,
                    drawFontBold, x, y, drawStringFormat,
                    drawBrushLine, -1, Hoffset)
        x += x2
        drawRect = New RectangleF(x, y, 100, Hoffset)
        drawStringFormat.Alignment = StringAlignment.Near
        If Not IsNothing(dr2) Then e.Graphics.DrawString(dr2("ReceiptNo"), drawFontBold, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width
        y = y + drawRect.Height
        x = e.MarginBounds.Left
        ' Three equal columns for the signature, date and registrant; 650 / 3 = 216.67 is rounded
        ' to 217.
        iSegmentControl = e.MarginBounds.Width / 3
        drawStringFormat.Alignment = StringAlignment.Center
        drawRect = New RectangleF(x, y, iSegmentControl, Hoffset)
        ' The parent signature caption and its line are printed only when bCanSignReg1 is set; the
        ' other two columns always print.
        If bCanSignReg1 Then e.Graphics.DrawString("Υπογραφή Γονέα/Κηδεμόνα", drawFont, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width
        drawRect = New RectangleF(x, y, iSegmentControl, Hoffset)
        e.Graphics.DrawString("Ημερομηνία", drawFont, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width
        drawRect = New RectangleF(x, y, iSegmentControl, Hoffset)
        e.Graphics.DrawString("Υπογραφή υπεύθυνου εγγραφής", drawFont, drawBrushLine, drawRect, drawStringFormat)
        x = e.MarginBounds.Left
        y = y + drawRect.Height
        ' Advancing twice leaves an empty row as space to sign above the line.
        y = y + drawRect.Height
        drawRect = New RectangleF(x, y, iSegmentControl, Hoffset)


        If bCanSignReg1 Then e.Graphics.DrawString("_____________________________", drawFont, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width
        drawRect = New RectangleF(x, y, iSegmentControl, Hoffset)

        ' The date is shown only when a registration exists and RegDate is not null. The day and
        ' month names come from the current culture.
        e.Graphics.DrawString(If(IsNothing(dr2) = False AndAlso (Not IsDBNull(dr2.Item("RegDate"))), CDate(dr2.Item("RegDate")).ToString("ddd, dd MMM yyyy"), ""), drawFont, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width
        drawRect = New RectangleF(x, y, iSegmentControl, Hoffset)
        e.Graphics.DrawString(If(IsNothing(dr2) = False AndAlso (Not IsDBNull(dr2.Item("Registrant"))), dr2.Item("Registrant"), ""), drawFont, drawBrushLine, drawRect, drawStringFormat)
        x = e.MarginBounds.Left
        y = y + drawRect.Height
        drawStringFormat.Alignment = StringAlignment.Far
        x = e.MarginBounds.Left
        y = y + drawRect.Height
        ' The five-row frame encloses the re-registration section and is always drawn in black,
        ' whatever brush the block uses.
        drawRect = New RectangleF(x, y, e.MarginBounds.Width, 5 * Hoffset)
        e.Graphics.DrawRectangle(Pens.Black, drawRect.Left, drawRect.Top,
             drawRect.Width, drawRect.Height)

        Dim bCanSignReReg1 As Boolean = (isLastRec And Not IsNothing(dr2) = True AndAlso dr2("reReceiptNo").ToString <> "")
        bCanSignReReg1 = True

        Dim printReSign As Boolean = False

        drawRect = New RectangleF(x, y, 375, Hoffset)

        ' reSegment stays an empty string when there is no registration or the column is null, so
        ' the label below prints without a value.
        Dim reSegment1 As String = ""
        If Not IsNothing(dr2) Then
            If (Not IsDBNull(dr2("reSegment"))) Then reSegment1 = dr2("reSegment")
        End If


        drawStringFormat.Alignment = StringAlignment.Near
        x = e.MarginBounds.Left
        ' The segment is appended to the bold label text, so label and value are measured and
        ' drawn as one piece.
        PrintedStrike = "Επανεγγραφή Στάσιμου: Τμήμα:" & reSegment1
        WriteText2p(e, PrintedStrike, x2, y2, 1,
                    drawFontBold, x, y, drawStringFormat,
                    drawBrushLine, -1, Hoffset)
        x += x2

        Dim reSchoolYear As String = ""
        If Not IsNothing(dr2) Then
            If (Not IsDBNull(dr2("reSchoolYear"))) Then reSchoolYear = dr2("reSchoolYear")
        End If

        PrintedStrike = "Σχολικό Έτος:" & reSchoolYear
        WriteText2p(e, PrintedStrike, x2, y2, 1,
                    drawFontBold, x, y, drawStringFormat,
                    drawBrushLine, -1, Hoffset)
        x += x2
        ' y moves by y2 from the last WriteText2p call rather than by a fixed Hoffset.
        y = y + y2
        drawStringFormat.Alignment = StringAlignment.Near
        x = e.MarginBounds.Left
        drawRect = New RectangleF(x, y, 200, Hoffset)
        PrintedStrike = "Αρ. Αποδ. Πληρωμής ΓΛ 273Β: "
        WriteText2p(e, PrintedStrike, x2, y2, 1,
                    drawFontBold, x, y, drawStringFormat,
                    drawBrushLine, -1, Hoffset)
        x += x2
        drawRect = New RectangleF(x, y, 100, Hoffset)
        drawStringFormat.Alignment = StringAlignment.Near
        ' The re-registration receipt number is drawn in the 100-wide slot just right of its
        ' label, like the first receipt.
        If Not IsNothing(dr2) Then e.Graphics.DrawString(dr2("reReceiptNo"), drawFontBold, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width
        y = y + drawRect.Height
        x = e.MarginBounds.Left
        iSegmentControl = e.MarginBounds.Width / 3
        drawStringFormat.Alignment = StringAlignment.Center
        drawRect = New RectangleF(x, y, iSegmentControl, Hoffset)
        ' The parent signature caption and its line in this section depend on bCanSignReReg1.
        If bCanSignReReg1 Then e.Graphics.DrawString("Υπογραφή Γονέα/Κηδεμόνα", drawFont, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width
        drawRect = New RectangleF(x, y, iSegmentControl, Hoffset)
        e.Graphics.DrawString("Ημερομηνία", drawFont, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width
        drawRect = New RectangleF(x, y, iSegmentControl, Hoffset)
        e.Graphics.DrawString("Υπογραφή υπεύθυνου εγγραφής", drawFont, drawBrushLine, drawRect, drawStringFormat)

        x = e.MarginBounds.Left
        y = y + drawRect.Height
        y = y + drawRect.Height
        drawRect = New RectangleF(x, y, iSegmentControl, Hoffset)

        If bCanSignReReg1 Then e.Graphics.DrawString("_____________________________", drawFont, drawBrushLine, drawRect, drawStringFormat)
        x = x + drawRect.Width
        drawRect = New RectangleF(x, y, iSegmentControl, Hoffset)
        ' The date prints blank when there is no registration, when reRegDate is null, or when its
        ' dd/MM/yyyy text equals 01/01/1900.
        e.Graphics.DrawString(If(Not IsNothing(dr2) AndAlso
   (Not IsDBNull(dr2.Item("reRegDate"))) AndAlso
   CDate(dr2.Item("reRegDate")).ToString("dd/MM/yyyy") <>
   "01/01/1900",
   CDate(dr2.Item("reRegDate")).ToString("ddd, dd MMM yyyy"),
   ""),
   drawFont, drawBrushLine,
   drawRect, drawStringFormat)

        x = x + drawRect.Width
        drawRect = New RectangleF(x, y, iSegmentControl, Hoffset)
        ' The registrant is printed only when a registration exists and reRegistrant is not null.
        e.Graphics.DrawString(If(IsNothing(dr2) = False AndAlso (Not IsDBNull(dr2.Item("reRegistrant"))), dr2.Item("reRegistrant"), ""), drawFont, drawBrushLine, drawRect, drawStringFormat)


        ' After the first and second blocks, a gray 5-unit bar with 5 units of space above and
        ' below separates them. With Hoffset 20, y grows by 20 + 5 + 5 + 5 = 35.
        If Not RecToPrint = 2 Then
            x = e.MarginBounds.Left
            y = y + drawRect.Height
            y = y + 5
            drawRect = New RectangleF(x, y, e.MarginBounds.Width, 5)
            e.Graphics.FillRectangle(Brushes.LightGray, drawRect.Left, drawRect.Top,
            drawRect.Width, drawRect.Height)

            y = y + drawRect.Height
            y = y + 5
        End If

        ' Releases the fonts and the string format created at the top of this method.
        DisposeAll(drawFontBig, drawFontTitle, drawFont, drawFontBold, drawFontStrike, drawStringFormat)


    End Sub
    ''' <summary>
    ''' Choosing ΝΑΙ enables both refugee fields; any other choice disables them and empties their
    ''' text, so stale values are not kept.
    ''' </summary>
    Private Sub CbFatherRefugee_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFatherRefugee.SelectedIndexChanged
        If cbFatherRefugee.Text = "ΝΑΙ" Then
            txtFatherRefugee_From.Enabled = True
            txtFatherRefugee_ID.Enabled = True
        Else
            txtFatherRefugee_From.Enabled = False
            txtFatherRefugee_From.Text = ""
            txtFatherRefugee_ID.Enabled = False
            txtFatherRefugee_ID.Text = ""

        End If
    End Sub
End Class
