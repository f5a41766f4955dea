' Draws one section of a student's registration form onto a print page, for the section number the
' caller passes (0, 1 or 2). PrintP2_New reads the student row, all of the student's registration
' rows ordered by SchoolYear, and flags from Settings, all through RunSqlAccessR. It picks the
' registration whose Class starts with the section's class letter. It then draws a registration
' block and a re-registration block under it, in black or gray depending on whether that
' registration is the latest one and has a reReceiptNo. The vertical position y is passed ByRef
' and advanced past every drawn row, so repeated calls stack the sections down the same page.
Partial Public Class frmRegistration_RegisterStudent
    Inherits Form

#Region "PRINTING"

    ''' <summary>
    ''' RecToPrint indexes the three-element ClassPerson arrays, so it must be 0, 1 or 2; only 0
    ''' draws the form title and student header. On return, y points just below this section's
    ''' bottom double line.
    ''' </summary>
    Private Sub PrintP2_New(RecToPrint As Integer, e As System.Drawing.Printing.PrintPageEventArgs, ByRef y As Integer)

        Dim rectF1 As RectangleF
        Dim a As Integer = e.MarginBounds.Left
        ' One StringFormat is shared by every DrawString call, and its Alignment and LineAlignment
        ' are switched many times below. Each draw therefore depends on the last setting made
        ' before it, so reordering steps changes the layout.
        Dim strFormat As New StringFormat(StringFormatFlags.LineLimit) With {.Trimming = StringTrimming.EllipsisCharacter,
                                                                             .LineAlignment = StringAlignment.Center}

        Dim FontGroupHead As New Font("Arial", 14, FontStyle.Bold)
        Dim FontGroupHead1 As New Font("Arial", 12, FontStyle.Bold)
        Dim FontNormal As New Font("Arial", 10, FontStyle.Regular)
        Dim FontBold As New Font("Arial", 10, FontStyle.Bold)

        Dim SQLstring As String = ""

        Dim BrushBlack As Brush = Brushes.Black
        ' Both "silver" brushes are the stock Gray brush, so any choice between them below gives
        ' the same colour.
        Dim BrushSilver As Brush = Brushes.Gray
        Dim BrushSilver1 As Brush = Brushes.Gray

        Dim PenBlack As Pen = Pens.Black
        Dim PenSilver As Pen = Pens.Gray

        Dim myBrush As Brush = BrushBlack
        Dim myPen As Pen = PenBlack

        ' _StudentID is a form field. Rows(0) is read without a row check, so a student row must
        ' exist before printing.
        SQLstring = "SELECT tblRegistration_StudentsID, AM, ID, LastName, FirstName FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        Dim tblStudents As DataTable = RunSqlAccessR(SQLstring, -10, 0)

        '------GET CLASS FOR PARTICULAR STUDENT-------------------------------------------------
        Dim tblClass As DataTable
        ' Defaults to True below; the Settings value replaces it only when a row exists and
        ' PrintAM is not null.
        Dim PrintAM As Boolean
        ' The student's AM links the student row to the registration rows.
        Dim Students_AM As String = tblStudents.Rows(0)("AM")
        Dim StudentRow As DataRow = tblStudents.Rows(0)

        SQLstring = "Select tblRegistration_RegistrationID" & vbNewLine &
              "      ,AM" & vbNewLine &
              "      ,Class" & vbNewLine &
              "      ,Segment" & vbNewLine &
              "      ,SchoolYear" & vbNewLine &
              "      ,RegistrationNumber" & vbNewLine &
              "      ,SchoolOfOrigin" & vbNewLine &
              "      ,Promoted" & vbNewLine &
              "      ,Katetaxthi" & vbNewLine &
              "      ,TransferSubjects" & vbNewLine &
              "      ,Comments" & vbNewLine &
              "      ,ReceiptNo" & vbNewLine &
              "      ,RegDate" & vbNewLine &
              "      ,Registrant" & vbNewLine &
              "      ,reSchoolYear" & vbNewLine &
              "      ,reSegment" & vbNewLine &
              "      ,reRegDate" & vbNewLine &
              "      ,reRegistrant" & vbNewLine &
              "      ,reReceiptNo" & vbNewLine &
              "      ,ExcursionReceiptNo" & vbNewLine &
              "      ,ExcursionreReceiptNo" & vbNewLine &
              "        ,[OMP]" & vbNewLine &
               "      ,[FinalGrade]" & vbNewLine &
                 "      ,[Stasimos]" & vbNewLine &
              "  From tblRegistration_Registration" & vbNewLine &
              "Where AM = " & Students_AM & " " & vbNewLine &
              "  order by SchoolYear"

        ' tblClass holds every registration for this student, sorted by SchoolYear ascending, so
        ' its last row is the latest registration.
        tblClass = RunSqlAccessR(SQLstring, -10, 0)

        '-------------------------------------------------------------------------------------

        '------GET THE SETTING FLAG ON WHETHER TO PRINT THE ADM NO-----------------------------
        Dim tblSettings As Object
        PrintAM = True

        SQLstring = "SELECT PrintRegSep, PrintAM FROM Settings"

        tblSettings = RunSqlAccessR(SQLstring, -10, 0)
        If tblSettings.Rows.Count > 0 Then
            If Not IsDBNull(tblSettings.Rows(0).Item("PrintAM")) Then
                PrintAM = tblSettings.Rows(0).Item("PrintAM")
            End If
        End If
        '-------------------------------------------------------------------------------------

        Dim ClassPerson As String() = New String() {"Α", "Β", "Γ"}
        Dim ClassPerson1 As String() = New String() {"A", "B", "Γ"}
        Dim ClassPerson2 As String() = New String() {"1", "2", "3"}
        Dim ClassPerson3 As String() = New String() {"Δ", "Ε", "ΣΤ"}

        '----------GET CLASS FIRST THEN DETERMINE IF LAST REGISTRATION-----------------
        Dim DR2 As DataRow = Nothing

        ' The prefixes are tried in array order, and later attempts run only while DRR is still
        ' empty. For example, RecToPrint=1 tries "Β%", then "B%", then "2%", then "Ε%", and DR2
        ' takes the first row Select returns for the first prefix that matches. DR2 stays Nothing
        ' when nothing matches, and each later draw then skips its value.
        If tblClass.Rows.Count > 0 Then
            Dim DRR() As DataRow
            DRR = tblClass.Select("Class Like '" & ClassPerson(RecToPrint) & "%'")
            If DRR.Length > 0 Then DR2 = DRR(0)
            If DRR.Length = 0 Then
                DRR = tblClass.Select("Class Like '" & ClassPerson1(RecToPrint) & "%'")
                If DRR.Length > 0 Then DR2 = DRR(0)
            End If
            If DRR.Length = 0 Then
                DRR = tblClass.Select("Class Like '" & ClassPerson2(RecToPrint) & "%'")
                If DRR.Length > 0 Then DR2 = DRR(0)
            End If
            If DRR.Length = 0 Then
                DRR = tblClass.Select("Class Like '" & ClassPerson3(RecToPrint) & "%'")
                If DRR.Length > 0 Then DR2 = DRR(0)
            End If
        End If
        '-----------------------------------------------------------------------------



        '----ΑΝ ΤΕΛΕΥΤΑΙΑ ΕΓΓΡΑΦΗ ΤΟΤΕ ΒΑΛΕ ΥΠΟΓΡΑΦΗ-----------------------------------------
        Dim DidNotRegister As Boolean = If(Not IsNothing(DR2) And tblClass.Rows.Count > 0, Equals(DR2, tblClass.Rows(tblClass.Rows.Count - 1)), False)

        ' The parent signature parts are printed only for the latest registration with an empty
        ' reReceiptNo. For any other section, the first block is drawn in gray.
        Dim printSignature As Boolean = (DidNotRegister And (Not IsNothing(DR2))) AndAlso (DR2("reReceiptNo").ToString = "")
        If Not printSignature Then
            myBrush = BrushSilver
            myPen = PenSilver
        End If
        '-------------------------------------------------------------------------------

        'SET UP
        rectF1 = New RectangleF(a, y, 300, 20)

        ' Section 0 draws the title, a 40-high box around two 20-high rows (name, then ID and AM),
        ' and the "first registration" heading. Sections 1 and 2 draw only their heading in the
        ' 300x20 rectangle set just above, at the incoming y.
        If RecToPrint = 0 Then
            strFormat.Alignment = StringAlignment.Center
            strFormat.LineAlignment = StringAlignment.Center
            rectF1 = New RectangleF(a, y, e.MarginBounds.Width, 20)
            e.Graphics.DrawString("Έντυπο Εγγραφής Μαθητών/τριων", FontGroupHead1, Brushes.Black, rectF1, strFormat)

            ' Adds a blank 20-pixel gap below the title before the box starts.
            y += rectF1.Height : y += rectF1.Height

            rectF1 = New RectangleF(a, y, e.MarginBounds.Width, 40)
            e.Graphics.DrawRectangle(Pens.Black, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)

            strFormat.Alignment = StringAlignment.Near
            strFormat.LineAlignment = StringAlignment.Center

            rectF1 = New RectangleF(a, y, 220, 20)
            e.Graphics.DrawString("Ονοματεπώνυμο Μαθητή/τριας:", FontNormal, Brushes.Black, rectF1, strFormat)
            a += rectF1.Width

            strFormat.Alignment = StringAlignment.Near
            strFormat.LineAlignment = StringAlignment.Center
            rectF1 = New RectangleF(a, y, e.MarginBounds.Width - 220, 20)
            e.Graphics.DrawString(StudentRow("LastName") & " " & StudentRow("FirstName"), FontBold, Brushes.Black, rectF1, strFormat)

            a = e.MarginBounds.Left
            y += rectF1.Height
            strFormat.Alignment = StringAlignment.Near
            strFormat.LineAlignment = StringAlignment.Center
            rectF1 = New RectangleF(a, y, 120, 20)
            e.Graphics.DrawString("Αρ. Ταυτότητας:", FontNormal, Brushes.Black, rectF1, strFormat)
            a += rectF1.Width

            strFormat.Alignment = StringAlignment.Near
            strFormat.LineAlignment = StringAlignment.Center
            ' The ID and AM pairs each take half the margin width, minus their label widths of 120
            ' and 100.
            rectF1 = New RectangleF(a, y, e.MarginBounds.Width / 2 - 120, 20)
            e.Graphics.DrawString(StudentRow("ID"), FontBold, Brushes.Black, rectF1, strFormat)
            a += rectF1.Width

            strFormat.Alignment = StringAlignment.Near
            strFormat.LineAlignment = StringAlignment.Center
            rectF1 = New RectangleF(a, y, 100, 20)
            e.Graphics.DrawString("Αρ. Μητρώου:", FontNormal, Brushes.Black, rectF1, strFormat)
            a += rectF1.Width

            strFormat.Alignment = StringAlignment.Near
            strFormat.LineAlignment = StringAlignment.Center
            rectF1 = New RectangleF(a, y, e.MarginBounds.Width / 2 - 100, 20)
            ' The AM value is left blank when the PrintAM setting is off; the label is still
            ' drawn.
            e.Graphics.DrawString(If(PrintAM = True, StudentRow("AM"), ""), FontBold, Brushes.Black, rectF1, strFormat)

            y += rectF1.Height

            a = e.MarginBounds.Left
            ' Adds a second 20-pixel step, so the heading sits one empty row below the boxed
            ' student details.
            y += rectF1.Height
            rectF1 = New RectangleF(a, y, 300, 20)
            e.Graphics.DrawString("Πρώτη Εγγραφή", FontGroupHead1, myBrush, rectF1, strFormat)
        ElseIf RecToPrint = 1 Then
            e.Graphics.DrawString("Δεύτερη Εγγραφή", FontGroupHead1, myBrush, rectF1, strFormat)
        ElseIf RecToPrint = 2 Then
            e.Graphics.DrawString("Τρίτη Εγγραφή", FontGroupHead1, myBrush, rectF1, strFormat)
        End If

        y += rectF1.Height

        '-------PRINT CLASS SEGMENT CLASS | SEGMENT | CLASS SCHOOLYEAR----------------------------------------
        Dim qrt As Integer = e.MarginBounds.Width / 4

        rectF1 = New RectangleF(a, y, 50, 17)
        e.Graphics.DrawString("ΤΑΞΗ: ", FontNormal, myBrush, rectF1, strFormat)
        a += rectF1.Width

        rectF1 = New RectangleF(a, y, qrt - 50, 17)
        If Not IsNothing(DR2) Then e.Graphics.DrawString(DR2("Class"), FontBold, myBrush, rectF1, strFormat)
        a += rectF1.Width

        rectF1 = New RectangleF(a, y, 55, 17)
        e.Graphics.DrawString("Τμήμα: ", FontNormal, myBrush, rectF1, strFormat)
        a += rectF1.Width

        rectF1 = New RectangleF(a, y, qrt - 55, 17)
        If Not IsNothing(DR2) Then e.Graphics.DrawString(DR2("Segment"), FontBold, myBrush, rectF1, strFormat)
        a += rectF1.Width

        ' The school year is right-aligned in the last 80 pixels of the margin. Its label fills
        ' the 100 pixels just left of it, also right-aligned, so the label ends where the value
        ' begins.
        strFormat.Alignment = StringAlignment.Far
        rectF1 = New RectangleF(e.MarginBounds.Width - 80 + e.MarginBounds.Left, y, 80, 17)
        If Not IsNothing(DR2) Then e.Graphics.DrawString(DR2("SchoolYear"), FontBold, myBrush, rectF1, strFormat)

        rectF1 = New RectangleF(e.MarginBounds.Width - 180 + e.MarginBounds.Left, y, 100, 17)
        e.Graphics.DrawString("Σχολικό Έτος: ", FontNormal, myBrush, rectF1, strFormat)

        '-------END PRINT CLASS SEGMENT CLASS | SEGMENT | CLASS SCHOOLYEAR----------------------------------------

        '--------SCHOOL OF ORIGIN -----------------------------------
        a = e.MarginBounds.Left
        y += rectF1.Height
        strFormat.Alignment = StringAlignment.Near
        rectF1 = New RectangleF(a, y, 140, 17)
        e.Graphics.DrawString("Σχολείο προέλευσης: ", FontNormal, myBrush, rectF1, strFormat)
        a += rectF1.Width
        ' The width runs from the current x to the right margin, since a is an absolute page
        ' coordinate.
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width - a + e.MarginBounds.Left, 17)
        If Not IsNothing(DR2) Then e.Graphics.DrawString(DR2("SchoolOfOrigin"), FontBold, myBrush, rectF1, strFormat)
        '-----------------------------------------------------------------

        'PRINT WHETHER STUDENT WAS PROMOTED OR RETAINED--------------------------------------------
        a = e.MarginBounds.Left
        y += rectF1.Height
        ' The checks run in order, so a later true flag replaces an earlier one. If Promoted and
        ' Stasimos are both true, the Stasimos text is printed. When no flag is set, an empty
        ' string is drawn.
        Dim PromotedString As String = ""
        If Not IsNothing(DR2) Then
            If DR2("Promoted") Then PromotedString = "Προήχθη"
            If DR2("Katetaxthi") Then PromotedString = "Κατετάχθη"
            If DR2("Stasimos") Then PromotedString = "Στάσιμος"
        End If
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width - a + e.MarginBounds.Left, 17)
        e.Graphics.DrawString(PromotedString, FontBold, myBrush, rectF1, strFormat)

        '-------------PRINT DOWN THE FINAL GRADE-------------------------------------------
        rectF1 = New RectangleF(e.MarginBounds.Width - 80 + e.MarginBounds.Left, y, 80, 17)
        ' A FinalGrade of 0 prints as blank. The value shares the row with the promotion text,
        ' placed in the right 80 pixels with its label just before it.
        If Not IsNothing(DR2) Then e.Graphics.DrawString(If(DR2("FinalGrade") = 0, "", DR2("FinalGrade")), FontBold, myBrush, rectF1, strFormat)

        rectF1 = New RectangleF(e.MarginBounds.Width - 200 + e.MarginBounds.Left, y, 120, 17)
        e.Graphics.DrawString("Βαθμός Έτους: ", FontNormal, myBrush, rectF1, strFormat)
        '--------------END OF PRINT FINAL GRADE -----------------------------------------------

        a = e.MarginBounds.Left
        y += rectF1.Height
        ' Top-aligning these rows keeps longer TransferSubjects and Comments text starting at the
        ' row's top edge.
        strFormat.LineAlignment = StringAlignment.Near
        rectF1 = New RectangleF(a, y, 240, 17)
        e.Graphics.DrawString("Αν μεταφέρει μαθήματα διευκρινίστε: ", FontNormal, myBrush, rectF1, strFormat)
        a += rectF1.Width
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width - 240, 17)
        If Not IsNothing(DR2) Then e.Graphics.DrawString(DR2("TransferSubjects"), FontBold, myBrush, rectF1, strFormat)

        a = e.MarginBounds.Left
        y += rectF1.Height
        strFormat.LineAlignment = StringAlignment.Near
        rectF1 = New RectangleF(a, y, 140, 17)
        e.Graphics.DrawString("Άλλες παρατηρήσεις: ", FontNormal, myBrush, rectF1, strFormat)
        a += rectF1.Width
        rectF1 = New RectangleF(a, y, 3 * e.MarginBounds.Width / 4 - a, 17)
        If Not IsNothing(DR2) Then e.Graphics.DrawString(DR2("Comments"), FontBold, myBrush, rectF1, strFormat)

        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Alignment = StringAlignment.Far
        a = e.MarginBounds.Left
        y += rectF1.Height
        qrt = 3 * e.MarginBounds.Width / 4
        rectF1 = New RectangleF(a, y, qrt, 17)

        a += rectF1.Width

        '-----PRINT REGISTRATION RECEIPT NO AND EXCURSION RECEIPT NO(Αρ. Απόδειξης) ----------------------------------------

        strFormat.Alignment = StringAlignment.Near

        ' The receipt row starts at the left margin on the same y. The 200-wide label is followed
        ' by ReceiptNo, then the optional excursion receipt pair.
        a = e.MarginBounds.Left
        rectF1 = New RectangleF(a, y, 200, 17)
        e.Graphics.DrawString("Αρ. Αποδ. Πληρωμής Φ 273Β: ", FontNormal, myBrush, rectF1, strFormat)

        Dim y_ As Integer = a - 40
        a += rectF1.Width
        rectF1 = New RectangleF(a, y, 100, 17)
        strFormat.Alignment = StringAlignment.Near
        If Not IsNothing(DR2) Then e.Graphics.DrawString(DR2("ReceiptNo"), FontBold, myBrush, rectF1, strFormat)
        a += rectF1.Width
        ' The ParentReceipt flag is read once here and counts as on only when it is non-null and
        ' True. It also controls the excursion receipt pair in the re-registration block below.
        SQLstring = "SELECT ParentReceipt FROM Settings"
        Dim tblSettings2 As DataTable = RunSqlAccessR(SQLstring, -10, 0)
        Dim bolParentReceipt As Boolean = False
        If tblSettings2.Rows.Count > 0 Then
            If Not IsDBNull(tblSettings2.Rows(0)("ParentReceipt")) Then
                If tblSettings2.Rows(0)("ParentReceipt") = True Then bolParentReceipt = True
            End If
        End If
        rectF1 = New RectangleF(a, y, 150, 17)
        If bolParentReceipt = True Then e.Graphics.DrawString("Αρ. Απόδειξης (ΕΚΔ.): ", FontNormal, myBrush, rectF1, strFormat)
        a += rectF1.Width
        rectF1 = New RectangleF(a, y, 100, 17)
        strFormat.Alignment = StringAlignment.Near
        ' In this single-line nested If, ExcursionReceiptNo is drawn only when a row was found and
        ' ParentReceipt is on. Its slot is reserved either way, because a was already advanced.
        If Not IsNothing(DR2) Then If bolParentReceipt = True Then e.Graphics.DrawString(DR2("ExcursionReceiptNo"), FontBold, myBrush, rectF1, strFormat)

        strFormat.Alignment = StringAlignment.Far
        '------------------END OF PRINT---------------------------------------------

        '------------PLACE PARENTS AND REGISTRANT SIGNATURE OF REGISTRATION---------------------------
        a = e.MarginBounds.Left
        y += rectF1.Height
        ' The signature area is split into three equal columns: parent on the left, an empty
        ' middle on the label row, and the registrant on the right.
        qrt = e.MarginBounds.Width / 3

        strFormat.Alignment = StringAlignment.Center

        rectF1 = New RectangleF(a, y, qrt, 17)
        ' printSignature is true only when DR2 exists and its reReceiptNo is empty, so the inner
        ' test repeats that condition and adds the DBNull case.
        If printSignature Then
            If IsDBNull(DR2("reReceiptNo")) OrElse DR2("reReceiptNo") = "" Then e.Graphics.DrawString("Υπογραφή Γονέα/Κηδεμόνα", FontNormal, myBrush, rectF1, strFormat)
        End If

        a += rectF1.Width

        rectF1 = New RectangleF(a, y, qrt, 17)
        a += rectF1.Width

        rectF1 = New RectangleF(a, y, qrt, 17)
        e.Graphics.DrawString("Υπογραφή υπεύθυνου εγγραφής", FontNormal, myBrush, rectF1, strFormat)

        'END OF MODIFICATION 17/08/2018 (PUT PARENTHESIS)

        'SUBMIT DATE
        a = e.MarginBounds.Left
        y += rectF1.Height
        qrt = e.MarginBounds.Width / 3

        strFormat.Alignment = StringAlignment.Center
        ' Bottom-aligning within 50-high cells puts the underlines and date at the bottom of the
        ' row, leaving blank space above for handwritten signatures.
        strFormat.LineAlignment = StringAlignment.Far

        rectF1 = New RectangleF(a, y, qrt, 50)
        If printSignature Then
            If IsDBNull(DR2("reReceiptNo")) OrElse DR2("reReceiptNo") = "" Then
                e.Graphics.DrawString("_____________________________", FontBold, myBrush, rectF1, strFormat)
            End If
        End If

        a += rectF1.Width

        rectF1 = New RectangleF(a, y, qrt, 50)
        ' The registration date is formatted with weekday, day, month name and year under the
        ' current culture.
        If Not IsNothing(DR2) Then e.Graphics.DrawString("Ημερ.: " & CDate(DR2("RegDate")).ToString("ddd, dd MMM yyyy"), FontNormal, myBrush, rectF1, strFormat)
        a += rectF1.Width

        ' The right underline uses a 30-high cell, and the registrant name below uses a 50-high
        ' one. Both are bottom-aligned, so the name prints about 20 pixels below the underline.
        rectF1 = New RectangleF(a, y, qrt, 30)
        If printSignature Then
            e.Graphics.DrawString("_____________________________", FontBold, myBrush, rectF1, strFormat)
        End If

        rectF1 = New RectangleF(a, y, qrt, 50)
        If Not IsNothing(DR2) Then e.Graphics.DrawString(DR2("Registrant"), FontBold, myBrush, rectF1, strFormat)

        strFormat.Alignment = StringAlignment.Near
        strFormat.LineAlignment = StringAlignment.Center

        'END OF PLACE PARENTS AND REGISTRANT SIGNATURE OF REGISTRATION---------------------------

        'ADDED ON 14/06/2023 TO HAVE A LINE
        a = e.MarginBounds.Left
        ' Draws a 1-pixel rule with a 5-pixel gap above and below, in myPen. That is gray when
        ' printSignature is false.
        y += rectF1.Height
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width, 5)
        y += rectF1.Height
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width, 1)
        e.Graphics.DrawRectangle(myPen, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
        y += rectF1.Height
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width, 5)
        y += rectF1.Height
        'END OF ADDITION 14/06/2023

        Dim DidRegister As Boolean = (DidNotRegister And (Not IsNothing(DR2))) AndAlso (DR2("reReceiptNo").ToString <> "")

        ' With a row found, the pen becomes black and the brush black only when DidRegister is
        ' true; otherwise both branches give gray. Without a row, the brush and pen keep their
        ' values from the first block, which are gray.
        If Not IsNothing(DR2) Then
            myBrush = BrushBlack
            myPen = PenBlack
            If DidRegister = False Then
                myBrush = BrushSilver
                If printSignature = True Then myBrush = BrushSilver1
            End If
        End If

        rectF1 = New RectangleF(a, y, 375, 17)
        e.Graphics.DrawString("Επανεγγραφή Στάσιμου (του ιδίου σχολείου) " & "Σχολικό έτος: ", FontNormal, myBrush, rectF1, strFormat)
        a += rectF1.Width
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width - a + e.MarginBounds.Left, 17)
        ' reSchoolYear fills the rest of the row after the 375-wide label and is skipped when
        ' null.
        If Not IsNothing(DR2) Then If Not IsDBNull(DR2("reSchoolYear")) Then e.Graphics.DrawString(DR2("reSchoolYear"), FontBold, myBrush, rectF1, strFormat)

        strFormat.Alignment = StringAlignment.Far
        a = e.MarginBounds.Left
        qrt = 3 * e.MarginBounds.Width / 4
        ' The 3/4-width rectangle only sets the x where the receipt label starts. The label is
        ' right-aligned in 110 pixels, and reReceiptNo fills the rest up to the right margin.
        rectF1 = New RectangleF(a, y, qrt, 17)

        a += rectF1.Width
        rectF1 = New RectangleF(a, y, 110, 17)
        e.Graphics.DrawString("Αρ. Απόδειξης: ", FontNormal, myBrush, rectF1, strFormat)

        a += rectF1.Width
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width - a + e.MarginBounds.Left, 17)

        'START OF MODIFICATION 17/08/2018 (PUT PARENTHESIS) THIS IS THE REACTIVATION

        strFormat.Alignment = StringAlignment.Near
        ' ToString turns a DBNull reReceiptNo into empty text instead of failing.
        If Not IsNothing(DR2) Then e.Graphics.DrawString(DR2("reReceiptNo").ToString, FontBold, myBrush, rectF1, strFormat)

        strFormat.Alignment = StringAlignment.Far
        y += rectF1.Height
        a = e.MarginBounds.Left
        qrt = 3 * e.MarginBounds.Width / 4
        rectF1 = New RectangleF(a, y, qrt, 17)
        a += rectF1.Width
        rectF1 = New RectangleF(a - 40, y, 150, 17)
        If bolParentReceipt = True Then e.Graphics.DrawString("Αρ. Απόδειξης (ΕΚΔ.): ", FontNormal, myBrush, rectF1, strFormat)

        a += rectF1.Width - 40
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width - a + e.MarginBounds.Left, 17)

        strFormat.Alignment = StringAlignment.Near
        If Not IsNothing(DR2) Then If bolParentReceipt = True Then e.Graphics.DrawString(DR2("ExcursionreReceiptNo").ToString, FontBold, myBrush, rectF1, strFormat)

        strFormat.Alignment = StringAlignment.Far


        ' The reSegment pair is drawn at the left margin on the same y as the excursion re-receipt
        ' pair, so both share one row.
        a = e.MarginBounds.Left

        strFormat.Alignment = StringAlignment.Near
        rectF1 = New RectangleF(a, y, 55, 17)
        e.Graphics.DrawString("Τμήμα: ", FontNormal, myBrush, rectF1, strFormat)
        a += rectF1.Width

        rectF1 = New RectangleF(a, y, e.MarginBounds.Width - a + e.MarginBounds.Left, 17)
        If Not IsNothing(DR2) Then If Not IsDBNull(DR2("reSegment")) Then e.Graphics.DrawString(DR2("reSegment"), FontBold, myBrush, rectF1, strFormat)

        'END OF MODIFICATION 17/08/2018


        a = e.MarginBounds.Left
        y += rectF1.Height
        qrt = e.MarginBounds.Width / 3

        strFormat.Alignment = StringAlignment.Center

        rectF1 = New RectangleF(a, y, qrt, 17)
        ' In this block the parent signature and its underline depend on DidRegister, unlike the
        ' first block, which uses printSignature.
        If DidRegister = True Then e.Graphics.DrawString("Υπογραφή Γονέα/Κηδεμόνα", FontNormal, myBrush, rectF1, strFormat)

        a += rectF1.Width

        rectF1 = New RectangleF(a, y, qrt, 17)
        a += rectF1.Width
        rectF1 = New RectangleF(a, y, qrt, 17)
        e.Graphics.DrawString("Υπογραφή υπεύθυνου εγγραφής", FontNormal, myBrush, rectF1, strFormat)

        'SUBMIT DATE
        a = e.MarginBounds.Left
        y += rectF1.Height
        qrt = e.MarginBounds.Width / 3

        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Far

        rectF1 = New RectangleF(a, y, qrt, 50)
        If DidRegister = True Then e.Graphics.DrawString("_____________________________", FontBold, myBrush, rectF1, strFormat)
        a += rectF1.Width

        rectF1 = New RectangleF(a, y, qrt, 50)
        ' The Else pairs with the inner If. So with a row, a null reRegDate or a date of
        ' 1900/01/01 prints only "Ημερ.: ", and with no row nothing is drawn. AndAlso keeps CDate
        ' from running on DBNull.
        If Not IsNothing(DR2) Then If Not IsDBNull(DR2("reRegDate")) AndAlso CDate(DR2("reRegDate")).ToString("yyyy/MM/dd") <> "1900/01/01" Then e.Graphics.DrawString("Ημερ.: " & CDate(DR2("reRegDate")).ToString("ddd, dd MMM yyyy"), FontNormal, myBrush, rectF1, strFormat) Else e.Graphics.DrawString("Ημερ.: ", FontNormal, myBrush, rectF1, strFormat)

        a += rectF1.Width
        rectF1 = New RectangleF(a, y, qrt, 30)
        ' The registrant underline in the re-registration block is always drawn, with no
        ' condition.
        e.Graphics.DrawString("_____________________________", FontBold, myBrush, rectF1, strFormat)

        rectF1 = New RectangleF(a, y, qrt, 50)
        If Not IsNothing(DR2) Then If Not IsDBNull(DR2("reRegistrant")) Then e.Graphics.DrawString(DR2("reRegistrant"), FontBold, myBrush, rectF1, strFormat)

        strFormat.Alignment = StringAlignment.Near
        strFormat.LineAlignment = StringAlignment.Center


        '-------BOTTOM LINE--------------------------------------------------------
        a = e.MarginBounds.Left
        y += rectF1.Height
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width, 5)
        y += rectF1.Height
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width, 1)
        e.Graphics.DrawRectangle(myPen, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
        y += rectF1.Height
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width, 3)
        y += rectF1.Height
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width, 1)
        e.Graphics.DrawRectangle(myPen, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
        y += rectF1.Height
        rectF1 = New RectangleF(a, y, e.MarginBounds.Width, 5)
        y += rectF1.Height
        '----------------------------------------------------------------------------------

        DisposeAll(strFormat, FontGroupHead, FontGroupHead1, FontNormal, FontBold)

    End Sub

#End Region

End Class
