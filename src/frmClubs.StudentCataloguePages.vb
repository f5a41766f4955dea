' Draws one printed page per call for the class student catalogues: a school name and school year
' header, then for one class a title, its responsible teacher, and a bordered table of students
' with their three choices and assigned club, padded with numbered empty rows up to 25. The
' form-level LastRec index decides which class lands on the page; the handler advances it and sets
' e.HasMorePages so the print engine calls it again for the next class. When
' ForcePrintClubCatalogue is set, PrintBackPage alternates so that each class page is followed by
' a page listing the active clubs. Student, enrolment, club and teacher-duty data come from the
' in-memory tables Students_, tblClubsStudents_, tblClubs_ and tblExtraDuties_, while the header
' is read from the Settings table through RunSqlAccessR. Option Strict Off is relied on, since
' Object items from data rows and Integer counters go straight into comparisons, concatenation and
' DrawString.
Option Strict Off
Partial Public Class frmClubs
    Inherits System.Windows.Forms.Form

#Region " Print Student Catalogues..."
    ''' <summary>
    ''' Every local, including X and Y, restarts on each call, so the only position carried from one
    ''' page to the next is held in LastRec and PrintBackPage, which this handler both reads and
    ''' writes.
    ''' </summary>
    Private Sub PrintStudentCatalogues_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim SQL As String
        Dim DT As DataTable

        ' X and Y are the drawing cursor inside the margins: each cell moves X right by its width,
        ' and each finished row moves Y down by its height.
        Dim X As Single = e.MarginBounds.Left
        Dim Y As Single = e.MarginBounds.Top
        Dim Rec As RectangleF
        Dim VerticalSpacer As Single = 0

        Dim FontSize As Integer = 12
        Dim FontInUse As String = "Arial"
        Dim NormalStyle As FontStyle = FontStyle.Regular
        Dim BoldStyle As FontStyle = FontStyle.Bold
        Dim UnderliningStyle As FontStyle = FontStyle.Bold Or FontStyle.Underline

        Dim BoldFont As New Font(FontInUse, FontSize, BoldStyle)
        Dim NormalStyle18 As New Font("Arial", 18, FontStyle.Regular)
        Dim BoldStyle18 As New Font("Arial", 18, FontStyle.Bold)
        Dim UnderliningStyle18 As New Font("Arial", 18, FontStyle.Bold Or FontStyle.Underline)
        Dim BoldStyle12 As New Font("Arial", 12, FontStyle.Bold)
        Dim Font_Underline As New Font("Arial", 12, FontStyle.Bold Or FontStyle.Underline)
        Dim Font_StringRegular As New Font("Arial", 12, FontStyle.Regular)
        Dim NormalStyle14 As New Font("Arial", 14, FontStyle.Regular)
        Dim BoldStyle14 As New Font("Arial", 14, FontStyle.Bold)
        Dim UnderliningStyle14 As New Font("Arial", 14, FontStyle.Bold Or FontStyle.Underline)
        Dim NormalStyle10 As New Font("Arial", 10, FontStyle.Regular)
        Dim BoldStyle10 As New Font("Arial", 10, FontStyle.Bold)
        Dim BoldItalicStyle10 As New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)
        Dim TitleFont As New Font(FontInUse, FontSize + 10, UnderliningStyle)
        Dim UnderlineFont As New Font(FontInUse, FontSize, UnderliningStyle)
        Dim RegularFont As New Font(FontInUse, FontSize, NormalStyle)
        Dim SmallFont As New Font(FontInUse, FontSize - 3, NormalStyle)

        Dim goBrush As Brush
        Dim PenBorders As Pen
        Dim Border As Integer
        Dim Format As StringFormat

        goBrush = Brushes.Black
        PenBorders = Pens.Black
        Border = 1
        ' One StringFormat is shared by every DrawString below. LineLimit shows only whole lines,
        ' and trimming ends clipped text with an ellipsis. Because Alignment is changed in place,
        ' each draw sets it again before use.
        Format = New StringFormat(StringFormatFlags.LineLimit) With {.Trimming = StringTrimming.EllipsisCharacter, _
                                                                     .LineAlignment = StringAlignment.Center}
        ' The Finally block runs on every exit, including the Exit Sub for missing settings and
        ' the ones for page breaks, so the fonts and the format are released on each call.
        Try

        ' Divides the printable width into 48 units for the header and the titles. The Double
        ' result is rounded to Integer, so a width of 650 gives 14 (from 13.54), and the 48 units
        ' then span 672, slightly past the right margin.
        Dim PageWidth As Integer = e.MarginBounds.Width / 48

        SQL = "SELECT SchoolName, SchoolYear FROM Settings"
        DT = RunSqlAccessR(SQL)
        ' With no Settings row, nothing beyond this point is drawn and no further page is
        ' requested. The message asks the user to set the school name and school year in the
        ' administrator settings and try again.
        If DT.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf &
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε",
                   MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        Format.Alignment = StringAlignment.Near
        ' The school name gets 32 of the 48 units, left-aligned, and the school year gets the
        ' remaining 16, right-aligned, both on one 22-high line.
        Rec = New RectangleF(X, Y, 32 * PageWidth, 22)
        e.Graphics.DrawString("ΣΧΟΛΕΙΟ: " & DT.Rows(0).Item("SchoolName"), NormalStyle10, Brushes.Black, Rec, Format)
        X = X + Rec.Width
        Format.Alignment = StringAlignment.Far
        Rec = New RectangleF(X, Y, 16 * PageWidth, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & DT.Rows(0).Item("SchoolYear"), NormalStyle10, Brushes.Black, Rec, Format)
        Y = Y + Rec.Height

        ' The second advance leaves an empty 22-high line between the header and the class title.
        Y = Y + Rec.Height

        ' Starts as an empty array rather than Nothing, so the loop below grows it with ReDim
        ' Preserve from length 0. If the first setting is neither "Choose" nor "Choose_All", the
        ' array stays empty and only the header is printed.
        Dim SelectedClasses() As String = New String() {}

        ' "Choose" prints only the single class held in the second setting.
        If PrintStudentCatalogues_Settings(0) = "Choose" Then
            ReDim SelectedClasses(0)
            SelectedClasses(0) = PrintStudentCatalogues_Settings(1)
        ElseIf PrintStudentCatalogues_Settings(0) = "Choose_All" Then
            ' "Choose_All" takes each distinct non-empty class, in class order, from students
            ' whose AM is no longer than AM_Length.
            Dim Classes As List(Of Object) = (From st In Students_ Order By st.Item("Class")
                                              Where st.Item("Class") <> "" And st.Item("AM").ToString.Length <= AM_Length
                                              ).Select(Function(st) st.Item("Class")).Distinct.ToList

            For Each SelectedClass In Classes
                If IsNothing(SelectedClasses) Then
                    ReDim SelectedClasses(0)
                    SelectedClasses(0) = SelectedClass
                Else
                    ' Grows the array by one slot on each pass, for example from length 2 to 3,
                    ' and writes the class into the new last index.
                    ReDim Preserve SelectedClasses(SelectedClasses.Length)
                    SelectedClasses(SelectedClasses.Length - 1) = SelectedClass
                End If
            Next
        End If

        ' Called before tblExtraDuties_ is queried for the class's responsible teacher below.
        CopyTabletblExtraDuties_()

        ' R1 is the index of the class being visited. Classes with an index below LastRec were
        ' printed on earlier pages and pass through without drawing.
        Dim R1 As Integer = 0
        For Each CL As String In SelectedClasses
            ' Draws the student catalogue when this is the page's class and the pending page is
            ' not the club-catalogue back page.
            If LastRec <= R1 And Not (PrintBackPage And ForcePrintClubCatalogue) Then


                'students catalogues
                '-------------------
                X = e.MarginBounds.Left
                Format.Alignment = StringAlignment.Center
                Rec = New RectangleF(X, Y, 48 * PageWidth, 30)
                ' The title spans the full 48 units and is followed by an empty 30-high line.
                e.Graphics.DrawString("ΚΑΤΑΛΟΓΟΣ ΜΑΘΗΤΩΝ ΤΜΗΜΑΤΟΣ " & CL, Font_Underline,
                                      Brushes.Black, Rec, Format)
                Y = Y + Rec.Height
                Y = Y + Rec.Height

                ' Only the first teacher matched to the class is printed; when there is none, only
                ' the label is drawn.
                Dim ResponsibleProfessors = (From tF In tblExtraDuties_ Where tF.Item("dtClass") = CL).Select(Function(ed) ed.Item("dtTeacherName"))
                X = e.MarginBounds.Left
                Format.Alignment = StringAlignment.Near
                Format.LineAlignment = StringAlignment.Center
                ' A fixed 200-wide label cell, followed by a 300-wide cell for the teacher's name.
                Rec = New RectangleF(X, Y, 200, 30)
                e.Graphics.DrawString("Υπεύθυνος Καθηγητής: ", Font_StringRegular, goBrush, Rec, Format)
                If ResponsibleProfessors.Count > 0 Then
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, 300, 30)
                    e.Graphics.DrawString(ResponsibleProfessors(0), Font_StringRegular, goBrush, Rec, Format)
                End If
                ' Rec is the 30-high label or teacher cell, so Y moves down by 30 in either case.
                Y = Y + Rec.Height

                ' The club column takes what the fixed columns leave: 30 + 50 + 250 + 3×40 = 450,
                ' so a 650-wide margin gives a 200-wide club column.
                Dim AA_R1C1_Width = 30, AM_R1C2_Width = 50, NAME_R1C3_Width = 250, Extra1_R1_Width = 40,
                    COLUMN_5_Width = e.MarginBounds.Width - AA_R1C1_Width - AM_R1C2_Width - NAME_R1C3_Width - (3 * Extra1_R1_Width)

                X = e.MarginBounds.Left
                Format.Alignment = StringAlignment.Center
                Format.LineAlignment = StringAlignment.Center
                Rec = New RectangleF(X, Y, AA_R1C1_Width, 30)
                e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                e.Graphics.DrawString("ΑΑ", Font_StringRegular, goBrush, Rec, Format)
                X = X + Rec.Width
                Format.Alignment = StringAlignment.Center
                Format.LineAlignment = StringAlignment.Center
                Rec = New RectangleF(X, Y, AM_R1C2_Width, 30)
                e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                e.Graphics.DrawString("ΑΜ", Font_StringRegular, goBrush, Rec, Format)
                X = X + Rec.Width
                Format.Alignment = StringAlignment.Center
                Format.LineAlignment = StringAlignment.Center
                Rec = New RectangleF(X, Y, NAME_R1C3_Width, 30)
                e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                e.Graphics.DrawString("Ονοματεπώνυμο", Font_StringRegular, goBrush, Rec, Format)
                X = X + Rec.Width
                Format.Alignment = StringAlignment.Center
                Format.LineAlignment = StringAlignment.Center
                Rec = New RectangleF(X, Y, Extra1_R1_Width, 30)
                e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                e.Graphics.DrawString("Επ1", Font_StringRegular, goBrush, Rec, Format)
                X = X + Rec.Width
                Format.Alignment = StringAlignment.Center
                Format.LineAlignment = StringAlignment.Center
                Rec = New RectangleF(X, Y, Extra1_R1_Width, 30)
                e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                e.Graphics.DrawString("Επ2", Font_StringRegular, goBrush, Rec, Format)
                X = X + Rec.Width
                Format.Alignment = StringAlignment.Center
                Format.LineAlignment = StringAlignment.Center
                Rec = New RectangleF(X, Y, Extra1_R1_Width, 30)
                e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                e.Graphics.DrawString("Επ3", Font_StringRegular, goBrush, Rec, Format)
                X = X + Rec.Width
                Format.Alignment = StringAlignment.Center
                Format.LineAlignment = StringAlignment.Center
                Rec = New RectangleF(X, Y, COLUMN_5_Width, 30)
                e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                e.Graphics.DrawString("Όμιλος", Font_StringRegular, goBrush, Rec, Format)
                X = X + Rec.Width
                Y = Y + Rec.Height

                ' Left outer join of the class's students with their club enrolment rows on
                ' StudentID. A student with no row gets empty choices and club, and a student with
                ' several rows appears once per row. Rows are sorted by last name, then first
                ' name, then AM.
                Dim CLR2 = (From cs In Students_ Where cs.Item("Class") = CL)
                Dim CLR3 = (From clst In tblClubsStudents_)
                Dim CLR4 = (From st In CLR2
                            Group Join cs In CLR3 On st.Item("StudentID") Equals cs.Item("StudentID")
                            Into Group
                            From g In Group.DefaultIfEmpty
                            Order By st.Item("LastName"), st.Item("FirstName"), st.Item("AM")
                            Select AM = st.Item("AM"), LastName = st.Item("LastName"), FirstName = st.Item("FirstName"),
                                   Choice1 = If(g Is Nothing, "", g.Item("Choice1")),
                                   Choice2 = If(g Is Nothing, "", g.Item("Choice2")),
                                   Choice3 = If(g Is Nothing, "", g.Item("Choice3")),
                                   club = If(g Is Nothing, "", g.Item("club"))
                           )
                ' Collects the joined rows in a DataTable before drawing, turning empty or zero
                ' choices into blanks and club IDs into club names.
                Dim DT_STUDENTS As DataTable
                DT_STUDENTS = New DataTable
                DT_STUDENTS.Columns.Add("AM", GetType(Integer))
                DT_STUDENTS.Columns.Add("Επώνυμο", GetType(String))
                DT_STUDENTS.Columns.Add("Όνομα", GetType(String))
                DT_STUDENTS.Columns.Add("Επ1", GetType(String))
                DT_STUDENTS.Columns.Add("Επ2", GetType(String))
                DT_STUDENTS.Columns.Add("Επ3", GetType(String))
                DT_STUDENTS.Columns.Add("Όμιλος", GetType(String))
                For Each ST In CLR4
                    Dim newRow As DataRow = DT_STUDENTS.NewRow
                    newRow("AM") = ST.AM
                    newRow("Επώνυμο") = ST.LastName
                    newRow("Όνομα") = ST.FirstName
                    ' A choice is shown only if it is not DBNull and its Val is non-zero. DBNull,
                    ' "", "0" and text not starting with a digit therefore print as blank, since
                    ' Val of such text is 0.
                    If Not IsDBNull(ST.Choice1) AndAlso Val(ST.Choice1) <> 0 Then
                        newRow("Επ1") = ST.Choice1
                    Else
                        newRow("Επ1") = ""
                    End If
                    If Not IsDBNull(ST.Choice2) AndAlso Val(ST.Choice2) <> 0 Then
                        newRow("Επ2") = ST.Choice2
                    Else
                        newRow("Επ2") = ""
                    End If
                    If Not IsDBNull(ST.Choice3) AndAlso Val(ST.Choice3) <> 0 Then
                        newRow("Επ3") = ST.Choice3
                    Else
                        newRow("Επ3") = ""
                    End If
                    If Not IsDBNull(ST.club) AndAlso Val(ST.club) <> 0 Then
                        ' Looks up the club ID in tblClubs_ and prints its Name. An ID with no
                        ' matching club prints blank.
                        Dim CLBSNAME = (From cs In tblClubs_
                                        Where cs.Item("tblClubsID") = ST.club
                                        ).Select(Function(Tc) Tc.Item("Name"))
                        If CLBSNAME.Count > 0 Then
                            newRow("Όμιλος") = CLBSNAME(0)
                        Else
                            newRow("Όμιλος") = ""
                        End If
                    Else
                        newRow("Όμιλος") = ""
                    End If
                    DT_STUDENTS.Rows.Add(newRow)
                Next

                ' Running row number for the ΑΑ column, counted from 1 in join order. After the
                ' loop it holds the number of student rows drawn.
                Dim Last_Row As Integer = 0
                For Each row As DataRow In DT_STUDENTS.Rows
                    Last_Row += 1
                    X = e.MarginBounds.Left
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, AA_R1C1_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(Last_Row, Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, AM_R1C2_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    ' With clubs_doNOTprintAM set, the AM cell is still bordered but left empty.
                    If Not clubs_doNOTprintAM Then
                        e.Graphics.DrawString(row("AM"), Font_StringRegular, goBrush, Rec, Format)
                    End If
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, NAME_R1C3_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(row("Επώνυμο") & " " & row("Όνομα"), Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, Extra1_R1_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(row("Επ1"), Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, Extra1_R1_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(row("Επ2"), Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, Extra1_R1_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(row("Επ3"), Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, COLUMN_5_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    ' Only the club name uses the bold underlined font, so the assigned club
                    ' stands out in each row.
                    e.Graphics.DrawString(row("Όμιλος"), Font_Underline, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Y = Y + Rec.Height
                Next

                ' Pads the table with numbered empty rows up to row 25. For example, 18 students
                ' give empty rows 19 to 25, while 25 or more students give none.
                For I = Last_Row + 1 To 25
                    X = e.MarginBounds.Left
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, AA_R1C1_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(I, Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, AM_R1C2_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString("", Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, NAME_R1C3_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString("", Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, Extra1_R1_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString("", Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, Extra1_R1_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString("", Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, Extra1_R1_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString("", Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, COLUMN_5_Width, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString("", Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Y = Y + Rec.Height
                Next
            End If

            ' Back page of the pair: both flags set means the student list was drawn on the
            ' previous call. This call prints the club catalogue and clears PrintBackPage, so the
            ' next class starts with its student list.
            If LastRec <= R1 And (PrintBackPage And ForcePrintClubCatalogue) Then
                PrintBackPage = False

                'club catalogue
                '--------------
                X = e.MarginBounds.Left
                Format.Alignment = StringAlignment.Center
                Rec = New RectangleF(X, Y, 48 * PageWidth, 30)
                e.Graphics.DrawString("ΚΑΤΑΛΟΓΟΣ ΟΜΙΛΩΝ", Font_Underline,
                                      Brushes.Black, Rec, Format)
                Y = Y + Rec.Height
                Y = Y + Rec.Height

                ' Lists only clubs that are enabled, visible, approved and not locked, in the
                ' order they sit in tblClubs_.
                Dim CR1 = (From tc In tblClubs_ Where tc.Item("Enabled") And tc.Item("Visible") And Not tc.Item("Locked") And tc.Item("Approved")).Select(Function(Tc) New With {.tblClubsID = Tc.Item("tblClubsID"), .Name = Tc.Item("Name")})

                X = e.MarginBounds.Left
                Format.Alignment = StringAlignment.Center
                Format.LineAlignment = StringAlignment.Center
                ' Two columns: a 150-wide club code, and the club name across the rest of the
                ' margin width.
                Rec = New RectangleF(X, Y, 150, 30)
                e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                e.Graphics.DrawString("Κωδικός Ομίλου", Font_StringRegular, goBrush, Rec, Format)
                X = X + Rec.Width
                Format.Alignment = StringAlignment.Center
                Format.LineAlignment = StringAlignment.Center
                Rec = New RectangleF(X, Y, e.MarginBounds.Width - 150, 30)
                e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                e.Graphics.DrawString("Όνομα Ομίλου", Font_StringRegular, goBrush, Rec, Format)
                X = X + Rec.Width
                Y = Y + Rec.Height

                ' Each club row centres the code and left-aligns the name, one 30-high row per
                ' club.
                For Each row In CR1
                    X = e.MarginBounds.Left
                    Format.Alignment = StringAlignment.Center
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, 150, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(row.tblClubsID, Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Format.Alignment = StringAlignment.Near
                    Format.LineAlignment = StringAlignment.Center
                    Rec = New RectangleF(X, Y, e.MarginBounds.Width - 150, 30)
                    e.Graphics.DrawRectangle(PenBorders, Rec.X, Rec.Y, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(row.Name, Font_StringRegular, goBrush, Rec, Format)
                    X = X + Rec.Width
                    Y = Y + Rec.Height
                Next

            ElseIf LastRec <= R1 And ForcePrintClubCatalogue Then
                'Set the PrintPage event so it prints the back if needed
                PrintBackPage = True
                ' After a student list, when the club catalogue is forced, the next call repeats
                ' the same class index with PrintBackPage set. R1 and LastRec are not advanced
                ' here, so that class is revisited rather than skipped.
                e.HasMorePages = True
                Exit Sub
            End If

            ' For three classes with LastRec 0: the first call prints index 0, sets LastRec to 1
            ' and asks for a page. The next call skips index 0 and prints 1, and the one after
            ' that prints 2. At R1 = 3, equal to the array length, no page is requested and
            ' printing ends.
            R1 = R1 + 1
            If R1 > LastRec And R1 <> SelectedClasses.Length Then
                LastRec = R1
                e.HasMorePages = True
                Exit Sub
            End If

        Next CL
        Finally
            ' Only the fonts created here and Format are disposed. The brush and pen are the
            ' shared Brushes.Black and Pens.Black, so they are left alone.
            BoldFont.Dispose()
            NormalStyle18.Dispose()
            BoldStyle18.Dispose()
            UnderliningStyle18.Dispose()
            BoldStyle12.Dispose()
            Font_Underline.Dispose()
            Font_StringRegular.Dispose()
            NormalStyle14.Dispose()
            BoldStyle14.Dispose()
            UnderliningStyle14.Dispose()
            NormalStyle10.Dispose()
            BoldStyle10.Dispose()
            BoldItalicStyle10.Dispose()
            TitleFont.Dispose()
            UnderlineFont.Dispose()
            RegularFont.Dispose()
            SmallFont.Dispose()
            Format.Dispose()
        End Try
    End Sub
#End Region

End Class
