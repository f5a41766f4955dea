' Prints club lists for the form through a PrintDocument, either on A4 paper or in a preview
' window. PrintAllClubsNameDescr and PrintClubCatalogues_Print set up the document, margins and
' dialog, then hand each page to a PrintPage handler. The handlers rely on form-level state:
' PageNo and LastRec are reset before a job, and LastRec holds the position in the club list where
' the next page must resume. The Include_* flags, set by the menu handlers, choose which columns
' PrintNameDescr_PrintPage draws. The catalogue entry points refresh the cached tables, store the
' print mode in a settings array and read clubs_doNOTprintAM before printing starts.
Imports System.Drawing.Printing

Partial Public Class frmClubs
    Inherits System.Windows.Forms.Form

    Private Sub PrintAllClubsNameDescr()
        ' Pagination state is reset before every job. Without it, a second job would start from
        ' the LastRec left by an earlier one and skip clubs.
        PageNo = 1
        LastRec = 0

        Dim Print As New Printing.PrintDocument

        AddHandler Print.PrintPage, AddressOf PrintNameDescr_PrintPage
        Dim PrinterDialog As New PrintDialog
        Print.DefaultPageSettings.Landscape = False
        ' Picks A4 from the printer's own list of paper sizes. If the printer lists no A4 entry,
        ' its default size stays in effect.
        For i As Integer = 0 To Print.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If Print.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                Print.DefaultPageSettings.PaperSize = Print.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        ' PageSettings margins are in hundredths of an inch, so 50 is half an inch on each side.
        ' e.MarginBounds in the page handler is derived from these values.
        Print.DefaultPageSettings.Margins.Left = 50
        Print.DefaultPageSettings.Margins.Right = 50
        Print.DefaultPageSettings.Margins.Top = 50
        Print.DefaultPageSettings.Margins.Bottom = 50

        PrinterDialog.Document = Print
        Dim result As DialogResult = PrinterDialog.ShowDialog()
        ' The user may choose another printer in the dialog, so A4 is looked up again in that
        ' printer's paper sizes before printing.
        If result = DialogResult.OK Then
            For i As Integer = 0 To Print.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If Print.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                    Print.DefaultPageSettings.PaperSize = Print.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                    Exit For
                End If
            Next
            Print.Print()
        Else
            Dim printpreview As New PrintPreviewDialog
            printpreview.Document = Print
            printpreview.ShowDialog()
            printpreview.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Called once per page. Each call redraws the school header, the title and the column
    ''' headings, then draws club rows starting at LastRec. When the next row will not fit, it sets
    ''' HasMorePages and records where to resume.
    ''' </summary>
    Private Sub PrintNameDescr_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        Dim x As Single = e.MarginBounds.Left
        Dim FontSize As Integer = 12
        Dim FontName As String = "Arial"
        Dim fontStylePlain As FontStyle = FontStyle.Regular
        Dim fontStyleBold As FontStyle = FontStyle.Bold
        Dim fontStyleUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline

        Dim y As Single = e.MarginBounds.Top

        Dim rectF As RectangleF
        Dim ActualY As Single = 0


        ' Many fonts are created on every page, and all of them are released in the Finally block.
        Dim fontSchools As New Font(FontName, FontSize, fontStyleBold)
        Dim font20Plain As New Font("Arial", 18, FontStyle.Regular)
        Dim font20Bold As New Font("Arial", 18, FontStyle.Bold)
        Dim font20Underline As New Font("Arial", 18, FontStyle.Bold Or FontStyle.Underline)
        Dim font12Bold As New Font("Arial", 12, FontStyle.Bold)
        Dim font12Underline As New Font("Arial", 12, FontStyle.Bold Or FontStyle.Underline)
        Dim font12Plain As New Font("Arial", 12, FontStyle.Regular)
        Dim font14Plain As New Font("Arial", 14, FontStyle.Regular)
        Dim font14Bold As New Font("Arial", 14, FontStyle.Bold)
        Dim font14Underline As New Font("Arial", 14, FontStyle.Bold Or FontStyle.Underline)
        Dim font10Plain As New Font("Arial", 10, FontStyle.Regular)
        Dim font10Bold As New Font("Arial", 10, FontStyle.Bold)
        Dim font10ItalicBold As New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)

        Dim fontStudHeaders As New Font(FontName, FontSize + 10, fontStyleUnderline)
        Dim fontStudentsStudName As New Font(FontName, FontSize, fontStyleUnderline)
        Dim fontStudents As New Font(FontName, FontSize, fontStylePlain)
        Dim fontStudentsComments As New Font(FontName, FontSize - 3, fontStylePlain)
        Dim BrushClass As Brush = Brushes.Black
        Dim PenClass As Pen = Pens.Black
        Dim BorderSize As Integer = 1

        ' First, the most important... formating the cell to print the text centered vertically and with ... at the end of long texts.
        Dim sf As New StringFormat(StringFormatFlags.LineLimit)
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.LineAlignment = StringAlignment.Center
        ' Everything after this point is inside Try, so the fonts and the StringFormat are
        ' disposed on the early Exit Sub, on the mid-page Return and on an exception.
        Try
        ' Splits the printable width into 48 units. For A4 portrait, 827 - 100 = 727 hundredths,
        ' and 727 / 48 = 15.15, which Integer conversion rounds to 15. The header then uses 32*15
        ' = 480 on the left and 16*15 = 240 on the right, 720 in total.
        Dim MaxCol As Integer = e.MarginBounds.Width / 48
        Dim strsql As String

        strsql = "SELECT SchoolName, SchoolYear FROM Settings"
        Dim dt As New DataTable
        dt = RunSqlAccessR(strsql, -10, 0)
        ' Without a Settings row, the page ends with nothing drawn. HasMorePages stays False, so
        ' the job ends after this single page.
        If dt.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", vbInformation, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        sf.Alignment = StringAlignment.Near
        ' The school name is left-aligned in the first 32 units, and the school year is
        ' right-aligned in the remaining 16 units on the same line.
        rectF = New RectangleF(x, y, 32 * MaxCol, 22)
        e.Graphics.DrawString("ΣΧΟΛΕΙΟ: " & dt.Rows(0).Item("SchoolName"), font10Plain, Brushes.Black, rectF, sf)
        x = x + rectF.Width

        sf.Alignment = StringAlignment.Far
        rectF = New RectangleF(x, y, 16 * MaxCol, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dt.Rows(0).Item("SchoolYear"), font10Plain, Brushes.Black, rectF, sf)
        y = y + rectF.Height

        ' Advancing y by a second 22-point height leaves an empty line before the centred title.
        ' The same happens again after the title.
        y = y + rectF.Height
        x = e.MarginBounds.Left
        sf.Alignment = StringAlignment.Center
        rectF = New RectangleF(x, y, 48 * MaxCol, 22)
        e.Graphics.DrawString("ΚΑΤΑΛΟΓΟΣ ΟΜΙΛΩΝ", font12Underline, Brushes.Black, rectF, sf)
        y = y + rectF.Height

        y = y + rectF.Height
        'End of "Field Heading"
        'Now the field details


        Dim w1, w2, w3, w4, w5 As Integer
        ' Widths for the four-column layout. The teachers column takes the remainder: 727 - 150 -
        ' 310 - 30 - 60 = 177 on A4.
        w1 = 150
        w2 = 310
        w3 = 30
        w4 = 60
        w5 = e.MarginBounds.Width - w1 - w2 - w3 - w4
        ' A heading row is drawn only for three flag combinations: all four columns, description
        ' only, or everything except the description. Any other combination draws no heading row,
        ' but the club rows still use w1 to w5 as set above.
        If Include_Teachers = True And Include_Description = True And Include_SrudentCount = True And Include_Class = True Then
            x = e.MarginBounds.Left
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            rectF = New RectangleF(x, y, w1, 30)
            e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
            e.Graphics.DrawString("Όμιλος", font12Plain, Brushes.Black, rectF, sf)
            x = x + rectF.Width

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            rectF = New RectangleF(x, y, w2, 30)
            e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
            e.Graphics.DrawString("Περιγραφή", font12Plain, Brushes.Black, rectF, sf)
            x = x + rectF.Width

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            rectF = New RectangleF(x, y, w3, 30)
            e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
            e.Graphics.DrawString("Πλ.", font12Plain, Brushes.Black, rectF, sf)
            x = x + rectF.Width

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            rectF = New RectangleF(x, y, w4, 30)
            e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
            e.Graphics.DrawString("Αιθ.", font12Plain, Brushes.Black, rectF, sf)
            x = x + rectF.Width

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            rectF = New RectangleF(x, y, w5, 30)
            e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
            e.Graphics.DrawString("Υπεύθυνοι", font12Plain, Brushes.Black, rectF, sf)
            x = x + rectF.Width
        End If
        ' Description-only layout. The name column is 170 wide and the description takes the rest:
        ' 727 - 170 = 557 on A4.
        If Include_Description = True And Include_SrudentCount = False And Include_Teachers = False And Include_Class = False Then
            w1 = 170
            w2 = e.MarginBounds.Width - w1
            x = e.MarginBounds.Left
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            rectF = New RectangleF(x, y, w1, 30)
            e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
            e.Graphics.DrawString("Όμιλος", font12Plain, Brushes.Black, rectF, sf)
            x = x + rectF.Width

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            rectF = New RectangleF(x, y, w2, 30)
            e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
            e.Graphics.DrawString("Περιγραφή", font12Plain, Brushes.Black, rectF, sf)
            x = x + rectF.Width
        End If

        ' Layout without a description. The name column absorbs the freed space: 727 - 300 - 40 -
        ' 60 = 327. The student-count column widens to 40.
        If Include_Description = False And Include_SrudentCount = True And Include_Teachers = True And Include_Class = True Then
            w4 = 60
            w3 = 40
            w5 = 300
            w1 = e.MarginBounds.Width - w5 - w3 - w4

            x = e.MarginBounds.Left
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            rectF = New RectangleF(x, y, w1, 30)
            e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
            e.Graphics.DrawString("Όμιλος", font12Plain, Brushes.Black, rectF, sf)
            x = x + rectF.Width


            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            rectF = New RectangleF(x, y, w3, 30)
            e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
            e.Graphics.DrawString("Πλ.", font12Plain, Brushes.Black, rectF, sf)
            x = x + rectF.Width


            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            rectF = New RectangleF(x, y, w4, 30)
            e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
            e.Graphics.DrawString("Αιθ.", font12Plain, Brushes.Black, rectF, sf)
            x = x + rectF.Width

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            rectF = New RectangleF(x, y, w5, 30)
            e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
            e.Graphics.DrawString("Υπεύθυνοι", font12Plain, Brushes.Black, rectF, sf)
            x = x + rectF.Width
        End If
        ' rectF is the last rectangle drawn: a 30-high heading cell, or the 22-high title when no
        ' heading block matched.
        y = y + rectF.Height


        ' Only clubs that are both Enabled and Approved, sorted by name. The queries are deferred,
        ' so they run again over tblClubs_ on every page.
        Dim q0 = From tc As DataRow In tblClubs_ Where tc.Item("Enabled") And tc.Item("Approved")
        Dim q1 = From tc As DataRow In q0 Order By tc.Item("Name")
        Dim q2 = From tc As DataRow In q1 Select tblClubsID = tc.Item("tblClubsID"), Name = tc.Item("Name"), Descr = tc.Item("Descr"), ClubRoom = tc.Item("ClubRoom")

        ' In the description-only layout, Locked clubs are also left out of the list.
        If Include_Description = True And Include_SrudentCount = False And Include_Teachers = False And Include_Class = False Then
            Dim q00 = From tc As DataRow In tblClubs_ Where tc.Item("Enabled") And tc.Item("Approved") And Not tc.Item("Locked")
            Dim q01 = From tc As DataRow In q00 Order By tc.Item("Name")
            q2 = From tc As DataRow In q01 Select tblClubsID = tc.Item("tblClubsID"), Name = tc.Item("Name"), Descr = tc.Item("Descr"), ClubRoom = tc.Item("ClubRoom")
        End If

        ' icount counts every club from the start of the list on each page. Rows whose index is
        ' below LastRec are skipped, so each page walks through the already-printed clubs again
        ' without drawing them.
        Dim icount As Integer = 0
        For Each ts In q2
            If LastRec <= icount Then 'we use this statement after the new page is created (Printed) icount starts from 0

                ' Teachers are matched on ClubsID. Students are matched by comparing their club
                ' field with the club id converted to a string.
                Dim q3 = From ct As DataRow In tblClubsTeachers_ Where ct.Item("ClubsID") = ts.tblClubsID Select TeacherName = ct.Item("TeacherName"), Supervisor = ct.Item("Supervisor")
                Dim q4 = From cs As DataRow In tblClubsStudents_ Where cs.Item("club") = CStr(ts.tblClubsID) Select cs
                Dim StudCount As Integer = q4.Count
                ' Row height starts at 110, or 44 when there is no description but both student
                ' count and teachers are shown. With teachers shown, each name needs 22, so six
                ' teachers give 132, which is more than 110.
                Dim rowheight As Integer = 110
                If Include_Description = False And Include_SrudentCount = True And Include_Teachers = True Then
                    rowheight = 44
                End If
                If Include_Teachers = True Then
                    rowheight = Math.Max(rowheight, q3.Count * 22)          '=3*22=66px
                End If
                ' If the row would cross the bottom margin, it is left for the next page. LastRec
                ' stores its index, so the next PrintPage call skips everything before it and
                ' draws this club first.
                If y + rowheight > e.MarginBounds.Bottom Then
                    '------------------------------------------------------------------------------new page setings
                    e.HasMorePages = True
                    LastRec = icount
                    Return
                End If

                x = e.MarginBounds.Left
                sf.Alignment = StringAlignment.Near
                ' FORMAT STRING: (x, y, X margin width, height) 
                rectF = New RectangleF(x, y, e.MarginBounds.Width, rowheight)
                e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)

                x = e.MarginBounds.Left
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center
                rectF = New RectangleF(x, y, w1, rowheight)
                e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                e.Graphics.DrawString(ts.Name, font12Plain, Brushes.Black, rectF, sf)
                x = x + rectF.Width


                ' The cell sequence mirrors the heading row. x advances only for columns whose
                ' flag is set, so disabled columns take no space.
                If Include_Description = True Then
                    sf.Alignment = StringAlignment.Near
                    sf.LineAlignment = StringAlignment.Center
                    rectF = New RectangleF(x, y, w2, rowheight)
                    e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                    e.Graphics.DrawString(ts.Descr, font12Plain, Brushes.Black, rectF, sf)
                    x = x + rectF.Width
                End If


                If Include_SrudentCount = True Then
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Center
                    rectF = New RectangleF(x, y, w3, rowheight)
                    e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                    ' The integer count is converted to text implicitly when it is passed to
                    ' DrawString.
                    e.Graphics.DrawString(StudCount, font12Plain, Brushes.Black, rectF, sf)
                    x = x + rectF.Width
                End If

                If Include_Class = True Then

                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Center
                    rectF = New RectangleF(x, y, w4, rowheight)
                    e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                    e.Graphics.DrawString(ts.ClubRoom, font12Plain, Brushes.Black, rectF, sf)
                    x = x + rectF.Width
                End If


                If Include_Teachers = True Then
                    ' One line per teacher, with an asterisk after supervisors. The vbCrLf keeps
                    ' each name on its own line inside the cell.
                    Dim Teachers As String = ""
                    For Each ct In q3
                        Teachers = Teachers + ct.TeacherName & (If(ct.Supervisor, "*", "") + vbCrLf)
                    Next
                    sf.Alignment = StringAlignment.Near
                    sf.LineAlignment = StringAlignment.Center
                    rectF = New RectangleF(x, y, w5, rowheight)
                    e.Graphics.DrawRectangle(PenClass, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                    e.Graphics.DrawString(Teachers, font12Plain, Brushes.Black, rectF, sf)
                    x = x + rectF.Width
                End If
                ' The last cell drawn is rowheight tall, so y moves down by exactly one row.
                y = y + rectF.Height
            End If
            icount = icount + 1
        Next
        ' Reached only after every club fits. Resetting LastRec lets a later render of the same
        ' document, such as printing from the preview, start again at the first club.
        LastRec = 0
        Finally
            ' Runs on every exit path, including the early Exit Sub when Settings is empty and the
            ' Return at a page break.
            DisposeAll(fontSchools, font20Plain, font20Bold, font20Underline, font12Bold, font12Underline, font12Plain, font14Plain, font14Bold, font14Underline, font10Plain, font10Bold, font10ItalicBold, fontStudHeaders, fontStudentsStudName, fontStudents, fontStudentsComments)
            sf.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The flags choose the layout in PrintNameDescr_PrintPage. This item omits the description,
    ''' which gives the 44-high rows and the wider name column.
    ''' </summary>
    Private Sub MsPrint_Clubs_ClubCountTeachers_Click(sender As Object, e As EventArgs) Handles msPrint_Clubs_ClubCountTeachers.Click
        Include_Teachers = True
        Include_Description = False
        Include_SrudentCount = True
        Include_Class = True
        ClubsPrint()
    End Sub
    ''' <summary>
    ''' Turns on all four columns, which selects the 150/310/30/60/remainder layout with 110-high
    ''' rows.
    ''' </summary>
    Private Sub MsPrint_Clubs_All_Click(sender As Object, e As EventArgs) Handles msPrint_Clubs_All.Click
        Include_Teachers = True
        Include_Description = True
        Include_SrudentCount = True
        Include_Class = True
        ClubsPrint()
    End Sub
    ''' <summary>
    ''' Saves the room chosen in the combo to the club selected in the grid. Without a current row,
    ''' the id stays -1 and the update is cancelled with a message.
    ''' </summary>
    Private Sub CmbRooms_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRooms.SelectedIndexChanged
        Dim sqlText As String

        Dim tblClubsID As Integer = -1
        If Not IsNothing(dgvClubNames.CurrentRow) Then
            tblClubsID = CType(dgvClubNames.CurrentRow.Cells("tblClubsID").Value, Integer)
        End If
        If tblClubsID = -1 Then
            MsgBox("Δεν έχετε επιλέξει όμιλο", MsgBoxStyle.OkOnly, "Ακύρωση")
            Exit Sub
        End If

        ' Single quotes in the room text are doubled so they stay inside the SQL string literal.
        ' For example, a name with one apostrophe is written with two.
        sqlText = "Update tblClubs SET ClubRoom = '" & cmbRooms.Text.Replace("'", "''") & "' WHERE tblClubsID=" & tblClubsID
        RunSqlAccessR(sqlText, -10, 0)
    End Sub

    ''' <summary>
    ''' Copies the club, teacher, student and registration tables into their cached form before
    ''' printing, so every page works from the same snapshot.
    ''' </summary>
    Private Sub PrintClubCatalogues(PrintWhat As String, stClub As String)
        CopyTabletblClubs_()
        CopyTabletblClubsTeachers_()
        CopyTabletblClubsStudents_()
        CopyTabletblRegistration_Students()

        ' Slot 0 holds the mode and slot 1 the section label. The "_All" modes store a fixed label
        ' covering all sections. An unrecognised PrintWhat leaves both slots at their previous
        ' values.
        Select Case PrintWhat
            Case "Pesence"
                PrintClubCatalogues_Settings(0) = "Pesence"
                PrintClubCatalogues_Settings(1) = stClub
            Case "Catalogue"
                PrintClubCatalogues_Settings(0) = "Catalogue"
                PrintClubCatalogues_Settings(1) = stClub
            Case "Pesence_All"
                PrintClubCatalogues_Settings(0) = "Pesence_All"
                PrintClubCatalogues_Settings(1) = "Όλα τα τμήματα"
            Case "Catalogue_All"
                PrintClubCatalogues_Settings(0) = "Catalogue_All"
                PrintClubCatalogues_Settings(1) = "Όλα τα τμήματα"
        End Select

        Dim strsql As String
        strsql = "SELECT clubs_doNOTprintAM FROM Settings"
        Dim dt As DataTable = RunSqlAccessR(strsql, -10, 0)
        ' A missing Settings row or a NULL leaves the field at its previous value, which is
        ' False only until a non-null setting has been read.
        If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0).Item("clubs_doNOTprintAM")) Then clubs_doNOTprintAM = dt.Rows(0).Item("clubs_doNOTprintAM")       'Empty rows are considered as False


        ' Printing starts only after the settings array and clubs_doNOTprintAM have been set for
        ' this job.
        PrintClubCatalogues_Print()

    End Sub

    ''' <summary>
    ''' PrintBackPage is cleared before each student job, so a value left from an earlier job does
    ''' not carry over.
    ''' </summary>
    Private Sub PrintStudentCatalogues(PrintWhat As String, stClass As String)
        CopyTabletblClubs_()
        CopyTabletblClubsTeachers_()
        CopyTabletblClubsStudents_()
        PrintBackPage = False

        ' Only "Choose" and "Choose_All" are handled. Any other value keeps the settings from the
        ' previous run.
        Select Case PrintWhat
            Case "Choose"
                PrintStudentCatalogues_Settings(0) = "Choose"
                PrintStudentCatalogues_Settings(1) = stClass
            Case "Choose_All"
                PrintStudentCatalogues_Settings(0) = "Choose_All"
                PrintStudentCatalogues_Settings(1) = "Όλα τα τμήματα"
        End Select

        Dim strsql As String
        strsql = "SELECT clubs_doNOTprintAM FROM Settings"
        ' Row 0 is read without checking the row count, so the Settings table must return at least
        ' one row here.
        Dim dt As DataTable = RunSqlAccessR(strsql, -10, 0)
        If Not IsDBNull(dt.Rows(0).Item("clubs_doNOTprintAM")) Then clubs_doNOTprintAM = dt.Rows(0).Item("clubs_doNOTprintAM")       'Empty rows are considered as False

        PrintStudentCatalogues_Print()

    End Sub

    ''' <summary>
    ''' Same paper, margin and dialog handling as PrintAllClubsNameDescr. This version also resets
    ''' LastRec2, so both resume counters start at zero, and it routes pages to
    ''' PrintClubCatalogues_PrintPage.
    ''' </summary>
    Private Sub PrintClubCatalogues_Print()
        PageNo = 1
        LastRec = 0
        LastRec2 = 0
        Dim Print As New Printing.PrintDocument

        AddHandler Print.PrintPage, AddressOf PrintClubCatalogues_PrintPage
        Dim PrinterDialog As New PrintDialog
        Print.DefaultPageSettings.Landscape = False
        For i As Integer = 0 To Print.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If Print.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                Print.DefaultPageSettings.PaperSize = Print.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        Print.DefaultPageSettings.Margins.Left = 50
        Print.DefaultPageSettings.Margins.Right = 50
        Print.DefaultPageSettings.Margins.Top = 50
        Print.DefaultPageSettings.Margins.Bottom = 50

        PrinterDialog.Document = Print
        Dim result As DialogResult = PrinterDialog.ShowDialog()
        ' After the dialog, A4 is looked up again in the chosen printer's sizes. A result other
        ' than OK opens the preview instead.
        If result = DialogResult.OK Then
            For i As Integer = 0 To Print.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If Print.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                    Print.DefaultPageSettings.PaperSize = Print.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                    Exit For
                End If
            Next
            Print.Print()
        Else
            Dim printpreview As New PrintPreviewDialog
            printpreview.Document = Print
            printpreview.ShowDialog()
            printpreview.Dispose()
        End If
    End Sub
End Class
