' Draws one page of the sheet that records exam scripts being handed to and returned from
' correcting teachers, once per PrintPage call. Each page starts with a school header from
' Settings_. It then takes one subject from the selected rows of dgvExetazomena and prints a box
' for the person receiving the scripts, a two-level column header, and one row per teacher with
' student totals and empty cells for handwritten dates and signatures. The form-level counter
' LastRec picks the subject for the current page and keeps HasMorePages set until every selected
' subject has had its page. LastRec2 walks that subject's teachers within the page. Teachers and
' per-class counts come from RunSqlAccessR queries on TimeTable2Use and the exam student tables.
Imports System.Data.OleDb
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

#Region "εκτυπώσεις"

    ''' <summary>
    ''' Handles one page. LastRec must index a valid entry of the sorted subject list when this
    ''' runs, because Subj(LastRec) is read without a bounds check. LastRec is only ever advanced
    ''' here, so a new print job needs it set back to zero. Nothing is drawn beyond the header when
    ''' no grid row is selected, and HasMorePages then stays False, so printing stops after that
    ''' page.
    ''' </summary>
    Public Sub PrintReceiveReturn_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Set up the printing font, brushes and formatting information.
        Dim PPrintFont As System.Drawing.Font
        Dim HeadingFont As System.Drawing.Font
        Dim TitleFont As System.Drawing.Font
        Dim SchoolFont As System.Drawing.Font
        Dim SubTitleFont As System.Drawing.Font
        Dim FooterFont As System.Drawing.Font
        Dim myBrush As Brush

        Dim LeftMargin As Single
        Dim TopMargin As Single
        Dim myRectF As Drawing.RectangleF
        Dim FontHeight As Integer
        Dim PFontHeight As Integer
        Dim RectangleHeigth As Single

        Dim EdraNo As Integer

        'Set these variables to adjust for landscape or portrait orientation.
        LeftMargin = e.MarginBounds.Left

        'Set these values to determine where to start printing on each page.
        TopMargin = e.MarginBounds.Top
        FontHeight = 22
        PFontHeight = 10

        RectangleHeigth = 0
        EdraNo = 0


        'Create the font to print document.
        HeadingFont = New Drawing.Font("Arial", PFontHeight, FontStyle.Bold)

        'Create the font to print document.
        TitleFont = New Drawing.Font("Arial", PFontHeight + 10, FontStyle.Bold Or FontStyle.Underline)
        'Create the font to print document.
        SchoolFont = New Drawing.Font("Arial", PFontHeight, FontStyle.Bold Or FontStyle.Underline)
        'Create the font to print document.
        PPrintFont = New Drawing.Font("Arial", PFontHeight, FontStyle.Bold)
        'Create the font to print document.
        SubTitleFont = New Drawing.Font("Arial", PFontHeight - 3, FontStyle.Regular)
        'Create the font to print document.
        FooterFont = New Drawing.Font("Arial", PFontHeight, FontStyle.Regular)

        'Create the brush for fonts.
        myBrush = Brushes.Black


        Dim PStringFormat As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
        PStringFormat.LineAlignment = StringAlignment.Center
        ' The query is deferred LINQ over Settings_. Only its first row is used for the school
        ' name and year.
        Dim SchoolSettings = From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolType = Settings("SchoolType")
        Dim CountUsers = (From u As DataRow In tblUsers_ Where u("userPrivilages") = 3 Select u).Count


        'Print header or college name
        If SchoolSettings.Count = 0 Then
            ' Returning without setting HasMorePages ends the print job after this blank page, so
            ' the user must enter the settings and print again.
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά" & _
                   " και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            ' The fonts and the StringFormat are released on this early exit just as on the normal
            ' path at the end.
            DisposeAll(HeadingFont, TitleFont, SchoolFont, PPrintFont, SubTitleFont, FooterFont, PStringFormat)
            Exit Sub
        End If

        'Print school info in 2 cells
        PStringFormat.Alignment = StringAlignment.Near
        ' The header line sits 30 units above the top margin and is split into two half-width
        ' cells. The school name is left-aligned in the left cell, and the school year is
        ' right-aligned in the right cell.
        myRectF = New Drawing.RectangleF(LeftMargin, TopMargin - 30, e.MarginBounds.Width / 2, PFontHeight + 12)
        e.Graphics.DrawString(SchoolSettings(0).SchoolName, _
                                          SubTitleFont, Brushes.Black, myRectF, PStringFormat)

        LeftMargin += myRectF.Width
        PStringFormat.Alignment = StringAlignment.Far
        myRectF = New Drawing.RectangleF(LeftMargin, TopMargin - 30, e.MarginBounds.Width / 2, PFontHeight + 12)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolSettings(0).SchoolYear, _
                                          SubTitleFont, Brushes.Black, myRectF, PStringFormat)
        ' Resets the horizontal position and moves down by the header cell height (10 + 12 = 22)
        ' before the centred title.
        LeftMargin = e.MarginBounds.Left
        TopMargin += myRectF.Height

        'Print title in separate cell
        LeftMargin = e.MarginBounds.Left
        PStringFormat.Alignment = StringAlignment.Center
        ' The title spans the full margin width in a cell one FontHeight tall.
        myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, FontHeight)
        e.Graphics.DrawString("ΠΑΡΑΛΑΒΗ - ΕΠΙΣΤΡΟΦΗ ΓΡΑΠΤΩΝ ΑΠΟ ΔΙΟΡΘΩΤΕΣ/ΔΙΔΑΣΚΟΝΤΕΣ", _
                                          SchoolFont, Brushes.Black, myRectF, PStringFormat)
        LeftMargin += myRectF.Width
        TopMargin += myRectF.Height

        TopMargin += 5
        LeftMargin = e.MarginBounds.Left


        'Print name of class in a separate cell
        If dgvExetazomena.SelectedRows.Count > 0 Then
            ' Collects the subject column of every selected row. The array grows by one slot per
            ' row, so after three rows Subj has indexes 0..2.
            Dim Subj() As String = Nothing

            For Each dgv As DataGridViewRow In dgvExetazomena.SelectedRows
                If IsNothing(Subj) Then
                    ReDim Subj(0)
                Else
                    ReDim Preserve Subj(Subj.Length)
                End If

                Subj(Subj.Length - 1) = dgv.Cells("Μάθημα").Value
            Next

            ' Exchange sort into ascending order. Each page rebuilds and re-sorts the list, so the
            ' same index LastRec refers to the same subject on every page whatever order the rows
            ' were selected in. Example: C,A,B becomes A,C,B after the first outer pass and A,B,C
            ' after the second.
            For sb As Integer = 0 To Subj.Length - 2
                For sc As Integer = sb To Subj.Length - 1
                    If Subj(sb) > Subj(sc) Then
                        Dim stemp As String = Subj(sb)
                        Subj(sb) = Subj(sc)
                        Subj(sc) = stemp
                    End If
                Next
            Next
            ' One subject per page. Advancing LastRec here is what later decides whether another
            ' page follows.
            Dim bSubj As String = Subj(LastRec)
            LastRec += 1

            LeftMargin = e.MarginBounds.Left
            PStringFormat.Alignment = StringAlignment.Near
            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, FontHeight)
            ' The printed name comes from getFixedExamSubject. The raw bSubj is still used in
            ' every query below.
            e.Graphics.DrawString("ΜΑΘΗΜΑ: " & getFixedExamSubject(bSubj), PPrintFont, Brushes.Black, myRectF, PStringFormat)
            LeftMargin += myRectF.Width
            TopMargin += myRectF.Height

            TopMargin += 5

            'Empty cell for school director approval in case of replacement (20140521)
            txtBDParalavi.Text = Trim(txtBDParalavi.Text)
            ' The receiver text gets a fixed 500-unit cell and the signature placeholder takes the
            ' rest. With a margin width of 1000 that is 500 and 500.
            Dim BDCell As Integer = 500
            Dim NoBDCell As Integer = e.MarginBounds.Width - BDCell

            LeftMargin = e.MarginBounds.Left
            PStringFormat.Alignment = StringAlignment.Near
            ' Far line alignment puts both texts at the bottom of the 54-unit box (2 × 22 + 10),
            ' leaving blank space above for writing. It is set back to Near after the box.
            PStringFormat.LineAlignment = StringAlignment.Far

            'show rectagle to hold this information
            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 2 * FontHeight + 10)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)

            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, BDCell, 2 * FontHeight + 10)
            If txtBDParalavi.Text = "" Then
                e.Graphics.DrawString("Υπεύθυνος/η Β.Δ. Παραλαβής γραπτών: ................................................,", HeadingFont _
                                      , Brushes.Black, myRectF, PStringFormat)
            Else
                e.Graphics.DrawString("Υπεύθυνος/η Β.Δ. Παραλαβής γραπτών: " & txtBDParalavi.Text & ",", HeadingFont _
                                      , Brushes.Black, myRectF, PStringFormat)
            End If
            LeftMargin += myRectF.Width

            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, NoBDCell, 2 * FontHeight + 10)
            e.Graphics.DrawString("Υπογραφή: ..............................", HeadingFont _
                                  , Brushes.Black, myRectF, PStringFormat)

            PStringFormat.LineAlignment = StringAlignment.Near
            TopMargin += myRectF.Height

            TopMargin += 5

            'Print column headings 
            Dim cSubj As String = bSubj
            ' Single quotes are doubled so subject names containing an apostrophe stay inside the
            ' SQL string literal.
            Dim sqlSubj As String = "SELECT DISTINCT TeacherName FROM " & TimeTable2Use & " WHERE Subject='" & Replace(bSubj, "'", "''") & "' Order by TeacherName"
            Dim RecordsFound As DataTable = RunSqlAccessR(sqlSubj, -10, 0)

            'από ειδική περίπτωση όταν έχουμε έξεταση σε μάθημα του 1ου εξαμήνου αλλά το πρόγραμμα είναι για το 2ο εξάμηνο     
            If RecordsFound.Rows.Count = 0 Then
                ' When the timetable has no teachers for the exam subject name, other ExamsSubject
                ' names sharing its SubjectCode are looked up, excluding the name itself.
                sqlSubj = "SELECT ExamsSubject FROM tblExams_SubjectOfficialName WHERE SubjectCode IN (SELECT SubjectCode FROM tblExams_SubjectOfficialName WHERE ExamsSubject='" & Replace(bSubj, "'", "''") & "') AND ExamsSubject<>'" & Replace(bSubj, "'", "''") & "'"
                Dim RecordsFoundSubj As DataTable = RunSqlAccessR(sqlSubj, -10, 0)
                For Each RowSubj As DataRow In RecordsFoundSubj.Rows
                    ' The alternative names are tried in turn until one returns teachers, and
                    ' later ones are skipped. cSubj keeps the name that matched the timetable, or
                    ' the last one tried, while bSubj still selects the exam students.
                    If RecordsFound.Rows.Count = 0 Then
                        cSubj = RowSubj("ExamsSubject")
                        sqlSubj = "SELECT DISTINCT TeacherName FROM " & TimeTable2Use & " WHERE Subject='" & Replace(cSubj, "'", "''") & "' Order by TeacherName"
                        RecordsFound = RunSqlAccessR(sqlSubj, -10, 0)
                    End If
                Next
            End If

            ' Stays Nothing when no teacher was found, which the teacher loop below treats as a
            ' single row without a teacher name.
            Dim subjectTeachers() As String = Nothing
            For Each row As DataRow In RecordsFound.Rows
                If IsNothing(subjectTeachers) Then
                    ReDim subjectTeachers(0)
                Else
                    ReDim Preserve subjectTeachers(subjectTeachers.Length)
                End If
                subjectTeachers(subjectTeachers.Length - 1) = row("TeacherName")
            Next

            Dim TotalColMargin As Integer = 50
            Dim PraagmSynolo_Title_Width As Integer = 70
            Dim SynoloMathitwn_Title_Width As Integer = 60
            Dim SynoloEpistrofwn_Title_Width As Integer = 60
            Dim ImPar_Title_Width As Integer = 200
            Dim ImEpis_Title_Width As Integer = 130
            Dim TotalBettwinCol_Width As Integer
            Dim NoOfClasses As Integer

            ' The teacher column absorbs whatever width the fixed columns leave. A row is teacher
            ' + 60 + 2 gap + (60 + 130 + 200) + 2 gap + (60 + 130 + 200) = teacher + 844, and 844
            ' is exactly what is subtracted here, so rows fill the margin width. Example: a width
            ' of 1000 leaves 156 for the teacher column.
            TotalBettwinCol_Width = e.MarginBounds.Width - SynoloMathitwn_Title_Width - 2 * SynoloEpistrofwn_Title_Width - 2 * ImPar_Title_Width - 2 * ImEpis_Title_Width - 4

            ' This value is replaced per teacher inside the loop and does not affect the layout.
            NoOfClasses = RecordsFound.Rows.Count

            LeftMargin = e.MarginBounds.Left
            PStringFormat.Alignment = StringAlignment.Center
            PStringFormat.LineAlignment = StringAlignment.Center

            'First print titles of Paralabes column
            LeftMargin += TotalBettwinCol_Width + SynoloMathitwn_Title_Width + 2
            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, SynoloEpistrofwn_Title_Width + ImPar_Title_Width + ImEpis_Title_Width, 2 * FontHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawString("ΠΑΡΑΔΟΣΗ ΣΕ ΔΙΟΡΘΩΤΕΣ", HeadingFont, Brushes.Black, myRectF, PStringFormat)

            LeftMargin += myRectF.Width
            ' The 2-unit gap between the groups matches the gap drawn in each teacher row, so
            ' banners line up with the columns beneath.
            LeftMargin += 2

            'First print titles of Epistrofes column
            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, SynoloEpistrofwn_Title_Width + ImPar_Title_Width + ImEpis_Title_Width, 2 * FontHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawString("ΕΠΙΣΤΡΟΦΗ ΑΠΟ ΔΙΟΡΘΩΤΕΣ", HeadingFont, Brushes.Black, myRectF, PStringFormat)

            LeftMargin += myRectF.Width
            TopMargin += myRectF.Height
            TopMargin += 2


            LeftMargin = e.MarginBounds.Left
            PStringFormat.Alignment = StringAlignment.Center
            PStringFormat.LineAlignment = StringAlignment.Center
            'First print titles of column
            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, TotalBettwinCol_Width, 2 * FontHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawString("Διδάσκων - Διορθωτής", HeadingFont, Brushes.Black, myRectF, PStringFormat)

            LeftMargin += myRectF.Width

            'Print the column of Praagmatiko Synolo
            'First print titles of column
            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, SynoloMathitwn_Title_Width, 2 * FontHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawString("Σύνολο Μαθ.", HeadingFont, Brushes.Black, myRectF, PStringFormat)

            LeftMargin += myRectF.Width
            LeftMargin += 2
            'First print titles of column
            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, SynoloEpistrofwn_Title_Width, 2 * FontHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawString("Πραγμ. Σύνολο", HeadingFont, Brushes.Black, myRectF, PStringFormat)

            LeftMargin += myRectF.Width

            'First print titles of Paralabes column
            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, ImEpis_Title_Width, 2 * FontHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawString("Ημερομηνία Παραλαβής", HeadingFont, Brushes.Black, myRectF, PStringFormat)

            LeftMargin += myRectF.Width
            'First print titles of Paralabes column
            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, ImPar_Title_Width, 2 * FontHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawString("Υπογραφή", HeadingFont, Brushes.Black, myRectF, PStringFormat)

            LeftMargin += myRectF.Width
            LeftMargin += 2

            'Print the column of Paradoseis
            'First print titles of column
            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, SynoloEpistrofwn_Title_Width, 2 * FontHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawString("Σύνολο Επιστρ.", HeadingFont, Brushes.Black, myRectF, PStringFormat)

            LeftMargin += myRectF.Width

            'First print titles of Paralabes column
            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, ImEpis_Title_Width, 2 * FontHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawString("Ημερομηνία Επιστροφής", HeadingFont, Brushes.Black, myRectF, PStringFormat)

            LeftMargin += myRectF.Width
            'First print titles of Paralabes column
            myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, ImPar_Title_Width, 2 * FontHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawString("Υπογραφή", HeadingFont, Brushes.Black, myRectF, PStringFormat)

            LeftMargin += myRectF.Width




            ' The header cells were 2 × FontHeight tall, so moving down by the last cell height
            ' starts the teacher rows directly below them.
            PStringFormat.Alignment = StringAlignment.Near
            '20140521 - Αποφεύγονται κενά στις εξετάσεις του Β' Ημαρήσιου
            TopMargin += myRectF.Height

            ' One iteration per teacher. LastRec2 is a form-level index into subjectTeachers and
            ' is advanced here, and the loop ends once it reaches the array length.
            Do
                Dim tLastRec2 As String = ""
                ' With no teacher found for the subject, subjectTeachers stays Nothing. The loop then runs
                ' once with an empty teacher name, and that row counts every exam student of the
                ' subject.
                If Not IsNothing(subjectTeachers) Then
                    tLastRec2 = subjectTeachers(LastRec2)
                    LastRec2 += 1
                End If


                Dim sql As String
                Dim sql2 As String
                If tLastRec2 = "" Then
                    ' With no teacher name, all exam students and all absent students of the
                    ' subject are counted per class.
                    sql = "SELECT DISTINCT Class, COUNT(tblExams_Students.AM) AS cnt FROM tblExams_Students JOIN Students ON tblExams_Students.AM=Students.AM WHERE ExamsSubject='" & Replace(bSubj, "'", "''") & "' GROUP BY Class"
                    sql2 = "SELECT DISTINCT Class, COUNT(tblExams_AbscentStudents.AM) AS cnt FROM tblExams_AbscentStudents JOIN Students ON tblExams_AbscentStudents.AM=Students.AM WHERE ExamsSubject='" & Replace(bSubj, "'", "''") & "' GROUP BY Class"
                Else
                    ' Per-teacher count: students whose class matches a timetable group of the
                    ' matched subject, united with students whose chosen group matches one, both
                    ' limited to students registered for this exam. The rows for the current
                    ' teacher are then counted by class. The UNION removes duplicate
                    ' student/teacher pairs, so a student reached both ways is counted once.
                    sql = "SELECT Class, COUNT(Class) AS cnt" & vbNewLine & _
                    "FROM Students JOIN (" & vbNewLine & _
                                        "SELECT StudentID, TeacherName FROM Students JOIN " & TimeTable2Use & " ON Class=TmSynd WHERE Subject='" & Replace(cSubj, "'", "''") & _
                                        "' AND StudentID IN (SELECT StudentID FROM tblExams_Students JOIN Students ON tblExams_Students.AM=Students.AM WHERE ExamsSubject='" & Replace(bSubj, "'", "''") & "')" & vbNewLine & _
                                       "  UNION" & vbNewLine & _
                                       "SELECT StudentID, TeacherName FROM StudentChoices JOIN " & TimeTable2Use & " ON Choice=TmSynd WHERE Subject='" & Replace(cSubj, "'", "''") & _
                                       "' AND  StudentID IN (SELECT StudentID FROM tblExams_Students JOIN Students ON tblExams_Students.AM=Students.AM WHERE ExamsSubject='" & Replace(bSubj, "'", "''") & "')) AS Set1" & vbNewLine & _
                    "ON Students.StudentID=Set1.StudentID" & vbNewLine & _
                    "WHERE TeacherName='" & Replace(tLastRec2, "'", "''") & "'" & vbNewLine & _
                    "GROUP BY Class"

                    ' Same shape as the student query, but limited to students recorded as absent
                    ' for this exam, giving the per-class absences for the same teacher.
                    sql2 = "SELECT Class, COUNT(Class) AS cnt" & vbNewLine & _
                    "FROM Students JOIN (" & vbNewLine & _
                                        "SELECT StudentID, TeacherName FROM Students JOIN " & TimeTable2Use & " ON Class=TmSynd WHERE Subject='" & Replace(cSubj, "'", "''") & _
                                        "' AND StudentID IN (SELECT StudentID FROM tblExams_AbscentStudents JOIN Students ON tblExams_AbscentStudents.AM=Students.AM WHERE ExamsSubject='" & Replace(bSubj, "'", "''") & "')" & vbNewLine & _
                                       "  UNION" & vbNewLine & _
                                       "SELECT StudentID, TeacherName FROM StudentChoices JOIN " & TimeTable2Use & " ON Choice=TmSynd WHERE Subject='" & Replace(cSubj, "'", "''") & _
                                       "' AND  StudentID IN (SELECT StudentID FROM tblExams_AbscentStudents JOIN Students ON tblExams_AbscentStudents.AM=Students.AM WHERE ExamsSubject='" & Replace(bSubj, "'", "''") & "')) AS Set1" & vbNewLine & _
                    "ON Students.StudentID=Set1.StudentID" & vbNewLine & _
                    "WHERE TeacherName='" & Replace(tLastRec2, "'", "''") & "'" & vbNewLine & _
                    "GROUP BY Class"
                End If


                Dim db As DataTable = RunSqlAccessR(sql, -10, 0)
                Dim dbAbsent As DataTable = RunSqlAccessR(sql2, -10, 0)

                ' A teacher with no exam students draws nothing and leaves TopMargin unchanged, so
                ' the sheet has no empty rows.
                If db.Rows.Count > 0 Then
                    NoOfClasses = db.Rows.Count
                    ' The class count is overridden to 1, so every teacher row is Max(22, 44) = 44
                    ' units tall whatever the number of classes.
                    NoOfClasses = 1

                    LeftMargin = e.MarginBounds.Left
                    PStringFormat.Alignment = StringAlignment.Near
                    'First print titles of column
                    myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, TotalBettwinCol_Width, Math.Max(NoOfClasses * FontHeight, 2 * FontHeight))
                    e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                    e.Graphics.DrawString(tLastRec2, HeadingFont, Brushes.Black, myRectF, PStringFormat)

                    LeftMargin += myRectF.Width

                    ' The starting row position is saved because the class loop below moves
                    ' TopMargin once per class. It is restored before the total cells are drawn.
                    Dim CurrentTopMargin As Integer = TopMargin
                    Dim CurrentLeftMargin As Integer = LeftMargin
                    Dim iEpist As Integer = 0
                    Dim bb As Integer = 0
                    Dim EpistForWidth As Integer = 0
                    ' Sums the per-class counts into iEpist. Example: classes with 12 and 13
                    ' students give 25.
                    Do
                        Dim row As DataRow = Nothing
                        If db.Rows.Count > 0 Then
                            row = db.Rows(bb)
                            bb += 1
                        End If

                        EpistForWidth = FontHeight
                        If db.Rows.Count < 2 Then
                            EpistForWidth = 2 * FontHeight

                        End If
                        LeftMargin = CurrentLeftMargin
                        Dim cell As String = ""
                        If Not IsNothing(row) Then
                            cell = row("Class")
                        End If
                        Dim cellValue As Integer = 0
                        If Not IsNothing(row) Then
                            cellValue = row("cnt")
                        End If
                        iEpist += cellValue

                        TopMargin += myRectF.Height

                    Loop While bb < db.Rows.Count

                    ' Absences are summed the same way. TotalAbsent stays 0 when the absence query
                    ' returns no rows.
                    Dim TotalAbsent As Integer = 0
                    If dbAbsent.Rows.Count > 0 Then
                        bb = 0
                        Do
                            Dim row As DataRow = Nothing
                            If db.Rows.Count > 0 Then
                                row = dbAbsent.Rows(bb)
                                bb += 1
                            End If
                            Dim cellValue As Integer = 0
                            If Not IsNothing(row) Then
                                cellValue = row("cnt")
                            End If
                            TotalAbsent += cellValue


                        Loop While bb < dbAbsent.Rows.Count
                    End If


                    TopMargin = CurrentTopMargin

                    PStringFormat.Alignment = StringAlignment.Far
                    'First print titles of column
                    myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, SynoloMathitwn_Title_Width, Math.Max(NoOfClasses * FontHeight, 2 * FontHeight))
                    e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                    ' The integer total is implicitly converted to text and right-aligned in the
                    ' total-students cell.
                    e.Graphics.DrawString(iEpist, HeadingFont, Brushes.Black, myRectF, PStringFormat)

                    LeftMargin += myRectF.Width
                    LeftMargin += 2

                    'First print titles of Paralabes column
                    PStringFormat.Alignment = StringAlignment.Far
                    myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, SynoloEpistrofwn_Title_Width, Math.Max(NoOfClasses * FontHeight, 2 * FontHeight))
                    e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                    ' With the check box set, the real-total cell is left blank. Otherwise it
                    ' shows students minus absences, e.g. 25 − 3 = 22.
                    If chkDoNotPrintAbsenceNo.Checked Then
                        e.Graphics.DrawString("", HeadingFont, Brushes.Black, myRectF, PStringFormat)
                    Else
                        e.Graphics.DrawString(iEpist - TotalAbsent, HeadingFont, Brushes.Black, myRectF, PStringFormat)
                    End If

                    LeftMargin += myRectF.Width

                    'First print titles of Paralabes column
                    PStringFormat.Alignment = StringAlignment.Near
                    ' The date and signature cells of both groups are drawn as empty boxes to be
                    ' filled in by hand.
                    myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, ImEpis_Title_Width, Math.Max(NoOfClasses * FontHeight, 2 * FontHeight))
                    e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                    e.Graphics.DrawString("", HeadingFont, Brushes.Black, myRectF, PStringFormat)

                    LeftMargin += myRectF.Width
                    'First print titles of Paralabes column

                    PStringFormat.Alignment = StringAlignment.Near
                    myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, ImPar_Title_Width, Math.Max(NoOfClasses * FontHeight, 2 * FontHeight))
                    e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                    e.Graphics.DrawString("", HeadingFont, Brushes.Black, myRectF, PStringFormat)

                    LeftMargin += myRectF.Width
                    'First print titles of column2

                    LeftMargin += 2
                    myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, SynoloEpistrofwn_Title_Width, Math.Max(NoOfClasses * FontHeight, 2 * FontHeight))
                    e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                    e.Graphics.DrawString("", HeadingFont, Brushes.Black, myRectF, PStringFormat)

                    LeftMargin += myRectF.Width
                    'First print titles of column1
                    myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, ImEpis_Title_Width, Math.Max(NoOfClasses * FontHeight, 2 * FontHeight))
                    e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                    e.Graphics.DrawString("", HeadingFont, Brushes.Black, myRectF, PStringFormat)

                    LeftMargin += myRectF.Width
                    'First print titles of column2
                    myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, ImPar_Title_Width, Math.Max(NoOfClasses * FontHeight, 2 * FontHeight))
                    e.Graphics.DrawRectangle(Drawing.Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                    e.Graphics.DrawString("", HeadingFont, Brushes.Black, myRectF, PStringFormat)

                    LeftMargin += myRectF.Width

                    TopMargin += myRectF.Height

                    'print a line
                    LeftMargin = e.MarginBounds.Left
                    ' A 3-unit black bar across the full width separates this teacher's row from
                    ' the next.
                    myRectF = New Drawing.RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 3)
                    e.Graphics.FillRectangle(Brushes.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)

                    TopMargin += myRectF.Height

                End If
            Loop While Not IsNothing(subjectTeachers) AndAlso subjectTeachers.Length > LastRec2

            ' Resets the teacher index so the next page, for the next subject, starts again with
            ' its first teacher.
            LastRec2 = 0
            ' Asks for another page while subjects remain. Example: with 3 subjects, LastRec is 1
            ' after the first page and 3 after the third, where HasMorePages is left False and the
            ' job ends.
            If Subj.Length > LastRec Then
                e.HasMorePages = True
            Else
            End If

        Else
        End If

        ' Releases the fonts and the StringFormat created for this page. The stock black brush is
        ' not disposed.
        DisposeAll(HeadingFont, TitleFont, SchoolFont, PPrintFont, SubTitleFont, FooterFont, PStringFormat)

    End Sub
#End Region
End Class
