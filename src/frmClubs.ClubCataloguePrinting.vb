' Prints lists of the students in school clubs as the page handler of a print job, which calls it
' once for each page. Each call draws the school name and year from the Settings table and builds
' the club list from PrintClubCatalogues_Settings. It then draws a bordered table for the current
' club, followed by the club's teachers with signature lines. The table's last three columns are
' either blank, for marking presence, or filled with three mobile numbers per student. Position
' across pages is kept outside the method in LastRec (club index), LastRec2 (last student row
' printed) and PageNo. The handler sets e.HasMorePages and returns to continue, then returns these
' to 0, 0 and 1 as it finishes, so a new job needs them at those values.
Imports Melvirel.MyModule

Partial Public Class frmClubs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Coordinates come from e.MarginBounds, which PrintPageEventArgs gives in hundredths of an
    ''' inch, so the fixed widths below (30, 50, 60, 90, 200 and so on) use that unit. gap is the
    ''' running x position and row the running y position; each cell is drawn at (gap, row), after
    ''' which gap or row advances by the cell's width or height.
    ''' </summary>
    Private Sub PrintClubCatalogues_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        Dim gap As Single = e.MarginBounds.Left

        'Default Font Settings
        Dim font_size As Integer = 12
        Dim font_family As String = "Arial"
        Dim font_style As FontStyle = FontStyle.Regular
        Dim font_style_bold As FontStyle = FontStyle.Bold
        Dim font_style_underline As FontStyle = FontStyle.Bold Or FontStyle.Underline

        Dim row As Single = e.MarginBounds.Top
        Dim rectF As New RectangleF
        Dim rowHeight As Single = 0.0!

        'Fonts
        Dim fontHeaderSchoolname = New System.Drawing.Font(font_family, font_size, font_style_bold)
        Dim fontHeaderSchoolnameX As New System.Drawing.Font("Arial", 18, System.Drawing.FontStyle.Regular)
        Dim fontHeaderSchoolnameXb As New System.Drawing.Font("Arial", 18, System.Drawing.FontStyle.Bold)
        Dim fontHeaderSchoolnameXu As New System.Drawing.Font("Arial", 18, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline)
        Dim fontHeaderCatalogueTitleB As New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Bold)
        Dim fontHeaderCatalogueTitleU As New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline)
        Dim fontHeaderTableTitle As New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Regular)

        Dim fontTableHeaderTitle As New System.Drawing.Font("Arial", 14, System.Drawing.FontStyle.Regular)
        Dim fontTableHeaderTitleB As New System.Drawing.Font("Arial", 14, System.Drawing.FontStyle.Bold)
        Dim fontTableHeaderTitleU As New System.Drawing.Font("Arial", 14, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline)

        Dim fontTableTitle As New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Regular)
        Dim fontTableTitleB As New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold)
        Dim fontTableTitleBi As New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic)


        Dim fontDocTitle = New System.Drawing.Font(font_family, font_size + 10, font_style_underline)
        Dim fontCatalogueTitle = New System.Drawing.Font(font_family, font_size, font_style_underline)
        Dim fontTableHeaderTitle0 = New System.Drawing.Font(font_family, font_size, font_style)
        Dim fontTableTitle0 = New System.Drawing.Font(font_family, font_size - 3, font_style)

        ' Brushes.Black and Pens.Black are shared stock objects, so the Finally block does not
        ' dispose them, unlike the fonts.
        Dim BlackBrush As Brush = Brushes.Black
        Dim BlackPen As Pen = System.Drawing.Pens.Black

        Dim NumberOftables As Integer = 1

        ' One StringFormat serves every cell, so Alignment and LineAlignment are set again before
        ' each draw. LineLimit with EllipsisCharacter trimming shows only whole lines and ends
        ' overflowing text with an ellipsis, rather than letting it spill into the next cell.
        Dim NewLine As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
        NewLine.Trimming = StringTrimming.EllipsisCharacter
        NewLine.LineAlignment = StringAlignment.Center

        Try

        ' er splits the margin width into 48 units, rounded by CInt: the school cell takes 32
        ' units, the year cell 16 and the club title 48. For a margin width of 624, er is 13,
        ' giving cells of 416 and 208.
        Dim er As Integer = CInt(e.MarginBounds.Width / 48) 'Ena flexible parameter gia to megethos twn stoixeiwn. Eksartatai apo to Width tis Selidas

        Dim Cmd As String
        Cmd = "SELECT SchoolName, SchoolYear FROM Settings"
        ' Only the first returned row is read, for both the school name and the year.
        Dim dt As DataTable = RunSqlAccessR(Cmd, -10, 0)

        ' Exit Sub leaves HasMorePages unset, so the print job stops after this page; the Finally
        ' block still disposes the fonts.
        If dt.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." + vbCrLf +
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε",
                   MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        NewLine.Alignment = StringAlignment.Near
        ' Header cells are 22 high, while the table cells below are 30.
        rectF = New RectangleF(gap, row, 32 * er, 22)
        e.Graphics.DrawString("ΣΧΟΛΕΙΟ: " & dt.Rows(0)("SchoolName"),
                              fontTableTitle, Brushes.Black,
                              rectF, NewLine)

        ' The year cell starts where the school cell ends and is right-aligned, so the two share
        ' one line across the page.
        gap = gap + rectF.Width

        NewLine.Alignment = StringAlignment.Far
        rectF = New RectangleF(gap, row, 16 * er, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dt.Rows(0)("SchoolYear"),
                              fontTableTitle, Brushes.Black,
                              rectF, NewLine)

        row += rectF.Height

        row += rectF.Height 'Mia seira gia na afisoume to "Kentriko Titlo"

        ' The mode in PrintClubCatalogues_Settings(0) decides which clubs are printed and what the
        ' three trailing columns show. "Pesence" modes leave them blank and "Catalogue" modes fill
        ' them with mobile numbers. Any other value leaves BigList as Nothing, and the handler
        ' stops before drawing a table.
        Dim BigList() As String = Nothing
        ' The single-club modes take the club name from PrintClubCatalogues_Settings(1).
        If PrintClubCatalogues_Settings(0) = "Pesence" Or PrintClubCatalogues_Settings(0) = "Catalogue" Then
            ReDim BigList(0)
            BigList(0) = PrintClubCatalogues_Settings(1)
        ElseIf PrintClubCatalogues_Settings(0) = "Pesence_All" Or PrintClubCatalogues_Settings(0) = "Catalogue_All" Then
            ' For the _All modes the list holds each distinct non-empty name of an enabled and
            ' approved club, sorted by name. If no club qualifies, BigList stays Nothing.
            Dim clubNames As List(Of Object) = (From sc In tblClubs_
                                                Order By sc!Name
                                                Where sc!Name <> "" And sc!Enabled And sc!Approved
                                                Select sc!Name).Distinct.ToList
            For Each clubName As Object In clubNames
                If IsNothing(BigList) Then
                    ReDim BigList(0)
                    BigList(0) = CStr(clubName)
                Else
                    ' ReDim Preserve grows the array by one and keeps the earlier names, so the
                    ' new name goes into the last slot; for three clubs the length goes 1, 2, 3.
                    ReDim Preserve BigList(BigList.Length)
                    BigList(BigList.Length - 1) = CStr(clubName)
                End If
            Next clubName
        End If

        Dim i As Integer

        'Start Print
        If BigList Is Nothing Then Exit Sub
        ' i counts clubs in BigList order and is compared with LastRec to find the club that
        ' belongs to this page.
        i = 0
        For Each itm In BigList
            Dim dgp As String = itm
            ' Clubs before index LastRec were finished on earlier pages and are skipped. Only the
            ' club at index LastRec is drawn, because the check after it ends the page. Example:
            ' with LastRec at 2, indexes 0 and 1 are skipped and index 2 is drawn.
            If Not LastRec > i Then

                gap = e.MarginBounds.Left
                NewLine.Alignment = StringAlignment.Center
                ' The club title spans all 48 units of er, centred, so it sits in the middle of
                ' the margin width.
                rectF = New RectangleF(gap, row, 48 * er, 30)
                e.Graphics.DrawString("ΚΑΤΑΛΟΓΟΣ ΜΑΘΗΤΩΝ ΟΜΙΛΟΥ " & dgp,
                              fontHeaderCatalogueTitleU, Brushes.Black,
                              rectF, NewLine)

                row += rectF.Height

                ' The second advance of 30 leaves an empty line between the club title and the
                ' column titles.
                row += rectF.Height

                Dim AAwidth As Integer = 30
                Dim AMwidth As Integer = 50
                Dim Tmimawidth As Integer = 60
                Dim Phone1width As Integer = 90
                Dim Phone2width As Integer = 90
                Dim Phone3width As Integer = 90
                ' The name column takes the margin width left after the six fixed columns, which
                ' total 410; a margin width of 650 gives 240.
                Dim Onomwidth As Integer = e.MarginBounds.Width - AAwidth - AMwidth - Tmimawidth - Phone1width - Phone2width - Phone3width

                'Titlos Pinaka
                gap = e.MarginBounds.Left
                NewLine.Alignment = StringAlignment.Center
                NewLine.LineAlignment = StringAlignment.Center
                ' Columns run ΑΑ, Τμήμα, ΑΜ, name, then three 90-wide columns whose titles depend
                ' on the mode. The data rows below must keep the same order and widths so that
                ' their cells line up under these titles.
                rectF = New RectangleF(gap, row, AAwidth, 30)
                e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                e.Graphics.DrawString("ΑΑ",
                              fontHeaderTableTitle, Brushes.Black,
                              rectF, NewLine)

                gap += rectF.Width
                NewLine.Alignment = StringAlignment.Center
                NewLine.LineAlignment = StringAlignment.Center
                rectF = New RectangleF(gap, row, Tmimawidth, 30)
                e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                e.Graphics.DrawString("Τμήμα",
                              fontHeaderTableTitle, Brushes.Black,
                              rectF, NewLine)

                gap += rectF.Width
                NewLine.Alignment = StringAlignment.Center
                NewLine.LineAlignment = StringAlignment.Center
                rectF = New RectangleF(gap, row, AMwidth, 30)
                e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                e.Graphics.DrawString("ΑΜ",
                              fontHeaderTableTitle, Brushes.Black,
                              rectF, NewLine)


                gap += rectF.Width
                NewLine.Alignment = StringAlignment.Center
                NewLine.LineAlignment = StringAlignment.Center
                rectF = New RectangleF(gap, row, Onomwidth, 30)
                e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                e.Graphics.DrawString("Ονοματεπώνυμο",
                              fontHeaderTableTitle, Brushes.Black,
                              rectF, NewLine)

                gap += rectF.Width
                ' In the presence modes the three trailing header cells have empty titles, leaving
                ' boxes to be marked by hand on every row.
                If PrintClubCatalogues_Settings(0) = "Pesence" Or PrintClubCatalogues_Settings(0) = "Pesence_All" Then
                    NewLine.Alignment = StringAlignment.Center
                    NewLine.LineAlignment = StringAlignment.Center
                    rectF = New RectangleF(gap, row, Phone1width, 30)
                    e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                    e.Graphics.DrawString("",
                                  fontHeaderTableTitle, Brushes.Black,
                                  rectF, NewLine)

                    gap += rectF.Width
                    NewLine.Alignment = StringAlignment.Center
                    NewLine.LineAlignment = StringAlignment.Center
                    rectF = New RectangleF(gap, row, Phone2width, 30)
                    e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                    e.Graphics.DrawString("",
                                  fontHeaderTableTitle, Brushes.Black,
                                  rectF, NewLine)

                    gap += rectF.Width
                    NewLine.Alignment = StringAlignment.Center
                    NewLine.LineAlignment = StringAlignment.Center
                    rectF = New RectangleF(gap, row, Phone3width, 30)
                    e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                    e.Graphics.DrawString("",
                                  fontHeaderTableTitle, Brushes.Black,
                                  rectF, NewLine)
                    ' row moves down only inside these mode branches. The four mode values tested
                    ' here are the only ones that reach this point, because any other value leaves
                    ' BigList as Nothing.
                    row += rectF.Height
                Else
                    If PrintClubCatalogues_Settings(0) = "Catalogue" Or PrintClubCatalogues_Settings(0) = "Catalogue_All" Then
                        NewLine.Alignment = StringAlignment.Center
                        NewLine.LineAlignment = StringAlignment.Center
                        rectF = New RectangleF(gap, row, Phone1width, 30)
                        e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                        e.Graphics.DrawString("Κιν. Μαθ.",
                                      fontHeaderTableTitle, Brushes.Black,
                                      rectF, NewLine)

                        gap += rectF.Width
                        NewLine.Alignment = StringAlignment.Center
                        NewLine.LineAlignment = StringAlignment.Center
                        rectF = New RectangleF(gap, row, Phone2width, 30)
                        e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                        e.Graphics.DrawString("Κιν. Πατ.",
                                      fontHeaderTableTitle, Brushes.Black,
                                      rectF, NewLine)

                        gap += rectF.Width
                        NewLine.Alignment = StringAlignment.Center
                        NewLine.LineAlignment = StringAlignment.Center
                        rectF = New RectangleF(gap, row, Phone3width, 30)
                        e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                        e.Graphics.DrawString("Κιν. Μητ.",
                                      fontHeaderTableTitle, Brushes.Black,
                                      rectF, NewLine)
                        row += rectF.Height
                    End If
                End If

                '****************************************************************************
                'TABLE
                '****************************************************************************
                'Values
                Dim tblClubsStudentsTitle = (From tc In tblClubs_
                                             Where tc!Name = dgp).Select(Function(tc) CStr(tc!tblClubsID))

                ' Students are joined on StudentID to enrolments whose club value is among the IDs
                ' of every tblClubs_ row with this club's name, so rows sharing a name pool their
                ' students. The result is ordered by class, then last name, then first name.
                Dim qry = From cs In tblClubsStudents_
                          Join st In Students_ On cs.Field(Of Integer)("StudentID") Equals st.Field(Of Integer)("StudentID")
                          Where tblClubsStudentsTitle.Contains(cs!club)
                          Order By st.Field(Of String)("Class"), st.Field(Of String)("LastName"), st.Field(Of String)("FirstName")
                          Select AM = st.Field(Of Integer)("AM"),
                                 LastName = st.Field(Of String)("LastName"),
                                 FirstName = st.Field(Of String)("FirstName"),
                                 [Class] = st.Field(Of String)("Class")

                ' The rows are copied into a DataTable so the drawing loop can read cells by
                ' column name and use Rows.Count in the page-break test.
                Dim dtStudents As New DataTable
                dtStudents.Columns.Add("AM", GetType(Integer))
                dtStudents.Columns.Add("Επώνυμο", GetType(String))
                dtStudents.Columns.Add("Όνομα", GetType(String))
                dtStudents.Columns.Add("Τμήμα", GetType(String))
                dtStudents.Columns.Add("Κινητό Μαθ.", GetType(String))
                dtStudents.Columns.Add("Κινητό Πατ.", GetType(String))
                dtStudents.Columns.Add("Κινητό Μητ.", GetType(String))

                For Each stu In qry
                    Dim newRow As DataRow = dtStudents.NewRow
                    newRow("AM") = stu.AM
                    newRow("Επώνυμο") = stu.LastName
                    newRow("Όνομα") = stu.FirstName
                    newRow("Τμήμα") = stu.[Class]
                    ' Phone numbers are looked up only in the catalogue modes; in presence modes
                    ' the three phone cells stay unset and are never drawn. The first
                    ' tblRegistration_Students row with the student's AM supplies the numbers, and
                    ' a student with no such row gets empty strings.
                    If PrintClubCatalogues_Settings(0) = "Catalogue" Or PrintClubCatalogues_Settings(0) = "Catalogue_All" Then
                        Dim phones = (From sr In tblRegistration_Students
                                      Where sr!AM = stu.AM
                                      Select StMobNo = sr!StMobNo,
                                             F_MobPhone = sr!F_MobPhone,
                                             M_MobPhone = sr!M_MobPhone,
                                             DefaultTel = sr!DefaultTel).ToList
                        If phones.Count > 0 Then
                            newRow("Κινητό Μαθ.") = phones(0).StMobNo
                            newRow("Κινητό Πατ.") = phones(0).F_MobPhone
                            newRow("Κινητό Μητ.") = phones(0).M_MobPhone
                        Else
                            newRow("Κινητό Μαθ.") = ""
                            newRow("Κινητό Πατ.") = ""
                            newRow("Κινητό Μητ.") = ""
                        End If
                    End If
                    dtStudents.Rows.Add(newRow)
                Next

                ' LastRec_ is the row's 1-based position in this club's list and is printed in the
                ' ΑΑ column. Numbering therefore continues across pages: 26, 27 and so on after a
                ' break at 25.
                Dim LastRec_ As Integer = 0

                For Each row_ As DataRow In dtStudents.Rows
                    LastRec_ += 1
                    ' Rows up to LastRec2 were printed on earlier pages and are skipped, while
                    ' LastRec_ still counts them so the numbering and the page test stay correct.
                    If LastRec2 < LastRec_ Then

                        'Strart Table Y
                        gap = e.MarginBounds.Left
                        NewLine.Alignment = StringAlignment.Near
                        NewLine.LineAlignment = StringAlignment.Center
                        rectF = New RectangleF(gap, row, AAwidth, 30)
                        e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                        e.Graphics.DrawString(CStr(LastRec_),
                                              fontHeaderTableTitle, Brushes.Black,
                                              rectF, NewLine)

                        gap += rectF.Width
                        NewLine.Alignment = StringAlignment.Center
                        NewLine.LineAlignment = StringAlignment.Center
                        rectF = New RectangleF(gap, row, Tmimawidth, 30)
                        e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                        e.Graphics.DrawString(row_("Τμήμα"),
                                              fontHeaderTableTitle, Brushes.Black,
                                              rectF, NewLine)

                        gap += rectF.Width
                        NewLine.Alignment = StringAlignment.Near
                        NewLine.LineAlignment = StringAlignment.Center
                        rectF = New RectangleF(gap, row, AMwidth, 30)
                        e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                        ' When clubs_doNOTprintAM is set, the ΑΜ box is still drawn but left
                        ' empty, so the table keeps its shape.
                        If Not clubs_doNOTprintAM Then e.Graphics.DrawString(row_("AM"),
                                              fontHeaderTableTitle, Brushes.Black,
                                              rectF, NewLine)

                        gap += rectF.Width
                        NewLine.Alignment = StringAlignment.Near
                        NewLine.LineAlignment = StringAlignment.Center
                        rectF = New RectangleF(gap, row, Onomwidth, 30)
                        e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                        e.Graphics.DrawString(row_("Επώνυμο") & " " & row_("Όνομα"),
                                              fontHeaderTableTitle, Brushes.Black,
                                              rectF, NewLine)

                        gap += rectF.Width
                        If PrintClubCatalogues_Settings(0) = "Pesence" Or PrintClubCatalogues_Settings(0) = "Pesence_All" Then
                            NewLine.Alignment = StringAlignment.Center
                            NewLine.LineAlignment = StringAlignment.Center
                            rectF = New RectangleF(gap, row, Phone1width, 30)
                            e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                            e.Graphics.DrawString("",
                                              fontHeaderTableTitle, Brushes.Black,
                                              rectF, NewLine)

                            gap += rectF.Width
                            NewLine.Alignment = StringAlignment.Center
                            NewLine.LineAlignment = StringAlignment.Center
                            rectF = New RectangleF(gap, row, Phone2width, 30)
                            e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                            e.Graphics.DrawString("",
                                              fontHeaderTableTitle, Brushes.Black,
                                              rectF, NewLine)

                            gap += rectF.Width
                            NewLine.Alignment = StringAlignment.Center
                            NewLine.LineAlignment = StringAlignment.Center
                            rectF = New RectangleF(gap, row, Phone3width, 30)
                            e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                            e.Graphics.DrawString("",
                                              fontHeaderTableTitle, Brushes.Black,
                                              rectF, NewLine)
                            row += rectF.Height
                        Else
                            If PrintClubCatalogues_Settings(0) = "Catalogue" Or PrintClubCatalogues_Settings(0) = "Catalogue_All" Then
                                NewLine.Alignment = StringAlignment.Center
                                NewLine.LineAlignment = StringAlignment.Center
                                rectF = New RectangleF(gap, row, Phone1width, 30)
                                e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                                ' ToString turns a DBNull cell into an empty string, so a missing
                                ' number draws as a blank cell.
                                e.Graphics.DrawString(row_("Κινητό Μαθ.").ToString(),
                                              fontHeaderTableTitle, Brushes.Black,
                                              rectF, NewLine)

                                gap += rectF.Width
                                NewLine.Alignment = StringAlignment.Center
                                NewLine.LineAlignment = StringAlignment.Center
                                rectF = New RectangleF(gap, row, Phone2width, 30)
                                e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                                e.Graphics.DrawString(row_("Κινητό Πατ.").ToString(),
                                              fontHeaderTableTitle, Brushes.Black,
                                              rectF, NewLine)

                                gap += rectF.Width
                                NewLine.Alignment = StringAlignment.Center
                                NewLine.LineAlignment = StringAlignment.Center
                                rectF = New RectangleF(gap, row, Phone3width, 30)
                                e.Graphics.DrawRectangle(BlackPen, rectF.X, rectF.Y, rectF.Width, rectF.Height)
                                e.Graphics.DrawString(row_("Κινητό Μητ.").ToString(),
                                              fontHeaderTableTitle, Brushes.Black,
                                              rectF, NewLine)

                                row += rectF.Height
                            End If
                        End If

                        'Check for more pages
                        Const dtRowsPerPage As Integer = 25
                        ' A page breaks after every 25 rows. The second test asks whether rows
                        ' remain, so a list that ends on a page boundary ends on its page and
                        ' gets its signatures there. On
                        ' a continuation page the club title and column titles are drawn again,
                        ' because the club block reruns from the top.
                        If LastRec_ >= dtRowsPerPage * PageNo And
                        LastRec_ < dtStudents.Rows.Count Then
                            ' With 60 students, the first page reaches row 25, and 25 ≥ 25×1 while
                            ' 25 < 60, so LastRec2 becomes 25 and PageNo 2. The next call skips
                            ' rows 1–25 and breaks at 50. The third call prints rows 51–60; 60 is
                            ' below 75, so the loop ends and the signatures follow. Exiting here
                            ' skips the i += 1 below, so the next call draws this same club again.
                            LastRec2 = LastRec_
                            PageNo += 1
                            e.HasMorePages = True
                            Exit Sub
                        End If

                    End If
                Next

                ' This runs only after every row of the club is drawn. The reset makes the next
                ' club's rows start from 1 and its page count from 1.
                LastRec2 = 0
                PageNo = 1

                'Signature
                Dim qryG = From tct In tblClubsTeachers_
                           Join tc In tblClubs_ On tct!ClubsID Equals tc!tblClubsID
                           Where tc!Name = dgp
                           Order By tct!TeacherName
                           Select TeacherName = tct!TeacherName, Supervisor = tct!Supervisor

                ' The heading switches to the plural when the club has more than one teacher.
                Dim qry0 As String = "Υπεύθυνος Καθηγητής:"
                If qryG.Count > 1 Then
                    qry0 = "Υπεύθυνοι Καθηγητές:"
                End If
                gap = e.MarginBounds.Left
                NewLine.Alignment = StringAlignment.Near
                NewLine.LineAlignment = StringAlignment.Center
                rectF = New RectangleF(gap, row, 200, 30)
                e.Graphics.DrawString(qry0, fontHeaderTableTitle, Brushes.Black, rectF, NewLine)
                row += rectF.Height

                ' Each teacher gets one line: the name in a 300-wide cell, then a signature line
                ' in the 427-wide cell beside it. row advances after each line.
                For rr = 0 To qryG.Count - 1
                    gap = e.MarginBounds.Left
                    NewLine.Alignment = StringAlignment.Near
                    NewLine.LineAlignment = StringAlignment.Center
                    rectF = New RectangleF(gap, row, 300, 30)
                    ' A trailing "*" marks each teacher whose Supervisor value is true.
                    e.Graphics.DrawString(qryG(rr).TeacherName & If(CBool(qryG(rr).Supervisor), "*", ""), fontHeaderTableTitle, Brushes.Black, rectF, NewLine)
                    gap += rectF.Width
                    NewLine.Alignment = StringAlignment.Near
                    NewLine.LineAlignment = StringAlignment.Center
                    rectF = New RectangleF(gap, row, 427, 30)
                    e.Graphics.DrawString("Υπογραφή: ________________________________", fontHeaderTableTitle, Brushes.Black, rectF, NewLine)

                    row += rectF.Height
                Next
            End If
            ' The club just drawn is finished; the check below moves LastRec past it unless it was
            ' the last club in the list.
            i += 1
            ' Here i is past LastRec, so the next club's index is stored and another page is
            ' requested; each club therefore starts on a fresh page. When i equals BigList.Length,
            ' every club is done and the job ends. Example: three clubs with LastRec at 1; after
            ' index 1 is drawn, i becomes 2, 2 > 1 and 2 ≠ 3, so LastRec becomes 2.
            If i > LastRec And i <> BigList.Length Then
                LastRec = i
                e.HasMorePages = True
                Exit Sub
            End If
        Next
        ' This is reached only after the last club is drawn; setting LastRec back to 0 lets the
        ' next print job start from the first club.
        LastRec = 0
        Finally
            ' The Finally block runs on every exit from the Try, so the fonts and the StringFormat
            ' are released on each page. That includes each Exit Sub: missing settings, no club
            ' list, or a page break.
            fontHeaderSchoolname.Dispose()
            fontHeaderSchoolnameX.Dispose()
            fontHeaderSchoolnameXb.Dispose()
            fontHeaderSchoolnameXu.Dispose()
            fontHeaderCatalogueTitleB.Dispose()
            fontHeaderCatalogueTitleU.Dispose()
            fontHeaderTableTitle.Dispose()
            fontTableHeaderTitle.Dispose()
            fontTableHeaderTitleB.Dispose()
            fontTableHeaderTitleU.Dispose()
            fontTableTitle.Dispose()
            fontTableTitleB.Dispose()
            fontTableTitleBi.Dispose()
            fontDocTitle.Dispose()
            fontCatalogueTitle.Dispose()
            fontTableHeaderTitle0.Dispose()
            fontTableTitle0.Dispose()
            NewLine.Dispose()
        End Try
    End Sub
End Class
