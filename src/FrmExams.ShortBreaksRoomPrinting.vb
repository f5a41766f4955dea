' Prints a form, one student per page, for recording the short breaks granted to special-needs
' students, grouped by the exam slots (room, date, start time, subject) chosen on the form. The
' print system calls the PrintPage handler repeatedly, and two shared fields carry progress
' between calls. LastRec is the index of the current slot in the parallel arrays, and LastRec2
' counts how many of that slot's students are already printed. Each call draws the school header,
' loads one slot's qualifying students, draws the slot header, then the next unprinted student's
' details, a blank break table, a note and the slot's supervisors. It then either rewinds LastRec
' so the next call resumes the same slot, or finishes the slot and asks for another page while
' slots remain.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Callers must set LastRec to the first slot index and LastRec2 to 0 before the job starts.
    ''' This handler reads both on entry and never rewinds LastRec once the last slot has printed.
    ''' </summary>
    Sub PrintDocumentRoomDateMikraDialeimmata_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim LeftMargin As Single = e.MarginBounds.Left
        Dim FontSize As Integer = 12
        Dim sFontName = "Arial"

        Dim fsBoldFontStyle As FontStyle = FontStyle.Bold
        Dim fsRegularFontStyle As FontStyle = FontStyle.Regular
        Dim fsBoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline

        Dim TopMargin As Single = e.MarginBounds.Top
        Dim TextBox As RectangleF
        Dim myIndet As Single = 0
        ' Despite their names, fntBoldItalicUnderline is plain bold at 12, fntBoldUnderline is
        ' bold-underline at 22, fntItalicUnderline is bold-underline at 12, and fntBold is regular
        ' at 9.
        Dim fntBoldItalicUnderline As Font = New System.Drawing.Font(sFontName, FontSize, fsBoldFontStyle)
        Dim fntBoldUnderline As Font = New System.Drawing.Font(sFontName, FontSize + 10, fsBoldUnderline)
        Dim fntItalicUnderline As Font = New System.Drawing.Font(sFontName, FontSize, fsBoldUnderline)
        Dim fntBold As Font = New System.Drawing.Font(sFontName, FontSize - 3, fsRegularFontStyle)     'ΚΑΜΙΑ
        Dim fntRegular As Font = New System.Drawing.Font(sFontName, FontSize, fsRegularFontStyle)
        Dim DrawingBrush As Brush = Brushes.Black

        ' One StringFormat is shared by every DrawString on the page, so its Alignment is set
        ' again before each box that needs a different horizontal alignment.
        Dim SF As New StringFormat(StringFormatFlags.LineLimit)
        SF.LineAlignment = StringAlignment.Center

        Dim aSchoolName = (From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolType = Settings("SchoolType"))
        ' With no settings row, the handler exits with HasMorePages left False, so the job ends on
        ' this page.
        If aSchoolName.Count() = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        Dim SupervisorsCount = (From u In tblUsers_ Where u("userPrivilages") = 3 Select u).Count()     'ΕΠΙΤΗΡΗΤΕΣ - ΜΟΝΟ ΜΕ ΑΔΕΙΑ ΤΡΙΤΟΥ ΥΠΟΛΟΓΙΣΤΗ

        Dim aRooms As String() = Nothing
        Dim aDates() As Date = Nothing
        Dim aTimes() As Date = Nothing
        Dim aSubjects As String() = Nothing
        ' The four arrays are parallel: index i of each describes one slot, and the loop below
        ' reads all four at the same index.
        Call GetSelectedRoomsDatesTimes(aRooms, aDates, aTimes, aSubjects, True, True)

        'ΜΑΘΗΤΕΣ ΕΙΔΙΚΗΣ ΑΓΩΓΗΣ
        '---------------------
        Dim vsql As String = "SELECT * FROM tblSpecialNeedsStudents"
        Dim adoRecordset1 As DataTable = CType(RunSqlAccessR(vsql, -10, 0), DataTable)
        ' This only checks that some special-needs row exists at all; a slot with no matching
        ' students is handled further down.
        If adoRecordset1.Rows.Count = 0 Then
            MsgBox("Δεν βρέθηκαν καταχωρήσεις που να αφορούν την ειδική αγωγή." & vbNewLine & "Η εκτύπωση δεν μπορεί να συνεχίσει", MsgBoxStyle.Information, "Διευκολύνσεις")
            Exit Sub
        End If
        ' i takes the current slot and LastRec moves past it, so the loop below runs for at most
        ' this one slot per page.
        Dim i As Integer = LastRec
        LastRec += 1

        LeftMargin = e.MarginBounds.Left
        SF.Alignment = StringAlignment.Near

        'πάνω αριστερό
        TextBox = New RectangleF(LeftMargin, TopMargin - 30, e.MarginBounds.Width / 2, 22)
        ' The school name fills the left half and the school year the right half of a 22-high
        ' band, 30 units above the top margin. It is drawn on every page.
        e.Graphics.DrawString(aSchoolName(0).SchoolName, fntBold, Brushes.Black, TextBox, SF)
        LeftMargin += TextBox.Width

        SF.Alignment = StringAlignment.Far
        'πάνω δεξιό
        TextBox = New RectangleF(LeftMargin, TopMargin - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & aSchoolName(0).SchoolYear, fntBold, Brushes.Black, TextBox, SF)

        LeftMargin = e.MarginBounds.Left


        Dim q As Integer = 0
        ' i < LastRec holds only for the slot taken above, so the body runs once per call. The And
        ' also evaluates both sides, which is harmless here.
        Do While i < aRooms.Count And i < LastRec

            Dim Room = aRooms(i)
            Dim iDate As String = aDates(i).ToString("yyyy/MM/dd")
            ' Formatting to HH:mm and converting back drops any seconds and the original date
            ' part, so iTime carries only hours and minutes.
            Dim iTime As Date = aTimes(i).ToString("HH:mm")
            Dim iSubject As String = aSubjects(i)

            ' Room and subject have single quotes doubled before being placed in the string.
            ' StartTime is matched with Like on the HH:mm prefix, so a stored value such as
            ' "09:00:00" also matches "09:00". Rows are limited to this exact slot and to students
            ' who appear in tblSpecialNeedsStudents.
            Dim SQL3 As String = "SELECT DISTINCT tblExams_Students.AM AS AM, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα, tblExams_Students.ExamsSubject AS Μάθημα, tblExams_Subjects.EndTime, facilities AS Διευκολύνσεις, diefkolynseis, comments
