' Prints exit-permit slips for the students listed in dgvStudents, one student per page, from a
' PrintDocument PrintPage callback. Each call reads the school name and year from Settings, draws
' an upper copy of the slip and, unless a setting asks for a single copy, draws a short cut mark
' at mid-page and a second copy below it. Progress across calls is kept in LastRec: the handler
' sets it and HasMorePages while rows remain, so LastRec must be 0 when a print job starts. Layout
' uses a grid of 48 equal columns across the margin width and rows of 22 units, with one
' StringFormat whose alignment is switched before each cell. Other values come from form controls
' and from database, privilege and day-name helpers.
Partial Public Class FrmExcusePermit
    Inherits Form

    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim mySql As String
        ' X and Y are the drawing cursor in page units (hundredths of an inch). Each row starts by
        ' resetting X to the left margin and ends by adding the cell height to Y.
        Dim X As Single = e.MarginBounds.Left
        Dim PointSize As Integer = 12
        Dim FontName As String = "Arial"
        Dim FontStyleRegular As FontStyle = FontStyle.Regular
        Dim FontStyleBold As FontStyle = FontStyle.Bold
        Dim FontStyleUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim Y As Single = e.MarginBounds.Top
        Dim rpText As RectangleF
        Dim paddingTop As Single = 0.0
        Dim r_schoolName1 As Font = New Font(FontName, PointSize, FontStyleBold)
        Dim f1 As Font = New Font("Arial", 18, FontStyle.Regular)
        Dim f1b As Font = New Font("Arial", 18, FontStyle.Bold)
        Dim f1bu As Font = New Font("Arial", 18, FontStyle.Bold Or FontStyle.Underline)
        Dim f11b As Font = New Font("Arial", 12, FontStyle.Bold)
        Dim f11bu As Font = New Font("Arial", 12, FontStyle.Bold Or FontStyle.Underline)
        Dim f11 As Font = New Font("Arial", 12, FontStyle.Regular)
        Dim f2 As Font = New Font("Arial", 14, FontStyle.Regular)
        Dim f2b As Font = New Font("Arial", 14, FontStyle.Bold)
        Dim f3 As Font = New Font("Arial", 10, FontStyle.Regular)
        Dim f3b As Font = New Font("Arial", 10, FontStyle.Bold)
        Dim f3i As Font = New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)
        Dim rFont17 As Font = New Font(FontName, PointSize + 10, FontStyleUnderline)
        Dim r_type As Font = New Font(FontName, PointSize, FontStyleUnderline)
        Dim r_Font14 As Font = New Font(FontName, PointSize, FontStyleRegular)
        Dim rFont12 As Font = New Font(FontName, PointSize - 3, FontStyleRegular)
        Dim BrushObj As Brush = Brushes.Black
        Dim Digit As Integer = 1
        ' One StringFormat is shared by every cell, so each block must set Alignment and
        ' LineAlignment before it draws. LineLimit shows only lines that fit completely in a cell,
        ' and the ellipsis trims text that is cut off.
        Dim rFormat As New StringFormat(StringFormatFlags.LineLimit) With {.Trimming = StringTrimming.EllipsisCharacter, .LineAlignment = StringAlignment.Center}
        Try
        ' myTab is the width of one column, so 48 columns span the margin width. For A4 with
        ' 100-unit margins the width is 627, and 627 / 48 = 13.06 rounds to 13, so a full row is
        ' 624 units wide.
        Dim myTab As Integer = CInt(e.MarginBounds.Width / 48)
        mySql = "SELECT SchoolName, SchoolYear FROM Settings"
        ' The first Settings row supplies the school name and year for both copies. If there are
        ' no rows, only a message is shown: nothing is drawn and HasMorePages stays False, so the
        ' job ends with a blank page.
        Dim dtb As DataTable = RunSqlAccessR(mySql)
        If dtb.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
        Else
            Dim userTitle As String
            ' The right-hand signature title depends on the current user's privilege. Values 0 and
            ' 4 give the same text as the default, and any value outside 0–5 keeps the default.
            Dim userPriv As Integer = UserPrivilages()
            userTitle = "Ο/Η Βοηθός Διευθυντής/τρια"
            Select Case userPriv
                Case 0
                    userTitle = "Ο/Η Βοηθός Διευθυντής/τρια"
                Case 1
                    userTitle = "Ο/Η Καθηγητής/τρια"
                Case 2
                    userTitle = "Ο/Η Διευθυντής/τρια"
                Case 3
                    userTitle = "Ο/Η Βοηθός Διευθυντής/τρια Α"
                Case 4
                    userTitle = "Ο/Η Βοηθός Διευθυντής/τρια"
                Case 5
                    userTitle = "Ο/Η Καθηγητής/τρια"
            End Select

            ' currentStudentIndex is the grid position of the current row. Rows before LastRec
            ' were printed on earlier pages and are only counted, not drawn.
            Dim currentStudentIndex As Integer = 0
            For Each row As DataGridViewRow In dgvStudents.Rows
                ' A row is drawn when its index is at least LastRec. The early exit below means
                ' only one row is drawn per page. With three rows: page 1 draws row 0 and sets
                ' LastRec to 1, page 2 draws row 1, page 3 draws row 2 and stops.
                If Not (LastRec > currentStudentIndex) Then
                    ' Header row: 32 columns for the school name, left-aligned, then 16 columns
                    ' for the school year, right-aligned against the margin.
                    rpText = New RectangleF(X, Y, 32 * myTab, 22)
                    rFormat.Alignment = StringAlignment.Near
                    e.Graphics.DrawString("ΣΧΟΛΕΙΟ: " & dtb.Rows(0)("SchoolName"), f3, Brushes.Black, rpText, rFormat)
                    X += rpText.Width
                    rpText = New RectangleF(X, Y, 16 * myTab, 22)
                    rFormat.Alignment = StringAlignment.Far
                    e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dtb.Rows(0)("SchoolYear"), f3, Brushes.Black, rpText, rFormat)
                    ' Y is advanced twice, so a blank row separates the header from the title.
                    Y += rpText.Height
                    Y += rpText.Height

                    X = e.MarginBounds.Left
                    rFormat.Alignment = StringAlignment.Center
                    rpText = New RectangleF(X, Y, 48 * myTab, 22)
                    e.Graphics.DrawString("ΑΔΕΙΑ ΕΞΟΔΟΥ ΑΠΟ ΤΟ ΣΧΟΛΕΙΟ", f11bu, Brushes.Black, rpText, rFormat)
                    Y += rpText.Height

                    rFormat.Alignment = StringAlignment.Near
                    ' The student row splits into 32 columns for the code and name, and 16 columns
                    ' for the class. Alignment stays Near for both cells.
                    rpText = New RectangleF(X, Y, 32 * myTab, 22)
                    e.Graphics.DrawString("A. ΜΑΘΗΤΗΣ: " & row.Cells("AM").Value & " " & row.Cells("LastName").Value & " " & row.Cells("FirstName").Value, f3, Brushes.Black, rpText, rFormat)
                    X += rpText.Width

                    rpText = New RectangleF(X, Y, 16 * myTab, 22)
                    e.Graphics.DrawString("ΤΑΞΗ-ΤΜΗΜΑ: " & row.Cells("stClass").Value, f3, Brushes.Black, rpText, rFormat)

                    X = e.MarginBounds.Left
                    Y += rpText.Height
                    rFormat.Alignment = StringAlignment.Near
                    ' LineAlignment is set to Near so a long reason starts at the top of its box.
                    ' It is set back to Center after the reason is drawn.
                    rFormat.LineAlignment = StringAlignment.Near
                    rpText = New RectangleF(X, Y, 15 * myTab, 22)
                    e.Graphics.DrawString("Β. ΛΟΓΟΣ ΑΠΟΧΩΡΗΣΗΣ:", f3, Brushes.Black, rpText, rFormat)
                    X += rpText.Width
                    ' The reason box is 33 columns wide and two rows (44) high, so it wraps to
                    ' about two lines. Because of LineLimit and ellipsis trimming, any longer text
                    ' is cut off.
                    rpText = New RectangleF(X, Y, 33 * myTab, 44)
                    e.Graphics.DrawString(txtReason.Text, f3, Brushes.Black, rpText, rFormat)
                    Y += rpText.Height
                    X = e.MarginBounds.Left
                    rFormat.Alignment = StringAlignment.Near
                    rFormat.LineAlignment = StringAlignment.Center
                    ' The departure row uses 19 + 11 + 18 = 48 columns. In "dd/MM/yyyy" the slash
                    ' is the current culture's date separator, not a literal character.
                    rpText = New RectangleF(X, Y, 19 * myTab, 22)
                    e.Graphics.DrawString("Γ. ΑΝΑΧΩΡΗΣΗ ΑΠΟ ΤΟ ΣΧΟΛΕΙΟ: ", f3, Brushes.Black, rpText, rFormat)
                    X += rpText.Width
                    rpText = New RectangleF(X, Y, 11 * myTab, 22)
                    e.Graphics.DrawString("Ημέρα: " & GetDayNameByDate(dtpLeaveDateTime_Date.Value), f3, Brushes.Black, rpText, rFormat)
                    X += rpText.Width
                    rpText = New RectangleF(X, Y, 18 * myTab, 22)
                    e.Graphics.DrawString("Ημερομηνία: " & dtpLeaveDateTime_Date.Value.ToString("dd/MM/yyyy"), f3, Brushes.Black, rpText, rFormat)
                    X = e.MarginBounds.Left
                    Y += rpText.Height
                    ' This rectangle is never drawn into. It only shifts X by 19 columns, so the
                    ' leave time lines up under the day cell above it.
                    rpText = New RectangleF(X, Y, 19 * myTab, 22)
                    X += rpText.Width
                    rpText = New RectangleF(X, Y, 29 * myTab, 22)
                    e.Graphics.DrawString("Ώρα: " & dtpLeaveDateTime_Time.Value.ToString("HH:mm"), f3, Brushes.Black, rpText, rFormat)
                    Y += rpText.Height
                    X = e.MarginBounds.Left
                    rFormat.Alignment = StringAlignment.Near
                    rFormat.LineAlignment = StringAlignment.Center
                    rpText = New RectangleF(X, Y, 19 * myTab, 22)
                    e.Graphics.DrawString("Δ. ΕΠΙΣΤΡΟΦΗ ΣΤΟ ΣΧΟΛΕΙΟ: ", f3, Brushes.Black, rpText, rFormat)
                    X += rpText.Width
                    rpText = New RectangleF(X, Y, 29 * myTab, 22)
                    e.Graphics.DrawString("Ώρα: " & dtpReturnDateTime.Value.ToString("HH:mm"), f3, Brushes.Black, rpText, rFormat)
                    Y += rpText.Height

                    ' The three flags below are read from Settings without checking the row count;
                    ' this relies on the earlier SchoolName query having found a row. A NULL value
                    ' counts as False.
                    mySql = "SELECT ExcusePermit_ShowTeacherSign, ExcusePermit_ShowTeacherAbMess, ShowBDNameInExcusePermitOut FROM Settings"
                    Dim dtbSettings As DataTable = RunSqlAccessR(mySql)
                    Dim showTeacherSign As Boolean = False
                    If Not IsDBNull(dtbSettings.Rows(0)("ExcusePermit_ShowTeacherSign")) Then
                        If dtbSettings.Rows(0)("ExcusePermit_ShowTeacherSign") Then showTeacherSign = True
                    End If
                    Dim showTeacherAbMess As Boolean = False
                    If Not IsDBNull(dtbSettings.Rows(0)("ExcusePermit_ShowTeacherAbMess")) Then
                        If dtbSettings.Rows(0)("ExcusePermit_ShowTeacherAbMess") Then showTeacherAbMess = True
                    End If
                    Dim showBDName As Boolean = False
                    If Not IsDBNull(dtbSettings.Rows(0)("ShowBDNameInExcusePermitOut")) Then
                        If dtbSettings.Rows(0)("ShowBDNameInExcusePermitOut") Then showBDName = True
                    End If

                    X = e.MarginBounds.Left
                    rFormat.Alignment = StringAlignment.Center
                    rpText = New RectangleF(X, Y, 24 * myTab, 22)
                    ' The teacher caption is drawn only when ExcusePermit_ShowTeacherSign is
                    ' False. A True setting hides the whole left signature column, and the same
                    ' check is repeated for the signature line below.
                    If Not showTeacherSign Then e.Graphics.DrawString("Ο/Η Καθηγητής/τρια", f11, Brushes.Black, rpText, rFormat)
                    X += rpText.Width
                    ' The right column starts 24 columns in and holds the title of the signing
                    ' user chosen from the privilege level.
                    rpText = New RectangleF(X, Y, 24 * myTab, 22)
                    e.Graphics.DrawString(userTitle, f11, Brushes.Black, rpText, rFormat)
                    Y += rpText.Height
                    ' X still points at the right column, so the stored teacher name is printed
                    ' under the user's title. If the setting is off or no permit row matches
                    ' tblExcusePermitID, the row is left empty, but Y still advances so the layout
                    ' does not move.
                    If showBDName Then
                        mySql = "SELECT TeacherName FROM tblExcusePermit WHERE tblExcusePermitID=" & tblExcusePermitID
                        Dim dtbTeachername As DataTable = RunSqlAccessR(mySql)
                        If dtbTeachername.Rows.Count > 0 Then
                            Dim strTeacherName As String = dtbTeachername.Rows(0)("TeacherName").ToString()
                            rpText = New RectangleF(X, Y, 24 * myTab, 22)
                            e.Graphics.DrawString(strTeacherName, f11, Brushes.Black, rpText, rFormat)
                        End If
                    End If
                    Y += rpText.Height
                    X = e.MarginBounds.Left
                    rFormat.Alignment = StringAlignment.Center
                    rpText = New RectangleF(X, Y, 24 * myTab, 22)
                    ' Both signature lines are rows of underscores centered in their 24-column
                    ' cells, directly under the captions above.
                    If Not showTeacherSign Then e.Graphics.DrawString("____________________________", f11, Brushes.Black, rpText, rFormat)
                    X += rpText.Width
                    rpText = New RectangleF(X, Y, 24 * myTab, 22)
                    e.Graphics.DrawString("____________________________", f11, Brushes.Black, rpText, rFormat)
                    rFormat.Alignment = StringAlignment.Near
                    X = e.MarginBounds.Left
                    Y += rpText.Height
                    ' The note label takes 6 columns and its text 42. Both are hidden when
                    ' ExcusePermit_ShowTeacherAbMess is True, but the row still takes up space.
                    rpText = New RectangleF(X, Y, 6 * myTab, 22)
                    If Not showTeacherAbMess Then e.Graphics.DrawString("ΣΗΜΕΙΩΣΗ:", f3b, Brushes.Black, rpText, rFormat)
                    X += rpText.Width

                    rpText = New RectangleF(X, Y, 42 * myTab, 22)
                    If Not showTeacherAbMess Then e.Graphics.DrawString("Ο καθηγητής σημειώνει στο βιβλίο του τμήματος ότι ο μαθητής αποχώρησε με άδεια του Σχολείου.", f3, Brushes.Black, rpText, rFormat)

                    ' Only half a row (11) is added here, so the separator rule is drawn closer to
                    ' the note than a full row step would place it.
                    Y += 11
                    rFormat.Alignment = StringAlignment.Center
                    X = e.MarginBounds.Left
                    rpText = New RectangleF(X, Y, 48 * myTab, 22)
                    e.Graphics.DrawString("__________________________________________________________________________", f11, Brushes.Black, rpText, rFormat)

                    Y += rpText.Height
                    X = e.MarginBounds.Left
                    rFormat.Alignment = StringAlignment.Center
                    rpText = New RectangleF(X, Y, 48 * myTab, 22)
                    e.Graphics.DrawString("ΟΤΑΝ Ο ΜΑΘΗΤΗΣ ΕΠΙΣΚΕΦΤΕΙ ΓΙΑΤΡΟ / ΑΛΛΗ ΥΠΗΡΕΣΙΑ", f11bu, Brushes.Black, rpText, rFormat)

                    Y += rpText.Height
                    rFormat.Alignment = StringAlignment.Near
                    X = e.MarginBounds.Left
                    rpText = New RectangleF(X, Y, 48 * myTab, 22)
                    ' This section is left for a doctor or another service to fill in by hand.
                    ' Only the date is pre-filled, using the leave date from the form.
                    e.Graphics.DrawString("Βεβαιώνω ότι ο πιο πάνω αναφερόμενος μαθητής με επισκέφτηκε σήμερα και ώρα: ........................................", f3, Brushes.Black, rpText, rFormat)

                    Y += rpText.Height
                    X = e.MarginBounds.Left
                    ' Paired cells use 23 columns, a 2-column gap that is never drawn into, and
                    ' another 23 columns, which makes 48.
                    rpText = New RectangleF(X, Y, 23 * myTab, 22)
                    e.Graphics.DrawString("Ημερομηνία: " & dtpLeaveDateTime_Date.Value.ToString("dd/MM/yyyy"), f3, Brushes.Black, rpText, rFormat)
                    X += rpText.Width
                    rpText = New RectangleF(X, Y, 2 * myTab, 22)
                    X += rpText.Width
                    rpText = New RectangleF(X, Y, 23 * myTab, 22)
                    e.Graphics.DrawString("Υπογραφή: ..........................................................", f3, Brushes.Black, rpText, rFormat)
                    Y += rpText.Height
                    X = e.MarginBounds.Left
                    rpText = New RectangleF(X, Y, 23 * myTab, 22)
                    e.Graphics.DrawString("Τηλέφωνο: ..................................................................", f3, Brushes.Black, rpText, rFormat)
                    X += rpText.Width
                    rpText = New RectangleF(X, Y, 2 * myTab, 22)
                    X += rpText.Width
                    rpText = New RectangleF(X, Y, 23 * myTab, 22)
                    e.Graphics.DrawString("Ολογράφως: ........................................................", f3, Brushes.Black, rpText, rFormat)

                    Y += 11
                    rFormat.Alignment = StringAlignment.Center
                    X = e.MarginBounds.Left
                    rpText = New RectangleF(X, Y, 48 * myTab, 22)
                    e.Graphics.DrawString("__________________________________________________________________________", f11, Brushes.Black, rpText, rFormat)

                    Y += rpText.Height
                    X = e.MarginBounds.Left
                    rFormat.Alignment = StringAlignment.Center
                    rpText = New RectangleF(X, Y, 48 * myTab, 22)
                    e.Graphics.DrawString("ΔΗΛΩΣΗ ΓΟΝΕΑ / ΚΗΔΕΜΟΝΑ", f11bu, Brushes.Black, rpText, rFormat)

                    Y += rpText.Height
                    Dim strSalutation As String = "Κύριε Διευθυντή,"
                    ' The salutation is worked out once here and reused for the lower copy.
                    ' getPrincipalName returning no rows keeps the default form.
                    Dim dtbPrincipal As DataTable = getPrincipalName()
                    If dtbPrincipal.Rows.Count > 0 Then
                        Dim dtClass As Object = dtbPrincipal.Rows(0)("dtClass")
                        ' The salutation follows the value in dtClass. Any other value, or no row
                        ' at all, gives the "Κύριε Διευθυντή," form. strSalutation is reused by the
                        ' lower copy.
                        Select Case dtClass
                            Case "Άνδρας"
                                strSalutation = "Κύριε Διευθυντή,"
                            Case "Γυναίκα"
                                strSalutation = "Κυρία Διευθύντρια,"
                            Case Else
                                strSalutation = "Κύριε Διευθυντή,"
                        End Select
                    End If
                    X = e.MarginBounds.Left
                    rFormat.Alignment = StringAlignment.Near
                    rpText = New RectangleF(X, Y, 48 * myTab, 22)
                    e.Graphics.DrawString(strSalutation, f3, Brushes.Black, rpText, rFormat)

                    Y += rpText.Height
                    ' A 2-column rectangle that is never drawn into indents the declaration
                    ' sentence. The sentence then gets the remaining 46 columns.
                    rpText = New RectangleF(X, Y, 2 * myTab, 22)
                    X += rpText.Width
                    rpText = New RectangleF(X, Y, 46 * myTab, 22)
                    e.Graphics.DrawString("Δηλώνω ότι έλαβα γνώση για την άδεια εξόδου του παιδιού μου από το σχολείο", f3, Brushes.Black, rpText, rFormat)

                    Y += rpText.Height
                    X = e.MarginBounds.Left
                    rpText = New RectangleF(X, Y, 23 * myTab, 22)
                    e.Graphics.DrawString("Ημερομηνία: ..................................................................", f3, Brushes.Black, rpText, rFormat)
                    X += rpText.Width
                    rpText = New RectangleF(X, Y, 2 * myTab, 22)
                    X += rpText.Width
                    rpText = New RectangleF(X, Y, 23 * myTab, 22)
                    e.Graphics.DrawString("Υπογραφή: ..........................................................", f3, Brushes.Black, rpText, rFormat)

                    Y += rpText.Height
                    ' When ExcusePermitOutonly1Copy is True, only the upper copy is printed. A
                    ' missing row or a NULL value leaves it False, so two copies are printed.
                    mySql = "SELECT ExcusePermitOutonly1Copy FROM Settings"
                    Dim dtbA2 As DataTable = RunSqlAccessR(mySql)
                    Dim printOnlyCertainCopy As Boolean = False
                    If dtbA2.Rows.Count > 0 AndAlso Not IsDBNull(dtbA2.Rows(0)("ExcusePermitOutonly1Copy")) Then
                        printOnlyCertainCopy = dtbA2.Rows(0)("ExcusePermitOutonly1Copy")
                    End If
                    If Not printOnlyCertainCopy Then
                        Y += 6
                        ' The cut mark is placed using PageBounds, so it is centered on the paper
                        ' rather than within the margins. On A4 (827 wide) it runs from X = 313.5
                        ' to 513.5.
                        X = e.PageBounds.Width / 2 - 100
                        rpText = New RectangleF(X, Y, 48 * myTab, 22)
                        ' Y is set directly from the page height, so the lower copy's position
                        ' does not depend on where the upper copy ended. From the top margin, the
                        ' upper copy takes up 484 units. On A4 (1169 tall, top margin 100) it ends
                        ' at 584, just above the midline at 584.5.
                        Y = e.PageBounds.Height / 2
                        e.Graphics.DrawLine(Pens.Gray, New Point(X, Y), New Point(X + 200, Y))

                        ' The lower copy starts one top margin below the midline, matching the
                        ' upper copy's offset from the page top. On A4 it starts at 684.5 and its
                        ' 484 units end at 1168.5, inside the bottom margin, so adding any row to
                        ' either copy pushes the lower copy off an A4 page.
                        Y += e.MarginBounds.Top

                        ' From here the lower copy repeats the upper copy's rows, widths and
                        ' fonts. Any change to one copy must be made to the other to keep the two
                        ' matching.
                        X = e.MarginBounds.Left
                        rFormat.Alignment = StringAlignment.Near
                        rpText = New RectangleF(X, Y, 32 * myTab, 22)
                        e.Graphics.DrawString("ΣΧΟΛΕΙΟ: " & dtb.Rows(0)("SchoolName"), f3, Brushes.Black, rpText, rFormat)
                        X += rpText.Width
                        rFormat.Alignment = StringAlignment.Far
                        rpText = New RectangleF(X, Y, 16 * myTab, 22)
                        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dtb.Rows(0)("SchoolYear"), f3, Brushes.Black, rpText, rFormat)
                        Y += rpText.Height
                        Y += rpText.Height

                        X = e.MarginBounds.Left
                        rFormat.Alignment = StringAlignment.Center
                        rpText = New RectangleF(X, Y, 48 * myTab, 22)
                        e.Graphics.DrawString("ΑΔΕΙΑ ΕΞΟΔΟΥ ΑΠΟ ΤΟ ΣΧΟΛΕΙΟ", f11bu, Brushes.Black, rpText, rFormat)
                        Y += rpText.Height

                        rFormat.Alignment = StringAlignment.Near
                        rpText = New RectangleF(X, Y, 32 * myTab, 22)
                        e.Graphics.DrawString("A. ΜΑΘΗΤΗΣ: " & row.Cells("AM").Value & " " & row.Cells("LastName").Value & " " & row.Cells("FirstName").Value, f3, Brushes.Black, rpText, rFormat)
                        X += rpText.Width

                        rpText = New RectangleF(X, Y, 16 * myTab, 22)
                        e.Graphics.DrawString("ΤΑΞΗ-ΤΜΗΜΑ: " & row.Cells("stClass").Value, f3, Brushes.Black, rpText, rFormat)

                        X = e.MarginBounds.Left
                        Y += rpText.Height
                        rFormat.Alignment = StringAlignment.Near
                        rFormat.LineAlignment = StringAlignment.Near
                        rpText = New RectangleF(X, Y, 15 * myTab, 22)
                        e.Graphics.DrawString("Β. ΛΟΓΟΣ ΑΠΟΧΩΡΗΣΗΣ:", f3, Brushes.Black, rpText, rFormat)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 33 * myTab, 44)
                        e.Graphics.DrawString(txtReason.Text, f3, Brushes.Black, rpText, rFormat)
                        Y += rpText.Height
                        X = e.MarginBounds.Left
                        rFormat.Alignment = StringAlignment.Near
                        rFormat.LineAlignment = StringAlignment.Center
                        rpText = New RectangleF(X, Y, 19 * myTab, 22)
                        e.Graphics.DrawString("Γ. ΑΝΑΧΩΡΗΣΗ ΑΠΟ ΤΟ ΣΧΟΛΕΙΟ: ", f3, Brushes.Black, rpText, rFormat)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 11 * myTab, 22)
                        e.Graphics.DrawString("Ημέρα: " & GetDayNameByDate(dtpLeaveDateTime_Date.Value), f3, Brushes.Black, rpText, rFormat)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 18 * myTab, 22)
                        e.Graphics.DrawString("Ημερομηνία: " & dtpLeaveDateTime_Date.Value.ToString("dd/MM/yyyy"), f3, Brushes.Black, rpText, rFormat)
                        X = e.MarginBounds.Left
                        Y += rpText.Height
                        rpText = New RectangleF(X, Y, 19 * myTab, 22)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 29 * myTab, 22)
                        e.Graphics.DrawString("Ώρα: " & dtpLeaveDateTime_Time.Value.ToString("HH:mm"), f3, Brushes.Black, rpText, rFormat)
                        Y += rpText.Height
                        X = e.MarginBounds.Left
                        rpText = New RectangleF(X, Y, 19 * myTab, 22)
                        e.Graphics.DrawString("Δ. ΕΠΙΣΤΡΟΦΗ ΣΤΟ ΣΧΟΛΕΙΟ: ", f3, Brushes.Black, rpText, rFormat)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 29 * myTab, 22)
                        e.Graphics.DrawString("Ώρα: " & dtpReturnDateTime.Value.ToString("HH:mm"), f3, Brushes.Black, rpText, rFormat)

                        Y += rpText.Height
                        X = e.MarginBounds.Left
                        rFormat.Alignment = StringAlignment.Center
                        rpText = New RectangleF(X, Y, 24 * myTab, 22)
                        ' The lower copy reuses the flags and userTitle read for the upper copy
                        ' instead of querying Settings again. It does query the teacher name
                        ' again.
                        If Not showTeacherSign Then e.Graphics.DrawString("Ο/Η Καθηγητής/τρια", f11, Brushes.Black, rpText, rFormat)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 24 * myTab, 22)
                        e.Graphics.DrawString(userTitle, f11, Brushes.Black, rpText, rFormat)
                        Y += rpText.Height
                        If showBDName Then
                            mySql = "SELECT TeacherName FROM tblExcusePermit WHERE tblExcusePermitID=" & tblExcusePermitID
                            Dim dtbTeachername As DataTable = RunSqlAccessR(mySql)
                            If dtbTeachername.Rows.Count > 0 Then
                                Dim strTeacherName As String = dtbTeachername.Rows(0)("TeacherName").ToString()
                                rpText = New RectangleF(X, Y, 24 * myTab, 22)
                                e.Graphics.DrawString(strTeacherName, f11, Brushes.Black, rpText, rFormat)
                            End If
                        End If
                        Y += rpText.Height
                        X = e.MarginBounds.Left
                        rFormat.Alignment = StringAlignment.Center
                        rpText = New RectangleF(X, Y, 24 * myTab, 22)
                        If Not showTeacherSign Then e.Graphics.DrawString("____________________________", f11, Brushes.Black, rpText, rFormat)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 24 * myTab, 22)
                        e.Graphics.DrawString("____________________________", f11, Brushes.Black, rpText, rFormat)
                        rFormat.Alignment = StringAlignment.Near
                        X = e.MarginBounds.Left
                        Y += rpText.Height
                        rpText = New RectangleF(X, Y, 6 * myTab, 22)
                        If Not showTeacherAbMess Then e.Graphics.DrawString("ΣΗΜΕΙΩΣΗ:", f3b, Brushes.Black, rpText, rFormat)
                        X += rpText.Width

                        rpText = New RectangleF(X, Y, 42 * myTab, 22)
                        If Not showTeacherAbMess Then e.Graphics.DrawString("Ο καθηγητής σημειώνει στο βιβλίο του τμήματος ότι ο μαθητής αποχώρησε με άδεια του Σχολείου.", f3, Brushes.Black, rpText, rFormat)

                        Y += 11
                        rFormat.Alignment = StringAlignment.Center
                        X = e.MarginBounds.Left
                        rpText = New RectangleF(X, Y, 48 * myTab, 22)
                        e.Graphics.DrawString("__________________________________________________________________________", f11, Brushes.Black, rpText, rFormat)

                        Y += rpText.Height
                        X = e.MarginBounds.Left
                        rFormat.Alignment = StringAlignment.Center
                        rpText = New RectangleF(X, Y, 48 * myTab, 22)
                        e.Graphics.DrawString("ΟΤΑΝ Ο ΜΑΘΗΤΗΣ ΕΠΙΣΚΕΦΤΕΙ ΓΙΑΤΡΟ / ΑΛΛΗ ΥΠΗΡΕΣΙΑ", f11bu, Brushes.Black, rpText, rFormat)

                        Y += rpText.Height
                        rFormat.Alignment = StringAlignment.Near
                        X = e.MarginBounds.Left
                        rpText = New RectangleF(X, Y, 48 * myTab, 22)
                        e.Graphics.DrawString("Βεβαιώνω ότι ο πιο πάνω αναφερόμενος μαθητής με επισκέφτηκε σήμερα και ώρα: ........................................", f3, Brushes.Black, rpText, rFormat)

                        Y += rpText.Height
                        X = e.MarginBounds.Left
                        rpText = New RectangleF(X, Y, 23 * myTab, 22)
                        e.Graphics.DrawString("Ημερομηνία: " & dtpLeaveDateTime_Date.Value.ToString("dd/MM/yyyy"), f3, Brushes.Black, rpText, rFormat)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 2 * myTab, 22)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 23 * myTab, 22)
                        e.Graphics.DrawString("Υπογραφή: ..........................................................", f3, Brushes.Black, rpText, rFormat)
                        Y += rpText.Height
                        X = e.MarginBounds.Left
                        rpText = New RectangleF(X, Y, 23 * myTab, 22)
                        e.Graphics.DrawString("Τηλέφωνο: ..................................................................", f3, Brushes.Black, rpText, rFormat)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 2 * myTab, 22)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 23 * myTab, 22)
                        e.Graphics.DrawString("Ολογράφως: ........................................................", f3, Brushes.Black, rpText, rFormat)

                        Y += 11
                        rFormat.Alignment = StringAlignment.Center
                        X = e.MarginBounds.Left
                        rpText = New RectangleF(X, Y, 48 * myTab, 22)
                        e.Graphics.DrawString("__________________________________________________________________________", f11, Brushes.Black, rpText, rFormat)

                        Y += rpText.Height
                        X = e.MarginBounds.Left
                        rFormat.Alignment = StringAlignment.Center
                        rpText = New RectangleF(X, Y, 48 * myTab, 22)
                        e.Graphics.DrawString("ΔΗΛΩΣΗ ΓΟΝΕΑ / ΚΗΔΕΜΟΝΑ", f11bu, Brushes.Black, rpText, rFormat)

                        Y += rpText.Height
                        rFormat.Alignment = StringAlignment.Near
                        X = e.MarginBounds.Left
                        rpText = New RectangleF(X, Y, 48 * myTab, 22)
                        ' strSalutation still holds the value chosen from the principal's record
                        ' for the upper copy.
                        e.Graphics.DrawString(strSalutation, f3, Brushes.Black, rpText, rFormat)

                        Y += rpText.Height
                        rpText = New RectangleF(X, Y, 2 * myTab, 22)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 46 * myTab, 22)
                        e.Graphics.DrawString("Δηλώνω ότι έλαβα γνώση για την άδεια εξόδου του παιδιού μου από το σχολείο", f3, Brushes.Black, rpText, rFormat)

                        Y += rpText.Height
                        X = e.MarginBounds.Left
                        rpText = New RectangleF(X, Y, 23 * myTab, 22)
                        e.Graphics.DrawString("Ημερομηνία: ..................................................................", f3, Brushes.Black, rpText, rFormat)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 2 * myTab, 22)
                        X += rpText.Width
                        rpText = New RectangleF(X, Y, 23 * myTab, 22)
                        e.Graphics.DrawString("Υπογραφή: ..........................................................", f3, Brushes.Black, rpText, rFormat)
                        Y += rpText.Height

                    End If

                    ' After a row is drawn, the index moves past it. If more grid rows follow,
                    ' LastRec records the next row to draw, HasMorePages asks for another page,
                    ' and the handler returns at once, so each page holds exactly one student.
                    currentStudentIndex += 1
                    If currentStudentIndex < dgvStudents.RowCount Then
                        LastRec = currentStudentIndex
                        e.HasMorePages = True
                        Exit Sub
                    End If
                End If
                ' This runs for skipped rows and after the last row is drawn. In that last case
                ' HasMorePages is left unset, so the print job ends after this page.
                currentStudentIndex += 1
            Next
        End If
        Finally
            ' This runs on every path, including the message-box path and exceptions. All sixteen
            ' fonts created above and rFormat are passed to DisposeAll. Brushes.Black is a shared
            ' system brush and is not included.
            DisposeAll(r_schoolName1, f1, f1b, f1bu, f11b, f11bu, f11, f2, f2b, f3, f3b, f3i, rFont17, r_type, r_Font14, rFont12, rFormat)
        End Try
    End Sub
End Class
