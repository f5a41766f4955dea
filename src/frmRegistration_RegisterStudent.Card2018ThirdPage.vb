' Draws the third page of a student's registration card onto one print page: the guardian block,
' emergency contacts, health, benefits and special-education questions, a data-protection note
' and, if needed, the parents' signature lines. Data flows from the student row found by
' _StudentID to its AM value, which then selects the other-info, registration and custom-field
' rows. Layout is driven by a running cursor (myLeft, myTop) that each cell or text call advances.
' Each section must be drawn in this order, because every row's top depends on the heights drawn
' before it. The page ends by moving PageNo on and asking the print system for another page.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form


#Region "Student's Card"



    ''' <summary>
    ''' Called with the PrintPage arguments for the current page and draws everything through
    ''' e.Graphics. The student row must exist: DT0.Rows(0) is read without a row check, so a
    ''' missing student raises an exception before anything is drawn.
    ''' </summary>
    Private Sub PrintCard2018_Page3(e As PrintPageEventArgs)
        Dim Sql As String
        Dim DT3 As DataTable
        ' Cursor start; myLeft and myTop are reset to the margin corner again before the first
        ' box, and myLeft returns to MarginBounds.Left at the start of almost every row below.
        Dim myLeft As Single = e.MarginBounds.Left
        Dim PrintNormalFontSize As Integer = 12
        Dim PrimFont As String = "Arial"
        Dim PrintNormalFontStyle As FontStyle = FontStyle.Regular
        Dim PrintBoldFontStyle As FontStyle = FontStyle.Bold
        Dim PrintUnderlineFontStyle As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim myTop As Single = e.MarginBounds.Top
        Dim myStartOb As Integer = 0
        Dim myRectF As RectangleF
        Dim RowsLength As Single = 0.0F
        ' Fonts and the StringFormat are GDI objects created per page, and all of them are handed
        ' to DisposeAll on both ways out of the method (the early exit and the normal end).
        Dim MyBoldFont As New Font(PrimFont, PrintNormalFontSize, PrintBoldFontStyle)

        Dim MyFont_Reg_29 As New Font("Arial", 18, FontStyle.Regular)
        Dim MyFont_Bold_29 As New Font("Arial", 18, FontStyle.Bold)
        Dim MyFont_Bold_18 As New Font("Arial", 16, FontStyle.Bold)
        Dim MyFont_Bold_14 As New Font("Arial", 14, FontStyle.Bold)
        Dim MyFont_Reg_14 As New Font("Arial", 14, FontStyle.Regular)
        Dim MyFont_Bold_12 As New Font("Arial", 12, FontStyle.Bold)
        Dim MyFont_Reg_10 As New Font("Arial", 10, FontStyle.Regular)
        Dim MyFont_Bold_10 As New Font("Arial", 10, FontStyle.Bold)
        Dim MyFont_Reg_11 As New Font("Arial", 11, FontStyle.Regular)
        Dim MyFont_Bold_11 As New Font("Arial", 11, FontStyle.Bold)
        Dim MyFont_Bold_10_Italic As New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)
        Dim MyFont_Bold_8 As New Font("Arial", 8, FontStyle.Bold)

        Dim MyTitleFont As New Font(PrimFont, PrintNormalFontSize + 10, PrintUnderlineFontStyle)
        Dim MyHeaderFont As New Font(PrimFont, PrintNormalFontSize, PrintUnderlineFontStyle)
        Dim MyNormalFont As New Font(PrimFont, PrintNormalFontSize, PrintNormalFontStyle)
        Dim MyNormalFont_Small As New Font(PrimFont, PrintNormalFontSize - 3, PrintNormalFontStyle)
        Dim myBrush As Brush = Brushes.Black
        Dim LineNo As Integer = 1
        ' LineLimit shows only whole lines and EllipsisCharacter cuts overflowing text with "…".
        ' So long answers that do not fit a fixed-height cell are cut short instead of spilling
        ' into the next row.
        Dim mySF As New StringFormat(StringFormatFlags.LineLimit) With {.Trimming = StringTrimming.EllipsisCharacter, .LineAlignment = StringAlignment.Center}

        ' The student row supplies AM, the key that links the two registration tables queried
        ' next.
        Sql = "SELECT * FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        Dim DT0 As DataTable = RunSqlAccessR(Sql)
        Dim AM As String = DT0.Rows(0).Item("AM")
        ' Single quotes in AM are doubled so they stay inside the SQL string literal instead of
        ' ending it. DT1 may hold several rows; the question sections below use only the first row
        ' that matches each filter.
        Sql = "SELECT * FROM tblRegistration_OtherInfo WHERE AM='" & Replace(AM, "'", "''") & "'"
        Dim DT1 As DataTable = RunSqlAccessR(Sql)
        Sql = "SELECT * FROM tblRegistration_Registration WHERE AM='" & Replace(AM, "'", "''") & "'"
        Dim DT2 As DataTable = RunSqlAccessR(Sql)

        ' Defaults apply when Settings has no row or a column is DBNull: PrintRegSep stays False
        ' and PrintAM stays True.
        Dim PrintRegSep As Boolean = False
        Dim PrintAM As Boolean = True
        Sql = "SELECT PrintRegSep, PrintAM FROM Settings"
        ' Declared as Object, so the Rows and Item accesses below are late-bound. PrintAM is
        ' converted from the stored value at run time.
        Dim dt As Object = RunSqlAccessR(Sql)
        If dt.Rows.Count > 0 Then
            If Not IsDBNull(dt.Rows(0).Item("PrintRegSep")) Then
                ' Only a true, non-null stored value switches PrintRegSep on; a false value leaves
                ' the default.
                If dt.Rows(0).Item("PrintRegSep") Then
                    PrintRegSep = True
                End If
            End If
            If dt.Rows.Count > 0 Then
                If Not IsDBNull(dt.Rows(0).Item("PrintAM")) Then
                    PrintAM = dt.Rows(0).Item("PrintAM")
                End If
            End If
        End If

        '---------------------------------------------------
        Dim BoxWidth As Integer = e.MarginBounds.Width \ 48

        '-----Get school name
        Sql = "SELECT SchoolName FROM Settings"
        ' If Settings has no row at all, the user is told to set the school name and year, the
        ' drawing objects are released, and the method returns. HasMorePages stays at its default,
        ' so no further page is requested.
        DT3 = RunSqlAccessR(Sql)
        If (DT3.Rows.Count = 0) Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(MyBoldFont, MyFont_Reg_29, MyFont_Bold_29, MyFont_Bold_18, MyFont_Bold_14, MyFont_Reg_14, MyFont_Bold_12, MyFont_Reg_10, MyFont_Bold_10, MyFont_Reg_11, MyFont_Bold_11, MyFont_Bold_10_Italic, MyFont_Bold_8, MyTitleFont, MyHeaderFont, MyNormalFont, MyNormalFont_Small, mySF)
            Exit Sub
        End If

        Dim FildWidth As Integer = 0
        Dim TextHeight As Integer = 0
        Dim ft As String = ""
        Dim Rows() As Integer = {138, 179}
        Dim Offset As Integer = 0

        mySF.LineAlignment = StringAlignment.Center
        mySF.Alignment = StringAlignment.Near

        '----------

        myTop = e.MarginBounds.Top
        myLeft = e.MarginBounds.Left

        ' Four of the 48 units, rounded by CInt. At a width of 650, 4 * 650 / 48 = 54.17 becomes
        ' 54. This is the narrow label column for the guardian block.
        Dim BoxWidth_1_7 As Integer = CInt(4 * e.MarginBounds.Width / 48)

        ' Outer 110-high frame for the guardian block; the label cell and the text lines that
        ' follow are placed inside it.
        myRectF = New RectangleF(myLeft, myTop, e.MarginBounds.Width, 110)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)

        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Center

        myRectF = New RectangleF(myLeft, myTop, BoxWidth_1_7, 110)
        e.Graphics.DrawString("Γ4.", MyFont_Bold_10, Brushes.Black, myRectF, mySF)


        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)


        myLeft += myRectF.Width

        ' Remembers the left edge of the text column to the right of the label, so each guardian
        ' line below restarts there.
        Dim myL_Righ As Integer = myLeft
        ' The width runs from the current cursor to the right margin. With Left 100, Width 650 and
        ' myLeft 154: 650 - 154 + 100 = 596.
        myRectF = New RectangleF(myLeft, myTop, e.MarginBounds.Width - myLeft + e.MarginBounds.Left, 20)
        e.Graphics.DrawString("Στην περίπτωση που ο κηδεμόνας είναι άλλος από τους γονείς, παρακαλώ συμπληρώστε:", MyFont_Bold_10, Brushes.Black, myRectF, mySF)
        myTop += myRectF.Height

        ft = "Ονοματεπώνυμο: "
        ' After each label call the code advances myLeft by FildWidth, so the value beside the
        ' label starts where the label ended. myTop then moves down by TextHeight, both as left by
        ' the call.
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Bold_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)
        myLeft += FildWidth

        ft = (DT0.Rows(0).Item("GuardianName") & " " & DT0.Rows(0).Item("GuardianLastName"))
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Reg_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)
        myTop += TextHeight

        myLeft = myL_Righ
        ft = "Ιδιότητα (π.χ. Κοινωνικός Λειτουργός, Ανάδοχος γονιός κ.λπ.): "
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Bold_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)
        myLeft += FildWidth

        ' ToString turns a DBNull guardian field into an empty string, so missing data prints
        ' nothing beside its label.
        ft = DT0.Rows(0).Item("GuardianProperty").ToString
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Reg_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)
        myTop += TextHeight

        myLeft = myL_Righ
        ft = "Τηλέφωνο επικοινωνίας: "
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Bold_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)
        myLeft += FildWidth

        ft = DT0.Rows(0).Item("GuardianPhoneNumber").ToString
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Reg_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)
        myTop += TextHeight

        myLeft = myL_Righ
        ' Extra 10-pixel gap before the attachment note, keeping it apart from the phone line.
        myTop += 10
        ft = "(Να επισυναφθεί έγγραφο ανάθεσης)"
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Bold_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)
        myTop += TextHeight


        '================
        myLeft = e.MarginBounds.Left
        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Center

        ft = "Δ."
        ' The first pass draws the section heading, and its TextHeight is then used as the height
        ' of the gray band. The heading is drawn again after the fill, because the fill would
        ' otherwise paint over the text.
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Bold_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)
        myLeft += FildWidth


        ft = "Δώστε τα στοιχεία ατόμου/ατόμων για άμεση επικοινωνία, σε περίπτωση που παραστεί έκτακτη ανάγκη και δεν είναι εφικτή η επικοινωνία με κανέναν από τους γονείς/κηδεμόνες. "
        ' Unlike the single-line calls, which pass 1 and -1, this passes 2 and the width left up
        ' to the right margin.
        WriteText2p(e, ft, FildWidth, TextHeight, 2, MyFont_Bold_10, CInt(myLeft), CInt(myTop), mySF, myBrush, CInt(e.MarginBounds.Width - myLeft + e.MarginBounds.Left), 20)
        myLeft = e.MarginBounds.Left


        ' The band height comes from the TextHeight of the previous call, so the band matches the
        ' height of the heading text.
        myRectF = New RectangleF(myLeft, myTop, e.MarginBounds.Width, TextHeight)
        e.Graphics.FillRectangle(Brushes.LightGray, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)

        ft = "Δ."
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Bold_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)
        myLeft += FildWidth

        ft = "Δώστε τα στοιχεία ατόμου/ατόμων για άμεση επικοινωνία, σε περίπτωση που παραστεί έκτακτη ανάγκη και δεν είναι εφικτή η επικοινωνία με κανέναν από τους γονείς/κηδεμόνες. "
        WriteText2p(e, ft, FildWidth, TextHeight, 2, MyFont_Bold_10, CInt(myLeft), CInt(myTop), mySF, myBrush, CInt(e.MarginBounds.Width - myLeft + e.MarginBounds.Left), 20)

        ' Moves below the heading, using the height from the second draw.
        myTop += TextHeight


        ' Contact table columns in 48ths of the width. Assigning a Double to an Integer rounds it:
        ' at 650, 19 * 650 / 48 = 257.29 becomes 257 and 11 * 650 / 48 = 148.96 becomes 149. The
        ' last column takes the remainder, 244, so the three add up to the full width.
        Dim myW1 As Integer = 19 * e.MarginBounds.Width / 48
        Dim myW2 As Integer = 11 * e.MarginBounds.Width / 48
        Dim myW3 As Integer = e.MarginBounds.Width - myW1 - myW2

        myLeft = e.MarginBounds.Left
        mySF.Alignment = StringAlignment.Center
        mySF.LineAlignment = StringAlignment.Center

        myRectF = New RectangleF(myLeft, myTop, myW1, 20)
        e.Graphics.DrawString("Όνομα", MyFont_Bold_10, Brushes.Black, myRectF, mySF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, myW2, 20)
        e.Graphics.DrawString("Τηλέφωνο", MyFont_Bold_10, Brushes.Black, myRectF, mySF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, myW3, 20)
        e.Graphics.DrawString("Σχέση/συγγένεια με μαθητή/τρια", MyFont_Bold_10, Brushes.Black, myRectF, mySF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)

        Dim No As Integer = 1

        ' Rows whose ContactPerson is an empty string are skipped. Each remaining row becomes one
        ' numbered table row, in DataTable order.
        Dim rows1() As Data.DataRow = DT1.Select("ContactPerson<>''")
        For Each r As DataRow In rows1
            myLeft = e.MarginBounds.Left
            ' myRectF still holds the last cell drawn (20 high), so each new row starts right
            ' below the previous one.
            myTop += myRectF.Height
            mySF.Alignment = StringAlignment.Near
            mySF.LineAlignment = StringAlignment.Center
            myRectF = New RectangleF(myLeft, myTop, myW1, 20)
            e.Graphics.DrawString(No & "." & r("ContactPerson"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)
            e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            myLeft += myRectF.Width
            mySF.Alignment = StringAlignment.Center

            myRectF = New RectangleF(myLeft, myTop, myW2, 20)
            e.Graphics.DrawString(r("ContactNumber").ToString, MyFont_Reg_10, Brushes.Black, myRectF, mySF)
            e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            myLeft += myRectF.Width

            mySF.Alignment = StringAlignment.Near
            myRectF = New RectangleF(myLeft, myTop, myW3, 20)
            e.Graphics.DrawString(r("ContactRelationship").ToString, MyFont_Reg_10, Brushes.Black, myRectF, mySF)
            e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)

            No += 1
        Next

        ' Pads the table to at least two numbered rows. With no contacts, No is 1 and rows 1 and 2
        ' are drawn empty. With one contact, only row 2 is drawn. With two or more, No is 3 and
        ' the loop does not run.
        For j As Integer = No To 2
            myLeft = e.MarginBounds.Left
            myTop += myRectF.Height
            mySF.Alignment = StringAlignment.Near
            mySF.LineAlignment = StringAlignment.Center
            myRectF = New RectangleF(myLeft, myTop, myW1, 20)
            e.Graphics.DrawString(No & "." & "", MyFont_Reg_10, Brushes.Black, myRectF, mySF)
            e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            myLeft += myRectF.Width

            mySF.Alignment = StringAlignment.Center

            myRectF = New RectangleF(myLeft, myTop, myW2, 20)
            e.Graphics.DrawString("", MyFont_Reg_10, Brushes.Black, myRectF, mySF)
            e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            myLeft += myRectF.Width

            mySF.Alignment = StringAlignment.Near
            myRectF = New RectangleF(myLeft, myTop, myW3, 20)
            e.Graphics.DrawString("", MyFont_Reg_10, Brushes.Black, myRectF, mySF)

            e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)

            No += 1
        Next

        myLeft = e.MarginBounds.Left
        ' myRectF is the last 20-high contact cell, so the questions header starts directly below
        ' the table.
        myTop += myRectF.Height

        ' Yes and No columns each take 6 of the 48 units; the question column gets the rest. At a
        ' width of 650 that is 81, 81 and 488.
        Dim BoxWidthYes As Integer = 6 * e.MarginBounds.Width / 48
        Dim BoxWidthNo As Integer = 6 * e.MarginBounds.Width / 48
        Dim BoxWidthQue As Integer = e.MarginBounds.Width - BoxWidthYes - BoxWidthNo

        myRectF = New RectangleF(myLeft, myTop, e.MarginBounds.Width, 44)
        e.Graphics.FillRectangle(Brushes.LightGray, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)

        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 44)
        e.Graphics.DrawString("E. Γενικές Ερωτήσεις (Σημειώστε ν όπου ισχύει):", MyFont_Bold_10, Brushes.Black, myRectF, mySF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        myLeft += myRectF.Width

        mySF.Alignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthYes, 44)
        e.Graphics.DrawString("ΝΑΙ", MyFont_Bold_10, Brushes.Black, myRectF, mySF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthNo, 44)
        e.Graphics.DrawString("ΟΧΙ", MyFont_Bold_10, Brushes.Black, myRectF, mySF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)

        myLeft = e.MarginBounds.Left
        myTop += myRectF.Height

        ' Frames section 1 as three full-height columns before its rows are written. The rows
        ' inside add up to TextHeight + 66 + 44 + 22 + 44 + 44 + 44, which is 284 when the heading
        ' is 20 high.
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 284)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthYes, 284)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthNo, 284)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)

        myLeft = e.MarginBounds.Left
        ft = "1. Θέματα Υγείας"
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Bold_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)
        myTop += TextHeight

        myLeft = e.MarginBounds.Left
        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 66)
        e.Graphics.DrawString("Α. Αντιμετωπίζει ο/η μαθητής/τρια κάποιο πρόβλημα υγείας (εγχειρήσεις, αλλεργίες, λήψη φαρμάκων, σοβαρές/χρόνιες ασθένειες ή οποιαδήποτε μορφή αναπηρίας);", MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        ' Any DT1 row with a non-empty StudentHealthProblems counts as yes. Only the first
        ' matching row's text is printed under the question.
        rows1 = DT1.Select("StudentHealthProblems<>''")

        myLeft += myRectF.Width
        mySF.Alignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthYes, 66)
        ' Yes and No are exclusive: a ticked box goes in whichever column matches the count, and
        ' an empty box goes in the other.
        e.Graphics.DrawString(If(rows1.Count > 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthNo, 66)
        e.Graphics.DrawString(If(rows1.Count = 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft = e.MarginBounds.Left
        ' The row advances by 66, the height of the Yes/No cells, not the question text.
        myTop += myRectF.Height
        mySF.Alignment = StringAlignment.Near
        ' Far from the cell tops, so multi-line answers start at the top of their 44-high area.
        mySF.LineAlignment = StringAlignment.Near
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 44)
        ' rows1(0) is read only when at least one row matched, so an empty result adds nothing
        ' after the prompt.
        e.Graphics.DrawString("Αν ναι, παρακαλούμε διευκρινίστε:" & If(rows1.Count > 0, rows1(0)("StudentHealthProblems"), ""), MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft = e.MarginBounds.Left
        myTop += myRectF.Height
        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 22)
        e.Graphics.DrawString("Β. Περαιτέρω ενέργειες που πρέπει να γίνουν σε περίπτωση προβλήματος:", MyFont_Reg_10, Brushes.Black, myRectF, mySF)
        myLeft += myRectF.Width

        mySF.Alignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthYes, 22)
        ' The answer printed beneath comes from the first row with a non-empty
        ' StudentHealthProblems_Contact.
        rows1 = DT1.Select("StudentHealthProblems_Contact<>''")

        myLeft += myRectF.Width
        myRectF = New RectangleF(myLeft, myTop, BoxWidthNo, 22)

        myLeft = e.MarginBounds.Left
        ' myRectF is the 22-high No cell here, so the answer area starts one question row lower.
        myTop += myRectF.Height
        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Near
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 44)
        e.Graphics.DrawString(If(rows1.Count > 0, rows1(0)("StudentHealthProblems_Contact"), ""), MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft = e.MarginBounds.Left
        myTop += myRectF.Height
        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 44)
        e.Graphics.DrawString("Γ. Ο/Η μαθητής/τρια παρακολουθείται από  άλλες υποστηρικτικές υπηρεσίες για θέματα υγείας (συμπεριλαμβανομένης και ψυχικής); Αν ναι, να αναφέρετε από ποιες:", MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft += myRectF.Width
        mySF.Alignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthYes, 44)
        ' Psycho drives both the Yes/No ticks and the text printed under the question, taken from
        ' the first non-empty row.
        rows1 = DT1.Select("Psycho<>''")
        e.Graphics.DrawString(If(rows1.Count > 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthNo, 44)
        e.Graphics.DrawString(If(rows1.Count = 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft = e.MarginBounds.Left
        myTop += myRectF.Height
        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Near
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 44)
        e.Graphics.DrawString(If(rows1.Count > 0, rows1(0)("Psycho"), ""), MyFont_Reg_10, Brushes.Black, myRectF, mySF)
        myTop += myRectF.Height


        '------------------------------------
        myLeft = e.MarginBounds.Left
        ft = "2. Βοηθήματα"
        ' The heading is drawn at the top of the section frame. myTop is moved only after the
        ' frame is drawn, so the frame starts at the heading.
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Bold_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)

        ' Section 2 frame, 196 high: TextHeight + 66 + 44 + 44 + 22, which comes to 196 with a
        ' 20-high heading.
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 196)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthYes, 196)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthNo, 196)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)

        rows1 = DT1.Select("PublicHelp_Any<>''")

        myTop += TextHeight

        myLeft = e.MarginBounds.Left
        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 44)
        ' The first non-empty PublicHelp_Any answer is appended to the question text itself,
        ' inside a 44-high cell. Long text is cut by the ellipsis trimming.
        e.Graphics.DrawString("Α. Η οικογένεια είναι λήπτης επιδόματος/επιδομάτων από Κρατικές Υπηρεσίες; Αν ναι, κατονομάστε το είδος του επιδόματος(π.χ. επίδομα τέκνου, αναπηρίας κτλ.)" & If(rows1.Count > 0, rows1(0)("PublicHelp_Any"), ""), MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft += myRectF.Width
        mySF.Alignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthYes, 66)
        e.Graphics.DrawString(If(rows1.Count > 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthNo, 66)
        e.Graphics.DrawString(If(rows1.Count = 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        ' Advances by 66, the Yes/No cell height, leaving 22 pixels of space below the 44-high
        ' question text.
        myTop += myRectF.Height

        myLeft = e.MarginBounds.Left
        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 44)
        e.Graphics.DrawString("Β. Η οικογένεια είναι λήπτης  του Ελάχιστου Εγγυημένου Εισοδήματος;", MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft += myRectF.Width
        mySF.Alignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthYes, 44)
        ' Yes is ticked only when some row holds exactly ΝΑΙ. Any other value, including an empty
        ' one, ticks No.
        rows1 = DT1.Select("PublicHelp_EEE='ΝΑΙ'")
        e.Graphics.DrawString(If(rows1.Count > 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft += myRectF.Width
        myRectF = New RectangleF(myLeft, myTop, BoxWidthNo, 44)
        e.Graphics.DrawString(If(rows1.Count = 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft = e.MarginBounds.Left
        myTop += myRectF.Height

        '---
        myLeft = e.MarginBounds.Left
        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 44)
        e.Graphics.DrawString("Γ. Η οικογένεια είναι λήπτης Δημοσίου Βοηθήματος από τις Υπηρεσίες Κοινωνικής Ευημερίας;", MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft += myRectF.Width
        mySF.Alignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthYes, 44)
        ' Same exact-match rule as the benefit question above, applied to Help_SocialServices.
        rows1 = DT1.Select("Help_SocialServices='ΝΑΙ'")
        e.Graphics.DrawString(If(rows1.Count > 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft += myRectF.Width
        myRectF = New RectangleF(myLeft, myTop, BoxWidthNo, 44)
        e.Graphics.DrawString(If(rows1.Count = 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft = e.MarginBounds.Left
        myTop += myRectF.Height

        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Near
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 22)
        ' The attachment note sits in the last 22 pixels of the section 2 frame.
        e.Graphics.DrawString("(Να επισυναφθούν οι σχετικές βεβαιώσεις.)", MyFont_Bold_10, Brushes.Black, myRectF, mySF)
        myTop += myRectF.Height

        '---
        myLeft = e.MarginBounds.Left
        ft = "3. Ειδική Αγωγή "
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Bold_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)
        '---
        myLeft = e.MarginBounds.Left
        ' Section 3 frame, 130 high. The heading plus the 90-high question row fill the first 110
        ' pixels with a 20-high heading, and the attachment note below falls in the remaining 20.
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 130)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthYes, 130)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthNo, 130)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)


        myTop += TextHeight


        myLeft = e.MarginBounds.Left
        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Near
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 90)
        ' A non-empty Facilities value ticks Yes and is appended to the question text; without
        ' one, No is ticked.
        rows1 = DT1.Select("Facilities<>''")

        e.Graphics.DrawString("Ο/Η μαθητής/τρια έχει εγκριθεί από την Επαρχιακή Επιτροπή Ειδικής Αγωγής και Εκπαίδευσης για διευκολύνσεις /απαλλαγές ή/και στήριξη;" & If(rows1.Count > 0, rows1(0)("Facilities"), ""), MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft += myRectF.Width
        mySF.Alignment = StringAlignment.Center
        ' The Yes/No ticks are centred vertically in their 90-high cells, while the question text
        ' stays top-aligned.
        mySF.LineAlignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthYes, 90)
        e.Graphics.DrawString(If(rows1.Count > 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthNo, 90)
        e.Graphics.DrawString(If(rows1.Count = 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myTop += myRectF.Height

        '---


        myLeft = e.MarginBounds.Left
        ft = "(Να επισυναφθούν οι σχετικές βεβαιώσεις.)"
        ' Drawn at the bottom of the section 3 frame; myTop then moves past it to the next
        ' section.
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Bold_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)
        myTop += TextHeight

        myLeft = e.MarginBounds.Left
        ft = "4. Άλλα"
        WriteText2p(e, ft, FildWidth, TextHeight, 1, MyFont_Bold_10, CInt(myLeft), CInt(myTop), mySF, myBrush, -1, 20)

        myLeft = e.MarginBounds.Left
        ' Section 4 frame, 88 high: the heading's TextHeight plus the 68-high question row.
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 88)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthYes, 88)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthNo, 88)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        myTop += TextHeight

        myLeft = e.MarginBounds.Left
        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Near
        myRectF = New RectangleF(myLeft, myTop, BoxWidthQue, 68)
        ' The first non-empty OtherProblems value is appended after both prompt sentences, and it
        ' also decides which box is ticked.
        rows1 = DT1.Select("OtherProblems<>''")
        e.Graphics.DrawString("Αντιμετωπίζει η οικογένεια άλλου είδους δυσκολίες ή προβλήματα; " & " Αν επιθυμείτε, μπορείτε να αναφερθείτε εδώ συνοπτικά: " & If(rows1.Count > 0, rows1(0)("OtherProblems"), ""), MyFont_Reg_10, Brushes.Black, myRectF, mySF)

        myLeft += myRectF.Width
        mySF.Alignment = StringAlignment.Center
        mySF.LineAlignment = StringAlignment.Center
        myRectF = New RectangleF(myLeft, myTop, BoxWidthYes, 68)
        e.Graphics.DrawString(If(rows1.Count > 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)
        myLeft += myRectF.Width

        myRectF = New RectangleF(myLeft, myTop, BoxWidthNo, 68)
        e.Graphics.DrawString(If(rows1.Count = 0, "☑", "□"), MyFont_Reg_10, Brushes.Black, myRectF, mySF)
        myTop += myRectF.Height

        myLeft = e.MarginBounds.Left
        mySF.Alignment = StringAlignment.Near
        mySF.LineAlignment = StringAlignment.Center
        ' The note is 48 * BoxWidth wide, which can be a few pixels narrower than the margin
        ' because of the integer division above.
        myRectF = New RectangleF(myLeft, myTop, 48 * BoxWidth, 44)
        e.Graphics.DrawString("Τα πιο πάνω στοιχεία θα τυγχάνουν διαχείρισης εκ μέρους του σχολείου, σύμφωνα με τις Πρόνοιες του εν ισχύει Περί Προστασίας Δεδομένων Προσωπικού Χαρακτήρα Νόμου του 2001.", MyFont_Bold_10, Brushes.Black, myRectF, mySF)

        ' The bottom of the data-protection note; the signature block, if drawn, starts here.
        myStartOb = myTop + myRectF.Height

        myLeft = e.MarginBounds.Left
        ' The outer border runs from the top margin to the top of the data-protection note, so the
        ' note is drawn just below the framed content.
        myRectF = New RectangleF(myLeft, e.MarginBounds.Top, e.MarginBounds.Width, myTop - e.MarginBounds.Top)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)

        Dim PrinOtherAns As Boolean = False
        '-------------------------------------------------------------------
        Sql = "SELECT tblRegistration_OtherInfo.CustomFieldCode, CustomFieldAns, CustomFieldLongText " &
            "FROM tblRegistration_OtherInfo JOIN tblRegistration_CustomFields ON tblRegistration_OtherInfo.CustomFieldCode=tblRegistration_CustomFields.CustomFieldCode " &
            "WHERE CustomFieldEnabled=1 AND AM='" & Replace(AM, "'", "''") & "'" &
            " ORDER BY CustomFieldOrder"
        ' Enabled custom-field answers for this AM, ordered by CustomFieldOrder. Here only the row
        ' count matters: any row at all means the signature block below is left out.
        Dim dt99 As DataTable = RunSqlAccessR(Sql)
        '-------------------------------------------------------
        PrinOtherAns = dt99.Rows.Count > 0
        If PrinOtherAns = False Then
            myLeft = e.MarginBounds.Left
            myTop = myStartOb
            mySF.Alignment = StringAlignment.Center
            mySF.LineAlignment = StringAlignment.Center
            ' Three columns of 16 units each: father on the left, an empty middle column as a
            ' spacer, mother on the right.
            myRectF = New RectangleF(myLeft, myTop, 16 * BoxWidth, 22)
            e.Graphics.DrawString("Υπογραφή Πατέρα/Κηδεμόνα", MyFont_Reg_10, Brushes.Black, myRectF, mySF)

            myLeft += myRectF.Width

            ' The middle cell only moves the cursor, so the mother's label lands in the third
            ' column.
            myRectF = New RectangleF(myLeft, myTop, 16 * BoxWidth, 22)

            myLeft += myRectF.Width

            myRectF = New RectangleF(myLeft, myTop, 16 * BoxWidth, 22)
            e.Graphics.DrawString("Υπογραφή Μητέρας/Κηδεμόνα", MyFont_Reg_10, Brushes.Black, myRectF, mySF)


            myLeft = e.MarginBounds.Left
            myTop += myRectF.Height

            mySF.Alignment = StringAlignment.Center
            ' Far alignment places each underscore line at the bottom of its 44-high cell, leaving
            ' space above it for the signature.
            mySF.LineAlignment = StringAlignment.Far
            myRectF = New RectangleF(myLeft, myTop, 16 * BoxWidth, 44)
            e.Graphics.DrawString("_____________________________", MyFont_Reg_10, Brushes.Black, myRectF, mySF)

            myLeft += myRectF.Width

            myRectF = New RectangleF(myLeft, myTop, 16 * BoxWidth, 44)

            myLeft += myRectF.Width

            myRectF = New RectangleF(myLeft, myTop, 16 * BoxWidth, 44)
            e.Graphics.DrawString("_____________________________", MyFont_Reg_10, Brushes.Black, myRectF, mySF)
        End If


        ' PageNo is incremented and HasMorePages is set, so the print system raises another
        ' PrintPage event. What that next event draws depends on the new PageNo.
        PageNo += 1
        e.HasMorePages = True
        DisposeAll(MyBoldFont, MyFont_Reg_29, MyFont_Bold_29, MyFont_Bold_18, MyFont_Bold_14, MyFont_Reg_14, MyFont_Bold_12, MyFont_Reg_10, MyFont_Bold_10, MyFont_Reg_11, MyFont_Bold_11, MyFont_Bold_10_Italic, MyFont_Bold_8, MyTitleFont, MyHeaderFont, MyNormalFont, MyNormalFont_Small, mySF)

    End Sub

#End Region

End Class