FROM [tblExams_Students]
  JOIN Students ON Students.AM=tblExams_Students.AM
  JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
  JOIN tblSpecialNeedsStudents ON tblSpecialNeedsStudents.AM=tblExams_Students.AM
  WHERE ExamRoom='" & Replace(Room, "'", "''") & "' AND tblExams_Subjects.StartTime Like '" & iTime.ToString("HH:mm") & "%' AND ExamDate='" & iDate & "' AND tblExams_Students.ExamsSubject='" & Replace(iSubject, "'", "''") & "'  AND facilities>1
  ORDER BY Class, LastName, FirstName, AM"

            Dim adoRecordset3 As DataTable = CType(RunSqlAccessR(SQL3, -10, 0), DataTable)

            ' Contains takes a string, so the integer 14 is turned into the text "14". This is a
            ' substring test, and any diefkolynseis text containing those two digits anywhere
            ' passes.
            Dim rowsOK = From sql In adoRecordset3 Where (sql("diefkolynseis").ToString.Contains(CInt(14)))
                         Select sql
            ' CopyToDataTable throws on an empty sequence, so an empty result keeps an empty table
            ' of the same schema through Clone instead.
            If rowsOK.Count > 0 Then adoRecordset3 = rowsOK.CopyToDataTable Else adoRecordset3 = adoRecordset3.Clone

            Call Sort_Students(adoRecordset3)
            Dim FirstColumnWidth As Integer = 40
            Dim AMColumnWidth As Integer = 100 : If chkdoNOTPrintAM.Checked Then AMColumnWidth = 0
            Dim user1 As Integer = 100
            Dim surname1 As Integer = 200
            Dim forename1 As Integer = 150
            Dim class1 As Integer = 60
            Dim subject As Integer = e.MarginBounds.Width - user1 - AMColumnWidth - FirstColumnWidth - surname1 - forename1 - class1

            ' The slot header is drawn only when the slot has students. Because a slot spans one
            ' page per student, this header is redrawn on every page of the slot.
            If adoRecordset3.Rows.Count > 0 Then

                'ΕΠΙΚΕΦΑΛΙΔΑ---------------------------------------------------------------------
                Dim myTitles = GetTitles(0, iSubject, "")
                Dim KatalogosAithousas_Title As String = myTitles("KatalogosAithousas_Title")
                Dim KatalogosAithousas_Class As String = myTitles("KatalogosAithousas_Class")

                'Καθορίζω τα έτη
                Dim FirstYear As String = Trim(Split(aSchoolName(0).SchoolYear, "-")(1))
                If aDates(i).Month = 12 Then FirstYear = Trim(Split(aSchoolName(0).SchoolYear, "-")(0))

                SF.Alignment = StringAlignment.Center
                'ΣΤΟΙΧΕΙΑ ΣΧΟΛΕΙΟΥ - ΕΞΕΤΑΣΕΙΣ
                '--------------------------------------------
                'ΚΑΤΑΛΟΓΟΣ ΑΙΘΟΥΣΑΣ
                TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 22)
                e.Graphics.DrawString(KatalogosAithousas_Title, fntItalicUnderline, Brushes.Black, TextBox, SF)
                TopMargin += TextBox.Height

                'ΣΤΟΙΧΕΙΑ ΤΑΞΗΣ 
                '---------------
                TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 22)
                e.Graphics.DrawString(KatalogosAithousas_Class, fntItalicUnderline, Brushes.Black, TextBox, SF)
                TopMargin += TextBox.Height

                Dim SubTitle As String = "Έντυπο καταγραφής μικρών διαλειμμάτων"
                TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 22)
                e.Graphics.DrawString(SubTitle, fntItalicUnderline, Brushes.Black, TextBox, SF)
                TopMargin += TextBox.Height

                Dim w As Integer = 110
                SF.Alignment = StringAlignment.Far

                'Μάθημα
                TextBox = New RectangleF(LeftMargin, TopMargin, w, 22)
                e.Graphics.DrawString("Μάθημα: ", fntRegular, Brushes.Black, TextBox, SF)
                LeftMargin += TextBox.Width

                SF.Alignment = StringAlignment.Near
                TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - w, 22)
                ' Every row shares the same subject because of the WHERE clause, so the first row
                ' stands for the slot.
                e.Graphics.DrawString(getFixedExamSubject(adoRecordset3.Rows(0)("Μάθημα")), fntBoldItalicUnderline, Brushes.Black, TextBox, SF)
                LeftMargin = e.MarginBounds.Left
                TopMargin += TextBox.Height

                SF.Alignment = StringAlignment.Far

                'Ημέρα
                TextBox = New RectangleF(LeftMargin, TopMargin, w, 22)
                e.Graphics.DrawString("Ημερομηνία: ", fntRegular, Brushes.Black, TextBox, SF)
                LeftMargin += TextBox.Width

                SF.Alignment = StringAlignment.Near
                TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - w, 22)
                e.Graphics.DrawString(aDates(i).ToString("dddd, dd MMMM yyyy"), fntBoldItalicUnderline, Brushes.Black, TextBox, SF)
                LeftMargin = e.MarginBounds.Left
                TopMargin += TextBox.Height

                SF.Alignment = StringAlignment.Far

                'Ώρα
                TextBox = New RectangleF(LeftMargin, TopMargin, w, 22)
                e.Graphics.DrawString("Ώρα: ", fntRegular, Brushes.Black, TextBox, SF)
                LeftMargin += TextBox.Width

                SF.Alignment = StringAlignment.Near
                TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - w, 22)
                ' An EndTime of 00:00 is treated as having no end time: only the start time is
                ' shown, and the duration row below is left blank.
                If CDate(adoRecordset3.Rows(0)("EndTime")).ToString("HH:mm") = "00:00" Then
                    e.Graphics.DrawString(iTime.ToString("HH:mm"), fntBoldItalicUnderline, Brushes.Black, TextBox, SF)
                Else
                    e.Graphics.DrawString(iTime.ToString("HH:mm") & " - " & CDate(adoRecordset3.Rows(0)("EndTime")).ToString("HH:mm"), fntBoldItalicUnderline, Brushes.Black, TextBox, SF)
                End If
                LeftMargin = e.MarginBounds.Left
                TopMargin += TextBox.Height

                'Διάρκεια
                SF.Alignment = StringAlignment.Far
                TextBox = New RectangleF(LeftMargin, TopMargin, w, 22)
                If CDate(adoRecordset3.Rows(0)("EndTime")).ToString("HH:mm") = "00:00" Then
                Else
                    e.Graphics.DrawString("Διάρκεια: ", fntRegular, Brushes.Black, TextBox, SF)
                    LeftMargin += TextBox.Width

                    ' The duration is in minutes between start and end. For example, 09:00 to
                    ' 11:30 gives 150, so Hours is 2 and Minutes is 30, which prints "2 Ώρες και
                    ' 30 λεπτά.". Exactly 60 minutes prints "1 Ώρα " with no minutes part. Abs
                    ' keeps the figures positive if the end comes before the start.
                    Dim Duration As Long = DateDiff(DateInterval.Minute, iTime, CDate(adoRecordset3.Rows(0)("EndTime")))
                    Dim Hours As Integer = Math.Abs(Duration) \ 60
                    Dim Minutes As Integer = Math.Abs(Duration) Mod 60

                    Dim stDuration As String = Hours & " "
                    If Hours = 1 Then stDuration &= "Ώρα " Else stDuration &= "Ώρες "
                    If Minutes > 0 Then stDuration &= "και " & Minutes & " λεπτά."
                    SF.Alignment = StringAlignment.Near
                    TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - w, 22)
                    e.Graphics.DrawString(stDuration, fntBoldItalicUnderline, Brushes.Black, TextBox, SF)
                End If
                LeftMargin = e.MarginBounds.Left
                ' TopMargin advances even when the duration was skipped, so the blank row still
                ' takes its 22 units.
                TopMargin += TextBox.Height

                'ΤΑΞΗ
                '----
                TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 22)

                SF.Alignment = StringAlignment.Far

                'Αίθουσα
                TextBox = New RectangleF(LeftMargin, TopMargin, w, 22)
                e.Graphics.DrawString("Αίθουσα: ", fntRegular, Brushes.Black, TextBox, SF)
                LeftMargin += TextBox.Width

                SF.Alignment = StringAlignment.Near
                TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - w, 22)
                e.Graphics.DrawString(Room, fntBoldItalicUnderline, Brushes.Black, TextBox, SF)

                LeftMargin = e.MarginBounds.Left
                TopMargin += TextBox.Height

                TopMargin += 10

                ' This leaves a gap of 10 plus one row height plus 2 between the slot header and
                ' the student block.
                TopMargin += TextBox.Height + 2

            End If

            Dim q1 As Integer = 1
            Dim adoRecordset As DataTable = Nothing
            Dim SQL1 As String = "SELECT * FROM " & TimeTable2Use
            adoRecordset = CType(RunSqlAccessR(SQL1, -10, 0), DataTable)

            ' q counts this slot's rows from 1 upward across all of its pages. Rows up to LastRec2
            ' were printed on earlier pages and are skipped.
            For Each Row As DataRow In adoRecordset3.Rows
                q += 1
                If q > LastRec2 Then
                    'ΠΡΟΣΘΗΚΗ ΤΑΚΤΙΚΩΝ--------------------------------
                    If IsNothing(tblRegistration_Students) Then
                        CopyTabletblRegistration_Students()
                    End If

                    Dim TempArr = (From rs In tblRegistration_Students Where rs("AM") = Row.Item("AM") Select rs("Sex"))
                    Dim Sex As String = ""
                    If TempArr.Count > 0 Then Sex = TempArr(0).ToString
                    Dim GendMessage As String = "Στοιχεία Μαθητή/τριας:"
                    ' "Θ" selects the female wording and "Α" the male wording. Any other value, or
                    ' no registration row at all, keeps the neutral heading.
                    If Sex = "Θ" Then
                        GendMessage = "Στοιχεία Μαθήτριας:"
                    ElseIf Sex = "Α" Then
                        GendMessage = "Στοιχεία Μαθητή:"
                    End If

                    'ΣΤΟΙΧΕΙΑ ΜΑΘΗΤΗ/ΤΡΙΑΣ--------------------------------------------
                    '-----------------------
                    LeftMargin = e.MarginBounds.Left

                    SF.Alignment = StringAlignment.Far

                    'Στοιχεία Μαθητή/τριας
                    TextBox = New RectangleF(LeftMargin, TopMargin, 190, 22)
                    e.Graphics.DrawString(GendMessage, fntRegular, Brushes.Black, TextBox, SF)
                    LeftMargin += TextBox.Width

                    SF.Alignment = StringAlignment.Near

                    TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin, 22)
                    ' AM, surname, first name and class are joined with single spaces on one line.
                    e.Graphics.DrawString(Row.Item("AM") & " " & Row.Item("Επίθετο") & " " & Row.Item("Όνομα") & " " & Row.Item("Τμήμα"), fntBoldItalicUnderline, Brushes.Black, TextBox, SF)
                    LeftMargin += TextBox.Width
                    TopMargin += TextBox.Height

                    ' The facilities and comments lines are indented 50 units from the left
                    ' margin.
                    LeftMargin = e.MarginBounds.Left + 50

                    SF.Alignment = StringAlignment.Far

                    'Διευκολύνσεις
                    TextBox = New RectangleF(LeftMargin, TopMargin, 140, 22)
                    e.Graphics.DrawString("Διευκολύνσεις: ", fntRegular, Brushes.Black, TextBox, SF)
                    LeftMargin += TextBox.Width

                    SF.Alignment = StringAlignment.Near

                    TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin, 22)
                    e.Graphics.DrawString(Row.Item("diefkolynseis"), fntBoldItalicUnderline, Brushes.Black, TextBox, SF)
                    LeftMargin += TextBox.Width
                    TopMargin += TextBox.Height

                    LeftMargin = e.MarginBounds.Left + 50

                    SF.Alignment = StringAlignment.Far

                    'Παρατηρήσεις
                    TextBox = New RectangleF(LeftMargin, TopMargin, 140, 22)
                    e.Graphics.DrawString("Παρατηρήσεις: ", fntRegular, Brushes.Black, TextBox, SF)
                    LeftMargin += TextBox.Width

                    SF.Alignment = StringAlignment.Near

                    TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin, 22)
                    e.Graphics.DrawString(Row.Item("comments"), fntBoldItalicUnderline, Brushes.Black, TextBox, SF)
                    LeftMargin += TextBox.Width
                    TopMargin += TextBox.Height + 10

                    'ΔΙΑΛΕΙΜΜΑΤΑ
                    Dim cnt() As Integer = {50, 241, 220, 180}
                    Dim com() As String = {"Α/Α", "Ώρα Έναρξης Διαλείμματος", "Ώρα Λήξης Διαλείμματος", "Διάρκεια (σε λεπτά)"}
                    Dim width As Integer = e.MarginBounds.Width
                    For m1 = 0 To 3
                        width -= cnt(m1)
                    Next
                    ' This is the left offset that centres the table. Integer /= divides as
                    ' floating point and rounds the result back, so a margin width of 791 gives
                    ' (791 - 691) / 2 = 50, and an odd remainder rounds to even.
                    width /= 2
                    LeftMargin = e.MarginBounds.Left + width
                    For m1 = 0 To 3
                        SF.Alignment = StringAlignment.Far
                        TextBox = New RectangleF(LeftMargin, TopMargin, cnt(m1), 22)
                        e.Graphics.DrawString(com(m1), fntBoldItalicUnderline, Brushes.Black, TextBox, SF)

                        e.Graphics.DrawRectangle(Pens.Black, TextBox.Left, TextBox.Top, TextBox.Width, TextBox.Height)
                        LeftMargin += TextBox.Width
                    Next
                    TopMargin += TextBox.Height + 5
                    ' Ten blank rows are drawn, numbered 1. to 10. in the first column only, each
                    ' 22 high with 5 units between rows, for handwritten break times.
                    For m2 As Integer = 0 To 9
                        LeftMargin = e.MarginBounds.Left + width
                        For m1 = 0 To 3
                            SF.Alignment = StringAlignment.Far
                            TextBox = New RectangleF(LeftMargin, TopMargin, cnt(m1), 22)
                            GendMessage = ""
                            If (m1 = 0) Then
                                GendMessage = m2 + 1
                                GendMessage &= "."
                            End If
                            e.Graphics.DrawString(GendMessage, fntBoldItalicUnderline, Brushes.Black, TextBox, SF)
                            e.Graphics.DrawRectangle(Pens.Black, TextBox.Left, TextBox.Top, TextBox.Width, TextBox.Height)
                            LeftMargin += TextBox.Width
                        Next
                        TopMargin += TextBox.Height + 5
                    Next
                    LeftMargin = e.MarginBounds.Left + width
                    'Γραμμή
                    TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - width * 2, 1)
                    e.Graphics.DrawRectangle(Pens.Black, TextBox.Left, TextBox.Top, TextBox.Width, TextBox.Height)
                    LeftMargin += TextBox.Width
                    TopMargin += 5

                    LeftMargin = e.MarginBounds.Left + width
                    'Συνολικός χρόνος σε λεπτά
                    SF.Alignment = StringAlignment.Far
                    ' The label box covers every column but the last and is right-aligned, so the
                    ' label ends just before an empty framed box under the duration column. That
                    ' box is left for the handwritten total.
                    TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - width * 2 - cnt(cnt.Length - 1), 22)
                    e.Graphics.DrawString("Συνολικός χρόνος σε λεπτά:", fntBoldItalicUnderline, Brushes.Black, TextBox, SF)
                    LeftMargin += TextBox.Width

                    SF.Alignment = StringAlignment.Far
                    TextBox = New RectangleF(LeftMargin, TopMargin, cnt(cnt.Length - 1), 22)
                    e.Graphics.DrawString("", fntBoldItalicUnderline, Brushes.Black, TextBox, SF)
                    e.Graphics.DrawRectangle(Pens.Black, TextBox.Left, TextBox.Top, TextBox.Width, TextBox.Height)
                    LeftMargin += TextBox.Width
                    TopMargin += TextBox.Height
                    TopMargin += 20
                    LeftMargin = e.MarginBounds.Left
                    SF.Alignment = StringAlignment.Far
                    ' This 66-high frame encloses the 22-high "Σημείωση:" line and the 44-high
                    ' note text drawn below it.
                    TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 66)
                    e.Graphics.DrawRectangle(Pens.Black, TextBox.Left, TextBox.Top, TextBox.Width, TextBox.Height)

                    LeftMargin = e.MarginBounds.Left
                    SF.Alignment = StringAlignment.Near
                    TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 22)
                    e.Graphics.DrawString("Σημείωση:", fntBoldItalicUnderline, Brushes.Black, TextBox, SF)
                    TopMargin += TextBox.Height
                    LeftMargin = e.MarginBounds.Left + 10
                    SF.Alignment = StringAlignment.Near
                    TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 44)
                    e.Graphics.DrawString("Ο συνολικός χρόνος των παραχωρούμενων διαλειμμάτων δεν θα πρέπει να υπερβαίνει τα 20 λεπτά", fntBoldItalicUnderline, Brushes.Black, TextBox, SF)
                    TopMargin += TextBox.Height
                    TopMargin += 20

                    'Εμφάνιση επιτηρητών---------------------------------  
                    Dim SQL4 As String = "SELECT * FROM (
