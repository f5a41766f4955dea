' Prints a per-subject list of students who have facilities, one page per PrintPage call, for each
' exam subject selected in dgvExetazomena. Each subject gets a header block, a bordered student
' table and a legend of the facility codes used. Three form fields carry state between calls.
' LastRec picks which of the sorted subjects to print, LastRec2 counts that subject's rows already
' printed, and PageNo decides whether the subject header is drawn. When a page fills, LastRec is
' stepped back so the next call resumes the same subject. When a subject ends and more remain, the
' counters are reset and another page is requested.
Partial Public Class FrmExams
    Inherits Form

    ''' <summary>
    ''' Each call rebuilds the subject list and re-queries the data, then uses the shared counters
    ''' to pick up where the previous page stopped.
    ''' </summary>
    Public Sub PrintDiefkolinseisperSubject_PrintPage(sender As Object, e As Drawing.Printing.PrintPageEventArgs)
        Dim lf As Single
        lf = e.MarginBounds.Left

        Dim fsz As Integer = 12
        Dim fontnm As String = "Arial"
        Dim stliBold As FontStyle = FontStyle.Bold
        Dim stliRegular As FontStyle = FontStyle.Regular
        Dim stliUBold As FontStyle = FontStyle.Underline Or FontStyle.Bold

        Dim tp As Single
        tp = e.MarginBounds.Top

        Dim rtf As RectangleF
        Dim ph As Single = 0

        ' These fonts are disposed in the Finally block, so every Exit Sub below still releases
        ' them.
        Dim fB As Font = New Font(fontnm, fsz, stliBold)
        Dim fBs As Font = New Font(fontnm, fsz + 10, stliUBold)
        Dim fBU As Font = New Font(fontnm, fsz, stliUBold)
        Dim fr As Font = New Font(fontnm, fsz - 3, stliRegular)
        Dim fn As Font = New Font(fontnm, fsz, stliRegular)

        Dim bsh As Brush = Brushes.Black
        ' This StringFormat is reused for every cell, so Alignment is set again before each draw
        ' that needs a different one.
        Dim sfm As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
        sfm.LineAlignment = StringAlignment.Center
        Try

        ' Only the first settings row is read. An empty settings table ends the page with a
        ' message before anything is drawn.
        Dim schoolinfo = From Settings In Settings_
                         Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolType = Settings("SchoolType")
        Dim countadmins As Integer = (From u In tblUsers_ Where u("userPrivilages") = 3 Select u).Count

        If schoolinfo.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf &
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε",
                   vbInformation, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        ' The whole special-needs table is loaded once per page. Each printed student is later
        ' matched against it in memory by AM.
        Dim sql As String = "SELECT * FROM tblSpecialNeedsStudents"
        Dim dtstudentswithdiefkolynseis As DataTable = RunSqlAccessR(sql, -10, 0)
        If dtstudentswithdiefkolynseis.Rows.Count = 0 Then
            MsgBox("Δεν βρέθηκαν καταχωρήσεις που να αφορούν την ειδική αγωγή." & vbCrLf &
                   "Η εκτύπωση δεν μπορεί να συνεχίσει", vbInformation, "Διευκολύνσεις")
            Exit Sub
        End If


        lf = e.MarginBounds.Left
        sfm.Alignment = StringAlignment.Near
        rtf.X = lf
        ' The school name and year sit 30 units above the top margin, each in half of the margin
        ' width, with the name left-aligned and the year right-aligned.
        rtf.Y = tp - 30
        rtf.Width = e.MarginBounds.Width / 2
        rtf.Height = 22
        e.Graphics.DrawString(schoolinfo(0).SchoolName, fr, bsh, rtf, sfm)
        lf = lf + rtf.Width

        sfm.Alignment = StringAlignment.Far
        rtf.X = lf
        rtf.Y = tp - 30
        rtf.Width = e.MarginBounds.Width / 2
        rtf.Height = 22
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & schoolinfo(0).SchoolYear, fr, bsh, rtf, sfm)

        lf = e.MarginBounds.Left
        ' Grows the array by one slot per selected grid row, copying each row's subject into the
        ' new last slot.
        Dim combinedsubjects() As String = Nothing

        For Each r As DataGridViewRow In dgvExetazomena.SelectedRows
            If IsNothing(combinedsubjects) Then
                ReDim combinedsubjects(0)
            Else
                ReDim Preserve combinedsubjects(combinedsubjects.Length)
            End If
            combinedsubjects(combinedsubjects.Length - 1) = r.Cells("Μάθημα").Value
        Next

        ' Swap sort into ascending string order, so the subjects print in the same order on every
        ' call and LastRec indexes a stable sequence.
        For k As Integer = 0 To combinedsubjects.Length - 2
            For c As Integer = k To combinedsubjects.Length - 1
                If combinedsubjects(k) > combinedsubjects(c) Then
                    Dim t As String = combinedsubjects(k)
                    combinedsubjects(k) = combinedsubjects(c)
                    combinedsubjects(c) = t
                End If
            Next
        Next

        ' LastRec is advanced at once. The overflow path steps it back so the same subject is
        ' printed again on the next page.
        Dim combinedsubject As String = combinedsubjects(LastRec)
        LastRec += 1

        ' Only students whose facilities value is above 1 are listed. Quotes in the subject are
        ' doubled so the string literal stays intact.
        Dim sqlstudent As String = "SELECT DISTINCT tblExams_Students.AM AS AM, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα, tblExams_Students.ExamsSubject AS Μάθημα, tblExams_Subjects.EndTime, facilities AS Διευκολύνσεις, ExamDate, tblExams_TimeTable.StartTime, ExamRoom" & vbCrLf &
                                   "FROM [tblExams_Students]" & vbCrLf &
                                   "  JOIN Students ON Students.AM=tblExams_Students.AM" & vbCrLf &
                                   "  JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject" & vbCrLf &
                                   "  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject" & vbCrLf &
                                   "  WHERE tblExams_Students.ExamsSubject='" & Replace(combinedsubject, "'", "''") & "'  AND facilities>1" & vbCrLf &
                                   "  ORDER BY Class, LastName, FirstName, AM"
        Dim studentsdt As DataTable = RunSqlAccessR(sqlstudent, -10, 0)
        Sort_Students(studentsdt)

        ' These values are placeholders. Both branches below overwrite them, taking the date and
        ' start time from the first student row or else from the timetable.
        Dim einaisthmera As String = CDate(Now.ToString("yyyy/MM/dd"))
        Dim einaiwra As Date = Now.ToString("HH:mm")

        If studentsdt.Rows.Count > 0 Then
            Dim firstStudentRow As DataRow = studentsdt.Rows(0)
            einaisthmera = CDate(firstStudentRow("ExamDate")).ToString("yyyy/MM/dd")
            einaiwra = CDate(firstStudentRow("StartTime")).ToString("HH:mm")
        Else
            ' With no matching students, the date and start time still come from the subject's
            ' timetable entry, so the header can be drawn. The first timetable row is used.
            Dim sqld As String = "SELECT DISTINCT ExamDate, StartTime, EndTime FROM tblExams_TimeTable WHERE ExamsSubject='" & Replace(combinedsubject, "'", "''") & "'"
            Dim dtd As DataTable = RunSqlAccessR(sqld, -10, 0)
            Dim examTimeRow As DataRow = dtd.Rows(0)
            einaisthmera = CDate(examTimeRow("ExamDate")).ToString("yyyy/MM/dd")
            einaiwra = CDate(examTimeRow("StartTime")).ToString("HH:mm")
        End If

        Dim w1 As Integer = 40 'AA
        Dim w2 As Integer = 80 'A.M.
        If chkdoNOTPrintAM.Checked Then
            w2 = 0
        End If
        Dim w3 As Integer = 80 'Τμήμα
        Dim w4 As Integer = 200 'Διευκολύνσεις
        Dim w5 As Integer = 150 'Παρατηρήσεις
        Dim w6 As Integer = 100 'Αίθουσα
        ' The name column takes whatever width remains. For example, with a margin width of 750 it
        ' gets 750-40-80-80-200-150-100 = 100, or 180 when the AM column is hidden and w2 is 0.
        Dim w7 As Integer = e.MarginBounds.Width - w3 - w2 - w1 - w4 - w5 - w6

        '=======================================================================================================
        If PageNo = 1 Then
            ' GetTitles must return both keys read below, or the lookup throws.
            Dim subjectTitles As Dictionary(Of String, String) = GetTitles(0, combinedsubject, "")
            Dim KatalogosAithousas_Title As String = subjectTitles("KatalogosAithousas_Title")
            Dim KatalogosAithousas_Class As String = subjectTitles("KatalogosAithousas_Class")
            ' Takes the second part of a SchoolYear of the form "X-Y", or the first part when the
            ' exam month is December.
            Dim KatalogosAithousas_Hmeromhnia As String =
                Trim(Split(schoolinfo(0).SchoolYear, "-")(1))
            If CDate(einaisthmera).Month = 12 Then
                KatalogosAithousas_Hmeromhnia = Trim(Split(schoolinfo(0).SchoolYear, "-")(0))
            End If

            sfm.Alignment = StringAlignment.Center
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = e.MarginBounds.Width
            rtf.Height = 22
            e.Graphics.DrawString(KatalogosAithousas_Title, fBU, Brushes.Black, rtf, sfm)
            tp += rtf.Height

            rtf.X = lf
            rtf.Y = tp
            rtf.Width = e.MarginBounds.Width
            rtf.Height = 22
            e.Graphics.DrawString(KatalogosAithousas_Class, fBU, Brushes.Black, rtf, sfm)
            tp += rtf.Height

            rtf.X = lf
            rtf.Y = tp
            rtf.Width = e.MarginBounds.Width
            rtf.Height = 22
            e.Graphics.DrawString("Κατάλογος διευκολύνσεων μαθητών (ανά μάθημα)", fBU, Brushes.Black, rtf, sfm)
            tp += rtf.Height


            ' Each label is right-aligned in a 110-wide cell, and its value is left-aligned in the
            ' rest of the line.
            Dim leftoffset As Integer = 110
            sfm.Alignment = StringAlignment.Far
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = leftoffset
            rtf.Height = 22
            e.Graphics.DrawString("Μάθημα: ", fn, Brushes.Black, rtf, sfm)
            lf = lf + rtf.Width
            sfm.Alignment = StringAlignment.Near
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = e.MarginBounds.Width - leftoffset
            rtf.Height = 22
            e.Graphics.DrawString(getFixedExamSubject(combinedsubject), fB, Brushes.Black, rtf, sfm)
            lf = e.MarginBounds.Left
            tp = tp + rtf.Height

            sfm.Alignment = StringAlignment.Far
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = leftoffset
            rtf.Height = 22
            e.Graphics.DrawString("Ημερομηνία: ", fn, Brushes.Black, rtf, sfm)
            lf = lf + rtf.Width
            sfm.Alignment = StringAlignment.Near
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = e.MarginBounds.Width - leftoffset
            rtf.Height = 22
            e.Graphics.DrawString(CDate(einaisthmera).ToString("dddd, dd MMMM yyyy"), fB, Brushes.Black, rtf, sfm)
            lf = e.MarginBounds.Left
            tp = tp + rtf.Height

            sfm.Alignment = StringAlignment.Far
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = leftoffset
            rtf.Height = 22
            e.Graphics.DrawString("Ώρα: ", fn, Brushes.Black, rtf, sfm)
            lf = lf + rtf.Width
            sfm.Alignment = StringAlignment.Near
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = e.MarginBounds.Width - leftoffset
            rtf.Height = 22
            ' An end time of 00:00, or no student rows at all, is treated as no end time, so only
            ' the start time is shown.
            If studentsdt.Rows.Count = 0 OrElse CDate(studentsdt.Rows(0)("EndTime")).ToString("HH:mm") = "00:00" Then
                e.Graphics.DrawString(einaiwra.ToString("HH:mm"), fB, Brushes.Black, rtf, sfm)
            Else
                e.Graphics.DrawString(einaiwra.ToString("HH:mm") & " - " & CDate(studentsdt.Rows(0)("EndTime")).ToString("HH:mm"), fB, Brushes.Black, rtf, sfm)
            End If
            lf = e.MarginBounds.Left
            tp = tp + rtf.Height

            sfm.Alignment = StringAlignment.Far
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = leftoffset
            rtf.Height = 22
            ' The empty branch leaves the duration line blank but still advances tp below, so the
            ' spacing stays the same.
            If studentsdt.Rows.Count = 0 OrElse CDate(studentsdt.Rows(0)("EndTime")).ToString("HH:mm") = "00:00" Then
            Else
                e.Graphics.DrawString("Διάρκεια: ", fn, Brushes.Black, rtf, sfm)
                lf = lf + rtf.Width
                ' The duration is in whole minutes. For example, a 90-minute exam gives 90\60 = 1
                ' and 90 Mod 60 = 30, printed as "1 Ώρα και 30 λεπτά.", while 120 gives "2 Ώρες "
                ' with no minutes part.
                Dim dur = DateDiff(DateInterval.Minute, einaiwra, CDate(studentsdt.Rows(0)("EndTime")))
                Dim hours As Integer = Math.Abs(dur) \ 60
                Dim minutes As Integer = Math.Abs(dur) Mod 60
                Dim cou As String = hours & " "
                If hours = 1 Then
                    cou &= "Ώρα "
                Else
                    cou &= "Ώρες "
                End If
                If minutes > 0 Then
                    cou = cou & "και " & minutes & " λεπτά."
                End If
                sfm.Alignment = StringAlignment.Near
                rtf.X = lf
                rtf.Y = tp
                rtf.Width = e.MarginBounds.Width - leftoffset
                rtf.Height = 22
                e.Graphics.DrawString(cou, fB, Brushes.Black, rtf, sfm)
            End If
            lf = e.MarginBounds.Left
            tp = tp + rtf.Height

            rtf.X = lf
            rtf.Y = tp
            rtf.Width = e.MarginBounds.Width
            rtf.Height = 22
            ' Adds a 10-unit gap between the header block and the table. The rectangle set just
            ' above is never drawn.
            tp = tp + 10
        End If

        '=======================================================================================================
        lf = e.MarginBounds.Left
        sfm.Alignment = StringAlignment.Center
        rtf.X = lf
        rtf.Y = tp
        rtf.Width = w1
        rtf.Height = 22
        e.Graphics.DrawString("AA", fB, Brushes.Black, rtf, sfm)
        e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
        lf = lf + rtf.Width

        ' The AM heading and cells are skipped together with w2 being 0, so the column edges still
        ' line up.
        If Not chkdoNOTPrintAM.Checked Then
            sfm.Alignment = StringAlignment.Center
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = w2
            rtf.Height = 22
            e.Graphics.DrawString("ΑΡ. Μ.", fB, Brushes.Black, rtf, sfm)
            e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
            lf = lf + rtf.Width
        End If

        sfm.Alignment = StringAlignment.Center
        rtf.X = lf
        rtf.Y = tp
        rtf.Width = w7
        rtf.Height = 22
        e.Graphics.DrawString("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", fB, Brushes.Black, rtf, sfm)
        e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
        lf = lf + rtf.Width

        sfm.Alignment = StringAlignment.Center
        rtf.X = lf
        rtf.Y = tp
        rtf.Width = w3
        rtf.Height = 22
        e.Graphics.DrawString("ΤΜΗΜΑ", fB, Brushes.Black, rtf, sfm)
        e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
        lf = lf + rtf.Width

        sfm.Alignment = StringAlignment.Center
        rtf.X = lf
        rtf.Y = tp
        rtf.Width = w4
        rtf.Height = 22
        e.Graphics.DrawString("ΔΙΕΥΚΟΛΥΝΣΕΙΣ", fB, Brushes.Black, rtf, sfm)
        e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
        lf = lf + rtf.Width

        sfm.Alignment = StringAlignment.Center
        rtf.X = lf
        rtf.Y = tp
        rtf.Width = w5
        rtf.Height = 22
        e.Graphics.DrawString("ΠΑΡΑΤΗΡΗΣΕΙΣ", fB, Brushes.Black, rtf, sfm)
        e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
        lf = lf + rtf.Width

        sfm.Alignment = StringAlignment.Center
        rtf.X = lf
        rtf.Y = tp
        rtf.Width = w6
        rtf.Height = 22
        e.Graphics.DrawString("ΑΙΘΟΥΣΑ", fB, Brushes.Black, rtf, sfm)
        e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
        lf = lf + rtf.Width

        ' The extra 2 units separate the heading row from the first student row.
        tp += rtf.Height + 2

        ' The legend lists the codes seen on all pages of the current subject, because the list is
        ' recreated on the subject's first page.
        If PageNo = 1 Then listofdiefkolynseistoprint = New List(Of String)

        ' nr counts every row, including skipped ones, so numbering continues across pages of the
        ' same subject.
        Dim nr As Integer = 0
        For Each frw As DataRow In studentsdt.Rows
            ' Skips the rows already printed on earlier pages of this subject. Row order stays
            ' stable because the query and Sort_Students run the same way on every call.
            If nr < LastRec2 Then
                nr += 1
                Continue For
            End If
            Dim examroom As String = frw("ExamRoom").ToString
            ' LastRec2 is advanced before drawing, so the row counts as printed even when it is
            ' the one that triggers the page break.
            LastRec2 += 1

            lf = e.MarginBounds.Left
            sfm.Alignment = StringAlignment.Far
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = w1
            rtf.Height = 22
            ' The serial number is right-aligned in the narrow first column, for example "3." for
            ' the third row of the subject.
            e.Graphics.DrawString((nr + 1) & ".", fn, Brushes.Black, rtf, sfm)
            e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
            lf = lf + rtf.Width

            If Not chkdoNOTPrintAM.Checked Then
                sfm.Alignment = StringAlignment.Center
                rtf.X = lf
                rtf.Y = tp
                rtf.Width = w2
                rtf.Height = 22
                e.Graphics.DrawString(frw("AM"), fn, Brushes.Black, rtf, sfm)
                e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
                lf = lf + rtf.Width
            End If

            sfm.Alignment = StringAlignment.Near
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = w7
            rtf.Height = 22
            e.Graphics.DrawString(frw("Επίθετο") & " " & frw("Όνομα"), fn, Brushes.Black, rtf, sfm)
            e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
            lf = lf + rtf.Width

            sfm.Alignment = StringAlignment.Center
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = w3
            rtf.Height = 22
            e.Graphics.DrawString(frw("Τμήμα"), fn, Brushes.Black, rtf, sfm)
            e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
            lf = lf + rtf.Width

            ' Matches the special-needs entry on the AM, the one key its rows carry. Only the
            ' first match is used.
            Dim frm = (From sqld As DataRow In dtstudentswithdiefkolynseis
                       Where sqld("AM") = frw("AM")
                       Select sqld).ToList()

            If frm.Count > 0 Then

                Dim astr As List(Of String) = My.Forms.frmStudentSpecialNeedsAddEdit.ret_ListOfDiefkolynseis(frm.FirstOrDefault()("diefkolynseis"))
                For Each a As String In astr
                    If Not listofdiefkolynseistoprint.Contains(a) Then
                        listofdiefkolynseistoprint.Add(a)
                    End If
                Next
                ' Measures the text wrapped to the column width, then shrinks the font one point
                ' at a time until the wrapped height fits the 22-unit cell. For example, text
                ' needing two lines at 12pt may fit at 10pt.
                Dim ms As SizeF = e.Graphics.MeasureString(frm.FirstOrDefault()("diefkolynseis"), fn, w4)
                Dim psize As Integer = fn.Size
                Dim lfo As Font = fn

                ' Each intermediate font is disposed as soon as it is replaced, except the
                ' original, which is kept in lfo.
                Do While ms.Height > 22
                    psize = psize - 1
                    Dim prevfn As Font = fn
                    fn = New Font(fn.Name, psize, fn.Style)
                    If prevfn IsNot lfo Then prevfn.Dispose()
                    ms = e.Graphics.MeasureString(frm.FirstOrDefault()("diefkolynseis"), fn, w4)
                Loop

                sfm.Alignment = StringAlignment.Near
                rtf.X = lf
                rtf.Y = tp
                rtf.Width = w4
                rtf.Height = 22
                e.Graphics.DrawString(frm.FirstOrDefault()("diefkolynseis"), fn, Brushes.Black, rtf, sfm)
                e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
                lf = lf + rtf.Width

                ' Restores the original font so later cells and the Finally block use it, and
                ' disposes only a shrunken copy.
                If fn IsNot lfo Then fn.Dispose()
                fn = lfo

                sfm.Alignment = StringAlignment.Near
                rtf.X = lf
                rtf.Y = tp
                rtf.Width = w5
                rtf.Height = 22
                e.Graphics.DrawString(frm.FirstOrDefault()("magnify").ToString, fn, Brushes.Black, rtf, sfm)
                e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
                lf = lf + rtf.Width

                'Ωρα παράδοσης
                Dim msg As String = ""
                Dim minadd As Integer = 0
                Dim minutesnote As String = ""

                ' Codes are split on ", " exactly, so "3, 7" yields "3" and "7". Contains then
                ' compares whole codes, and "3" does not match "13".
                Dim diefk() As String = frm.FirstOrDefault()("diefkolynseis").ToString.Split(New String() {", "}, StringSplitOptions.None)
                Dim diefkCat() As String = frm.FirstOrDefault()("category").ToString.Split(New String() {", "}, StringSplitOptions.None)

                ' Adds 20% of the exam length, rounded. For example, a 120-minute exam adds 24
                ' minutes. Math.Round uses banker's rounding, so 22.5 becomes 22.
                If diefk.Contains("3") Then
                    Dim d As Double = (DateDiff(DateInterval.Minute, einaiwra, CDate(studentsdt.Rows(0)("EndTime"))) * 20) / 100
                    d = Math.Round(d, 0)
                    minadd += d
                End If

                Dim lelcombinedsubject As String = getFixedExamSubject(combinedsubject)
                ' Extracts the text between the first character and the first ")". For example,
                ' "(4Β) ..." gives "4Β", which is checked against listofclassB.
                Dim subj = Mid(lelcombinedsubject, 2, InStr(lelcombinedsubject, ")") - 2)

                ' Code 4 adds 6 minutes for the listed classes and 10 for any other. A category
                ' containing "ΑΚ" adds 30 more, only when code 4 is present.
                If diefk.Contains("4") Then
                    Dim listofclassB() As String = {"4Β", "4Γ", "5Β", "5Γ", "6Β", "6Γ"}

                    If listofclassB.Contains(subj) Then
                        minadd += 6
                    Else
                        minadd += 10
                    End If
                    If diefkCat.Contains("ΑΚ") Then
                        minadd += 30
                    End If
                End If

                ' Adds 10% of the exam length, rounded. It stacks with code 3, so a 120-minute
                ' exam with both codes adds 24 + 12 = 36 minutes.
                If diefk.Contains("7") Then
                    Dim d As Double = (DateDiff(DateInterval.Minute, einaiwra, CDate(studentsdt.Rows(0)("EndTime"))) * 10) / 100
                    d = Math.Round(d, 0)
                    minadd += d
                End If


                ' The extra minutes are added to the subject's end time, read from the first
                ' student row. For example, an end time of 11:00 plus 36 minutes gives 11:36.
                Dim b As Date = CDate(studentsdt.Rows(0)("EndTime"))
                b = b.AddMinutes(minadd)
                msg = b.ToString("HH:mm")

            Else
                ' Students with no special-needs entry still get empty bordered cells, so the
                ' row's grid stays complete.
                sfm.Alignment = StringAlignment.Near
                rtf.X = lf
                rtf.Y = tp
                rtf.Width = w4
                rtf.Height = 22
                e.Graphics.DrawString("", fn, Brushes.Black, rtf, sfm)
                e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
                lf = lf + rtf.Width

                sfm.Alignment = StringAlignment.Near
                rtf.X = lf
                rtf.Y = tp
                rtf.Width = w5
                rtf.Height = 22
                e.Graphics.DrawString("", fn, Brushes.Black, rtf, sfm)
                e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
                lf = lf + rtf.Width
            End If

            sfm.Alignment = StringAlignment.Center
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = w6
            rtf.Height = 22
            e.Graphics.DrawString(examroom, fn, Brushes.Black, rtf, sfm)
            e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
            lf = lf + rtf.Width

            tp += rtf.Height
            ' Breaks when the next 22-unit row would pass the bottom margin. The legend and footer
            ' are then drawn only on the subject's last page.
            If tp + rtf.Height > e.MarginBounds.Bottom Then
                PageNo += 1
                ' Undoes the earlier increment so the next call prints the same subject. PageNo
                ' above 1 suppresses the header, and LastRec2 tells where to resume.
                LastRec -= 1
                e.HasMorePages = True
                Exit Sub
            End If
            nr += 1
        Next
        'Diefkolynseis σε μορφή εξήγησης
        Dim p As Pen = New Pen(Color.Black)
        p.DashStyle = Drawing2D.DashStyle.Dash
        ' Draws a one-unit-high rectangle across the margin width as a separator line above the
        ' legend.
        tp = tp + 2
        lf = e.MarginBounds.Left
        rtf.X = lf
        rtf.Y = tp
        rtf.Width = e.MarginBounds.Width
        rtf.Height = 1
        e.Graphics.DrawRectangle(Pens.Black, rtf.Left, rtf.Top, rtf.Width, rtf.Height)
        tp += rtf.Height
        tp = tp + 2 * rtf.Height
        lf = e.MarginBounds.Left

        ' Sorting here covers the codes collected on every page of the subject, since the list is
        ' only recreated on its first page.
        listofdiefkolynseistoprint.Sort(AddressOf CustomListOfDiefkolynseisSortComparer)
        '---------------------------------------------------------------------------------------
        Dim w3col1 As Integer = 25
        Dim w3col2 As Integer = 16
        Dim wfont As Integer = 9
        Dim fRegular As New Font(fontnm, wfont, FontStyle.Regular)
        Dim fBold As New Font(fontnm, wfont, FontStyle.Bold)
        tp = tp + 15
        ' Codes and descriptions flow left to right as bold "code: " followed by its description
        ' from SpecialNeedsParoxesDic. A pair that does not fit the remaining width starts a new
        ' line.
        For i As Integer = 0 To listofdiefkolynseistoprint.Count - 1
            Dim addline As Boolean = True

            Dim sizeBold As System.Drawing.SizeF = e.Graphics.MeasureString(listofdiefkolynseistoprint(i) & ": ", fBold)
            Dim sizeRegular As SizeF = e.Graphics.MeasureString(SpecialNeedsParoxesDic.Item(listofdiefkolynseistoprint(i)), fRegular)
            ' The wrap step uses the current rtf.Height, which is 16 after the first pair. For the
            ' first pair it is the 1-unit separator height.
            If sizeBold.Width + sizeRegular.Width > e.MarginBounds.Right - lf Then
                addline = False
                tp += rtf.Height
                lf = e.MarginBounds.Left
            End If

            sfm.Alignment = StringAlignment.Far
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = sizeBold.Width
            rtf.Height = w3col2
            e.Graphics.DrawString(listofdiefkolynseistoprint(i) & ": ", fBold, Brushes.Black, rtf, sfm)
            lf = lf + rtf.Width


            sfm.Alignment = StringAlignment.Near
            rtf.X = lf
            rtf.Y = tp
            rtf.Width = sizeRegular.Width
            rtf.Height = w3col2
            e.Graphics.DrawString(SpecialNeedsParoxesDic.Item(listofdiefkolynseistoprint.Item(i)), fRegular, Brushes.Black, rtf, sfm)
            lf = lf + rtf.Width
        Next
        fRegular.Dispose()
        fBold.Dispose()
        p.Dispose()
        lf = e.MarginBounds.Left
        ' The print-date line is drawn starting at the bottom margin, so it lands in the bottom
        ' margin area.
        tp = e.MarginBounds.Bottom

        sfm.Alignment = StringAlignment.Far
        rtf.X = lf
        rtf.Y = tp
        rtf.Width = e.MarginBounds.Width
        rtf.Height = 30
        e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & GetDateTimeFromSQLServer().ToString("dddd dd MMMM yyy"), fr, Brushes.Black, rtf, sfm)

        ' Another subject remains, so the row counter and page number are reset and one more page
        ' is requested. Otherwise HasMorePages stays unset and printing ends.
        If LastRec < combinedsubjects.Length Then
            LastRec2 = 0
            PageNo = 1
            e.HasMorePages = True
        End If
        Finally
            ' fn is disposed here only after being restored to the original font, so intermediate
            ' fonts from the shrink loop are not disposed twice.
            fB.Dispose()
            fBs.Dispose()
            fBU.Dispose()
            fr.Dispose()
            fn.Dispose()
            sfm.Dispose()
        End Try
    End Sub

End Class