SELECT DISTINCT Supervisor,'Επιτήρηση' AS Comment
FROM [tblExams_Students]
  JOIN Students ON Students.AM=tblExams_Students.AM
  JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
   WHERE ExamRoom='" & Replace(Room, "'", "''") & "' AND tblExams_Subjects.StartTime='" & iTime.ToString("HH:mm") & "' AND ExamDate='" & iDate & "' AND tblExams_Students.ExamsSubject='" & Replace(iSubject, "'", "''") & "'
  UNION
  SELECT [Supervisor]
   , Comment
  FROM [tblExams_ExtraRooms]
  WHERE ExamRoom='" & Replace(Room, "'", "''") & "' AND Comment<>'Ακουστικό' AND Comment<>'Ορθογραφία' AND StartTime='" & iTime.ToString("HH:mm") & "' AND ExamDate='" & iDate & "') AS Set01
  ORDER BY CASE WHEN Comment = 'Επιτήρηση' THEN ' 1' WHEN Comment = 'Διευκολύνσεις' THEN ' 2' WHEN Comment = 'Μεταγραφέας' THEN ' 3' ELSE Supervisor END ASC"
                    Dim adoRecordset4 As DataTable = CType(RunSqlAccessR(SQL4, -10, 0), DataTable)
                    LeftMargin = e.MarginBounds.Left

                    SF.Alignment = StringAlignment.Near
                    TextBox = New RectangleF(LeftMargin, TopMargin, 120, 30)
                    ' The singular label is used only for exactly one row; zero rows also get the
                    ' plural.
                    If adoRecordset4.Rows.Count = 1 Then e.Graphics.DrawString("Επιτηρητής: ", fntItalicUnderline, Brushes.Black, TextBox, SF) Else e.Graphics.DrawString("Επιτηρητές: ", fntItalicUnderline, Brushes.Black, TextBox, SF)

                    LeftMargin += TextBox.Width
                    ' RightColumn1 is the x position where the names column starts, just right of
                    ' the label. It is kept so every supervisor row lines up.
                    Dim RightColumn1 As Integer = LeftMargin

                    For Each sql As DataRow In adoRecordset4.Rows
                        ' Rows with a role other than regular supervision show that role in
                        ' parentheses. It is right-aligned in the space before the names column,
                        ' on the same line as the name.
                        If sql("Comment") <> "Επιτήρηση" Then
                            'ΑΡΧΙΚΑ
                            LeftMargin = e.MarginBounds.Left
                            SF.Alignment = StringAlignment.Far
                            TextBox = New RectangleF(LeftMargin, TopMargin, RightColumn1 - LeftMargin, 30)
                            e.Graphics.DrawString("(" & sql("Comment") & ")", fntBold, Brushes.Black, TextBox, SF)
                        End If
                        'ΙΔΙΟ ΥΨΟΣ => ΑΝΤΑΠΟΚΡΙΣΗ ΣΤΑ ΣΤΟΙΧΕΙΑ ΤΟΥ ΕΠΙΤΗΡΗΤΗ
                        LeftMargin = RightColumn1
                        SF.Alignment = StringAlignment.Near
                        TextBox = New RectangleF(LeftMargin, TopMargin, 300, 30)
                        e.Graphics.DrawString(sql("Supervisor"), fntRegular, Brushes.Black, TextBox, SF)
                        LeftMargin += TextBox.Width
                        SF.Alignment = StringAlignment.Near
                        TextBox = New RectangleF(LeftMargin, TopMargin, 300, 30)
                        e.Graphics.DrawString("Υπογραφή: ___________________________", fntRegular, Brushes.Black, TextBox, SF)
                        LeftMargin += TextBox.Width
                        ' Each supervisor line takes 45 units: a 30-high box plus 15 of spacing.
                        TopMargin += TextBox.Height + 15
                    Next
                    q1 += 1
                    TopMargin += TextBox.Height


                    'ΑΝ ΔΕΝ ΕΙΝΑΙ ΤΕΛΕΥΤΑΙΑ---------------------------
                    If (Not q = adoRecordset3.Rows.Count) And (q - LastRec2) >= 1 Then
                        'ΓΡΑΜΜΗ
                        TopMargin += 2
                        LeftMargin = e.MarginBounds.Left
                        TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 1)
                        e.Graphics.DrawRectangle(Pens.Black, TextBox.Left, TextBox.Top, TextBox.Width, TextBox.Height)
                        TopMargin += TextBox.Height
                        TopMargin += 2 * TextBox.Height
                        LeftMargin = e.MarginBounds.Left

                        'ΗΜΕΡΟΜΗΝΙΑ ΕΚΤΥΠΩΣΗΣ
                        '----------------------
                        TopMargin = e.MarginBounds.Bottom
                        SF.Alignment = StringAlignment.Far
                        TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 30)
                        e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & GetDateTimeFromSQLServer.ToString("dddd dd MMMM yyy"), fntBold, Brushes.Black, TextBox, SF)

                        '================================================
                        LastRec -= 1
                        LastRec2 = q
                        e.HasMorePages = True
                        Exit Sub
                    End If
                End If
            Next

            ' After the slot's last student, LastRec2 returns to 0 so the next slot starts from
            ' its first row. A slot with no matching students still reaches this point, and its
            ' page carries only the top header, this rule and the print date.
            LastRec2 = 0
            Dim newPen As New Pen(Color.Black)
            newPen.DashStyle = Drawing2D.DashStyle.Dash
            TopMargin += 2

            LeftMargin = e.MarginBounds.Left
            TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 1)
            e.Graphics.DrawRectangle(Pens.Black, TextBox.Left, TextBox.Top, TextBox.Width, TextBox.Height)
            TopMargin += TextBox.Height
            TopMargin += 2 * TextBox.Height
            LeftMargin = e.MarginBounds.Left

            'ΗΜΕΡΟΜΗΝΙΑ ΕΚΤΥΠΩΣΗΣ
            '----------------------
            TopMargin = e.MarginBounds.Bottom
            SF.Alignment = StringAlignment.Far
            TextBox = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 30)
            e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & GetDateTimeFromSQLServer.ToString("dddd dd MMMM yyy"), fntBold, Brushes.Black, TextBox, SF)
            TopMargin += e.PageSettings.Margins.Top

            ' i now equals LastRec, which ends the loop, so the check below sees the index of the
            ' next slot.
            i += 1
        Loop

        ' More slots remain, so another page is requested. When the last slot is done,
        ' HasMorePages stays False and the job ends.
        If i < aRooms.Count Then
            e.HasMorePages = True
            stTeaching_All = ""
            Exit Sub
        End If


    End Sub

End Class
