' Draws one printed page of a sheet for handing over and receiving exam papers, one exam date and
' start time per sheet. Each call first builds the list of exam dates from the calendar selection
' and the time filter. It then picks the date by LastRec and the time slot by LastRec2, and lays
' out a table of rooms with subjects, expected and actual student counts and supervisors. Unless
' ParalaviEpitropi is set, a second half lists the matching teachers. The counters LastRec,
' LastRec2, LastRec3, LastRoomRec and PageNo carry progress between calls, and e.HasMorePages asks
' for the next call. This method never sets LastRec back to zero, so these counters must be at
' their starting values when a print job begins.
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.Win32

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page. Across calls it walks the dates in Arr, and within a date each
    ''' start-time slot. A slot whose rooms overflow the page continues on the following pages, from
    ''' the room where it stopped.
    ''' </summary>
    Sub PrintParalaviParadosi_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' lmAfter is the running x position of the next cell and tm the running y position. Every
        ' drawing step advances one or both of them, so the order of the drawing blocks below sets
        ' the layout.
        Dim lmAfter As Single = e.MarginBounds.Left
        ' Base row height, used for the header rows and as the unit for the summary box (5 * 16 =
        ' 80 high).
        Dim hGap As Integer = 16
        ' All fonts derive from this size: 10 for body and bold text, 20 for fontTopics and 7 for
        ' the school-name header.
        Dim textSize As Integer = 10
        Dim fName As String = "Arial"
        Dim BoldStyle As FontStyle = FontStyle.Bold
        Dim LightStyle As FontStyle = FontStyle.Regular
        Dim UnderlineStyle As System.Drawing.FontStyle = (FontStyle.Bold Or FontStyle.Underline)
        Dim tm As Single = e.MarginBounds.Top
        Dim cellBounds As RectangleF
        Dim zeroWidth As Single = 0.0F
        ' Row index in the date's timetable rows where the current time slot starts. A page break
        ' rewinds LastRec2 to it, so the same slot is rebuilt on the next page.
        Dim startedNumbers As Integer = 0

        ' Fonts are created on every page and released in the Finally block, including on the
        ' early Exit Sub paths.
        Dim fontBold As New Font(fName, textSize, BoldStyle)
        Dim fontTopics As New Font(fName, textSize + 10, UnderlineStyle)
        Dim fontMyriad As New Font(fName, textSize, UnderlineStyle)
        Dim fontExtraSmall As New Font(fName, textSize - 3, LightStyle)
        Dim fontSmall As New Font(fName, textSize, LightStyle)

        Dim br As System.Drawing.Brush = Brushes.Black
        ' LineLimit keeps only whole text lines that fit in a cell. This one StringFormat is
        ' reused and its Alignment and LineAlignment are changed between sections, so each block
        ' depends on the values the block before it left.
        Dim sFormat As New StringFormat(StringFormatFlags.LineLimit) With {.LineAlignment = StringAlignment.Center}
        Try
        ' Only the first settings row is read below. Indexing this query result in VB uses
        ' ElementAtOrDefault, which is why the Count check must come first.
        Dim SchoolSettings = From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolType = Settings("SchoolType")
        Dim UsersAdmin As Integer = (From u In tblUsers_ Where u("userPrivilages") = 3 Select u).Count
        ' With no settings row the page ends at once. HasMorePages keeps its default of False, so
        ' the print job stops after this page.
        If SchoolSettings.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If
        sFormat.Alignment = StringAlignment.Near
        ' The school name goes in the left half of a 22-high strip placed 30 units above the top
        ' margin, so it sits inside the top margin area.
        cellBounds = New RectangleF(lmAfter, tm - 30, e.MarginBounds.Width / 2, 22)
        With e.Graphics
            .DrawString(SchoolSettings(0).SchoolName, fontExtraSmall, Brushes.Black, cellBounds, sFormat)
        End With
        lmAfter += cellBounds.Width
        ' The school year takes the right half of the same strip, right-aligned, so the two header
        ' texts sit at opposite edges.
        sFormat.Alignment = StringAlignment.Far
        cellBounds = New RectangleF(lmAfter, tm - 30, e.MarginBounds.Width / 2, 22)
        With e.Graphics
            .DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SchoolSettings(0).SchoolYear, fontExtraSmall, Brushes.Black, cellBounds, sFormat)
        End With

        lmAfter = e.MarginBounds.Left

        Dim sSQL As String
        Dim DT As DataTable
        Dim i As Integer
        ' Arr collects the exam dates to print in ascending order. It stays Nothing when no date
        ' qualifies, and the check after both branches relies on that.
        Dim Arr() As Date
        ' With the all-dates option, every exam date from the selected start onward is printed.
        ' The end of the selection is ignored, and a chosen time keeps only dates with an exam at that time.
        If chkDailyReportAll.Checked Then
            ' The date is turned into a yyyy/MM/dd string and compared as a literal inside the SQL
            ' text.
            Dim StartDate As String = MCDailyReport.SelectionStart.ToString("yyyy/MM/dd")
            Dim sTimeFilter As String = ""
            ' Index 0 of the time combo means any time. Otherwise the combo text is matched as a
            ' substring through LIKE, with single quotes doubled so the text stays inside the SQL
            ' literal.
            If cbPrintWhat_Time.SelectedIndex <> 0 Then sTimeFilter = " AND StartTime like '%" & cbPrintWhat_Time.Text.Replace("'", "''") & "%'"
            ' DISTINCT with ORDER BY gives one row per exam date in ascending order, so Arr comes
            ' out sorted.
            sSQL = "SELECT DISTINCT(ExamDate) FROM tblExams_TimeTable WHERE ExamDate>='" & StartDate & "'" & sTimeFilter & "  ORDER BY ExamDate"
            DT = RunSqlAccessR(sSQL, -10, 0)
            For Each r As DataRow In DT.Rows
                If IsNothing(Arr) Then
                    ReDim Arr(0)
                Else
                    ' ReDim Preserve Arr(Arr.Length) raises the upper bound by one. For example, a
                    ' length of 2 becomes bounds 0..2, and the new date goes into index 2.
                    ReDim Preserve Arr(Arr.Length)
                End If
                Arr(Arr.Length - 1) = CDate(r("ExamDate"))
            Next
        Else
            Dim dCurrent As Date
            ' This branch loads every timetable date and time once, then filters in memory for
            ' each calendar day between the selection's start and end, both ends included.
            sSQL = "SELECT DISTINCT ExamDate, StartTime FROM tblExams_TimeTable ORDER BY ExamDate"
            DT = RunSqlAccessR(sSQL, -10, 0)
            Dim dStart As Date = MCDailyReport.SelectionRange.Start
            Dim dEnd As Date = MCDailyReport.SelectionRange.End
            dCurrent = dStart
            Do While dCurrent <= dEnd
                Dim l As List(Of DataRow)
                ' Keeps only rows whose ExamDate converts to exactly the day being checked.
                l = (From sql In DT Where CDate(sql.Item("ExamDate")) = dCurrent Select sql).ToList
                If cbPrintWhat_Time.SelectedIndex <> 0 Then
                    ' Unlike the SQL LIKE of the other branch, this filter uses String.Contains,
                    ' an ordinal, case-sensitive substring test on the StartTime text.
                    l = (From ee In l Where ee("StartTime").ToString.Contains(cbPrintWhat_Time.Text) Select ee).ToList
                End If
                ' Only days with at least one matching row are added. For example, a seven-day
                ' selection with exams on two of the days gives an Arr of length 2.
                If l.Count > 0 Then
                    If IsNothing(Arr) Then
                        ReDim Arr(0)
                    Else
                        ReDim Preserve Arr(Arr.Length)
                    End If
                    Arr(Arr.Length - 1) = dCurrent
                End If
                dCurrent = dCurrent.AddDays(1)
            Loop
        End If

        ' Both branches leave Arr as Nothing when nothing matched. The warning is shown and the
        ' job ends with HasMorePages False.
        If IsNothing(Arr) Then
            MessageBox.Show("Δεν υπάρχουν εξετάσεις για τις ημερομηνίες που επιλέξατε.", "Προειδοποίηση", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' LastRec selects the date printed on this page. A LEFT JOIN row gets Apolisi 1 when its
        ' joined student AM is non-null and non-zero, and 0 otherwise. Ordering by StartTime keeps
        ' each time slot's rows together, which the LastRec2 row indexing below depends on.
        If cbPrintWhat_Time.SelectedIndex = 0 Then
            sSQL = "SELECT DISTINCT tblExams_TimeTableID,tblExams_TimeTable.ExamsSubject,ExamDate,StartTime,EndTime,CASE WHEN ISNULL(AM,0)=0 THEN 0 ELSE 1 END AS Apolisi FROM tblExams_TimeTable LEFT JOIN tblExams_Students on tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject WHERE ExamDate='" & Arr(LastRec).ToString("yyyy/MM/dd") & "' ORDER BY StartTime"
        Else
            sSQL = "SELECT DISTINCT tblExams_TimeTableID,tblExams_TimeTable.ExamsSubject,ExamDate,StartTime,EndTime,CASE WHEN ISNULL(AM,0)=0 THEN 0 ELSE 1 END AS Apolisi FROM tblExams_TimeTable LEFT JOIN tblExams_Students on tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject WHERE ExamDate='" & Arr(LastRec).ToString("yyyy/MM/dd") & "' AND StartTime like '%" & cbPrintWhat_Time.Text.Replace("'", "''") & "%' ORDER BY StartTime"
        End If

        DT = RunSqlAccessR(sSQL, -10, 0)

        ' i keeps the row count for the whole date. It is compared with LastRec2 at the end to
        ' decide whether every slot of the date has been printed.
        i = DT.Rows.Count
        If i > 0 Then
            ' LastRec2 indexes the first row of the time slot for this page. Its start time in
            ' HH:mm form becomes the slot key used in the later exact StartTime comparisons.
            Dim sgTime As String = CDate(DT.Rows(LastRec2).Item("StartTime")).ToString("HH:mm")
            Dim sgExamDate As String = Arr(LastRec).ToString("yyyy/MM/dd")
            'Δημιουργία φιλτραρισμένου DT, τελικού πίνακα δηλαδή αυτού που θα τυπώσουμε
            Dim row() As DataRow = DT.Select("StartTime  like '" & CDate(DT.Rows(LastRec2).Item("StartTime")).ToString("HH:mm") & "%'")
            ' When the slot covers every row of the date, DT stays whole and LastRec2 stays 0.
            ' Otherwise DT is narrowed to the slot and LastRec2 moves past it. For example, rows
            ' at 08:00, 08:00 and 11:00 give DT 2 rows, startedNumbers 0 and LastRec2 2. The next
            ' slot page then gives DT 1 row, startedNumbers 2 and LastRec2 3.
            If row.Length <> DT.Rows.Count Then
                DT = row.CopyToDataTable
                startedNumbers = LastRec2
                LastRec2 += DT.Rows.Count
            End If
            Dim oTimeTable As DataTable = Nothing
            Dim tFound As Boolean = False
            ' Έλεγχος για την εύρεση της ομάδας ΕΠΑΛ/ΕΠΑΣ. Θα πρέπει να ξεκινήσει από αυτό.
            Dim j As Integer = 0
            Do While (j < DT.Rows.Count) And Not (tFound)
                Dim SQL_Class As String = "SELECT DISTINCT LEFT([ExamsSubjectOMP],1) AS Class FROM tblExams_Subjects WHERE ExamsSubject='" & DT.Rows(j).Item("ExamsSubject").ToString.Replace("'", "''") & "'"
                oTimeTable = RunSqlAccessR(SQL_Class, -10, 0)
                If oTimeTable.Rows.Count = 1 Then
                    If oTimeTable.Rows(0).Item("Class") = "Α" Then
                        j += 1
                    Else
                        tFound = True
                    End If
                Else
                    tFound = True
                End If
            Loop

            Dim sCaption As String = "ΠΑΡΑΛΑΒΗ - ΠΑΡΑΔΟΣΗ ΓΡΑΠΤΩΝ "
            ' ParalaviEpitropi picks the receipt-only caption. Otherwise the caption covers both
            ' receipt and handover.
            If ParalaviEpitropi Then
                sCaption = "ΠΑΡΑΛΑΒΗ ΓΡΑΠΤΩΝ "
            Else
                sCaption = "ΠΑΡΑΛΑΒΗ - ΠΑΡΑΔΟΣΗ ΓΡΑΠΤΩΝ "
            End If
            Dim sLyk As String = ""
            ' Only the first subject of the slot is checked for an official-name row with ExamType
            ' 5. When one exists, the caption gains the extra suffix.
            Dim SQL_ΛΥΚ As String = "SELECT *  FROM tblExams_SubjectOfficialName WHERE ExamsSubject='" & DT.Rows(0).Item("ExamsSubject").ToString.Replace("'", "''") & "' AND ExamType=5"
            Dim oTableLyk As DataTable = RunSqlAccessR(SQL_ΛΥΚ, -10, 0)
            If oTableLyk.Rows.Count > 0 Then
                sCaption = sCaption & "ΛΥΚΕΙΟΥ / ΜΑΘΗΜΑΤΑ ΜΕΤΑΤΑΞΗΣ"
                sLyk = ""
            End If

            Dim TS As String = Trim(Split(SchoolSettings(0).SchoolYear, "-").ElementAtOrDefault(1))

            sFormat.Alignment = StringAlignment.Center
            ' The caption and then the date line each take one full-width row of hGap height,
            ' centered, in the bold underlined font.
            cellBounds = New RectangleF(lmAfter, tm, e.MarginBounds.Width, hGap)
            e.Graphics.DrawString(sCaption & sLyk, fontMyriad, Brushes.Black, cellBounds, sFormat)
            tm += cellBounds.Height
            sFormat.Alignment = StringAlignment.Center
            cellBounds = New RectangleF(lmAfter, tm, e.MarginBounds.Width, hGap)
            ' The dddd pattern writes the weekday name in the current culture, followed by numeric
            ' day, month and year, then the slot time.
            e.Graphics.DrawString(Arr(LastRec).ToString("dddd, dd MM yyyy") & " - Ώρα: " & sgTime, fontMyriad, Brushes.Black, cellBounds, sFormat)
            tm += cellBounds.Height

            Dim sSQLSecondTable As String
            ' Loads every row of the table named by TimeTable2Use. Its TmSynd, Subject and
            ' TeacherName columns are joined to students below to find each subject's teachers.
            Dim sTableTeachers As String = "SELECT * FROM " & TimeTable2Use
            Dim dtSecondTable As DataTable = RunSqlAccessR(sTableTeachers, -10, 0)
            ' One row per student registration sitting this date and exact start time, with room
            ' and supervisor. Despite its name, dtSupervisors also feeds the room list, subject
            ' list and expected counts.
            sSQLSecondTable = "SELECT [AM]
      ,[tblExams_Students].[ExamsSubject]
      ,[facilities]
      ,[ExamRoom]
      ,[Supervisor]
  FROM [tblExams_Students]
  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
    WHERE ExamDate='" & sgExamDate & "' AND StartTime='" & sgTime & "'"
            Dim dtSupervisors As DataTable = RunSqlAccessR(sSQLSecondTable, -10, 0)

            ' Same columns, but only for registrations that also appear in the absence table for
            ' the same subject and AM. These give the absent counts subtracted below.
            sSQLSecondTable = "SELECT DISTINCT tblExams_Students.[AM]
      ,[tblExams_Students].[ExamsSubject]
      ,[facilities]
      ,[ExamRoom]
      ,[Supervisor]
  FROM [tblExams_Students]
  
  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
  JOIN tblExams_AbscentStudents ON tblExams_AbscentStudents.ExamsSubject=tblExams_Students.ExamsSubject AND tblExams_Students.AM=tblExams_AbscentStudents.AM
    WHERE ExamDate='" & sgExamDate & "' AND StartTime='" & sgTime & "'"
            Dim dtAbscentStudents As DataTable = RunSqlAccessR(sSQLSecondTable, -10, 0)

            ' Finds the room tagged with this comment most often among the extra rooms. Its result
            ' only decides whether the sort key below gets a value.
            sSQLSecondTable = "SELECT TOP 1 ExamRoom FROM tblExams_ExtraRooms WHERE Comment='Παγκύπριες' GROUP BY ExamRoom ORDER BY COUNT(ExamRoom) DESC"
            Dim dtExtraRoom As DataTable = RunSqlAccessR(sSQLSecondTable, -10, 0)
            Dim sSkouliPou_trecoun_Exetaseis As String = ""
            If dtExtraRoom.Rows.Count > 0 Then
                sSkouliPou_trecoun_Exetaseis = dtExtraRoom.Rows(0).Item("ExamRoom")
                sSkouliPou_trecoun_Exetaseis = SchoolSettings(0).SchoolName
            End If

            ' Extra supervision rooms for this slot, leaving out two comment kinds. The sort keys
            ' ' 1', ' 2' and ' 3' start with a space, so they sort ahead of room names that begin
            ' with a letter or digit. The rows then come out as the matching room, then the
            ' replacement room, then comment-tagged rooms, then the rest by name.
            sSQLSecondTable = "SELECT [tblExams_ExtraRoomsID]
      ,[ExamRoom]
      ,[Comment]
      ,[ExamDate]
      ,[StartTime]
      ,[Supervisor]
      ,[ExamsSubject]
  FROM [tblExams_ExtraRooms]
     WHERE Comment<>'Ακουστικό' AND Comment<>'Ορθογραφία' AND ExamDate='" & sgExamDate & "' AND StartTime='" & sgTime & "' 
ORDER BY CASE WHEN ExamRoom = '" & sSkouliPou_trecoun_Exetaseis.Replace("'", "''") & "' THEN ' 1' WHEN ExamRoom = 'Αναπλήρωση' THEN ' 2' WHEN Comment = 'Παγκύπριες' THEN ' 3' ELSE ExamRoom END ASC"
            Dim dtExtraRooms As DataTable = RunSqlAccessR(sSQLSecondTable, -10, 0)

            ' PageNo is 1 only on the first page of a slot. The subjects summary and the
            ' responsible-person signature line appear there and not on continuation pages.
            If PageNo = 1 Then
                AA2_Count = 0
                ' Outer frame of the summary box, 5 * 16 = 80 units high. The label and subject
                ' list are drawn inside it.
                cellBounds = New RectangleF(lmAfter, tm, e.MarginBounds.Width, 5 * hGap)
                e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                sFormat.Alignment = StringAlignment.Near
                cellBounds = New RectangleF(lmAfter, tm, 200, hGap)
                e.Graphics.DrawString("Εξεταζόμενα Μαθήματα:", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                tm += cellBounds.Height
                sFormat.LineAlignment = StringAlignment.Near
                sFormat.Alignment = StringAlignment.Far
                ' A right-aligned label in a 220-wide cell, with the subject list placed to its
                ' right.
                cellBounds = New RectangleF(lmAfter, tm, 220, hGap)
                e.Graphics.DrawString("Προαγωγής/Απόλυσης:", fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                lmAfter += cellBounds.Width
                ' Lists the subjects whose rows have Apolisi 1, joined with ", ". The last two
                ' characters are then cut off, so "A, B, " becomes "A, B".
                Dim sFilter As String = "Apolisi>0"
                Dim rowsApolisi() As DataRow = DT.Select(sFilter)
                Dim sApolisiSubjects As String = ""
                If rowsApolisi.Length = 0 Then
                    sApolisiSubjects = "Δεν εξετάζονται μαθήματα Προαγωγής/Απόλυσης"
                Else
                    For Each rowApolisi As DataRow In rowsApolisi
                        sApolisiSubjects = sApolisiSubjects & getFixedExamSubject(CStr(rowApolisi("ExamsSubject"))) & ", "
                    Next
                    If sApolisiSubjects.Length > 0 Then sApolisiSubjects = Strings.Left(sApolisiSubjects, sApolisiSubjects.Length - 2)
                End If
                sFormat.Alignment = StringAlignment.Near
                ' The width reaches exactly to the right margin. For example, with Left 50, Width
                ' 700 and lmAfter 270, the width is 700 - 270 + 50 = 480 and the cell ends at 750.
                cellBounds = New RectangleF(lmAfter, tm, e.MarginBounds.Width - lmAfter + e.MarginBounds.Left, 2 * hGap)
                e.Graphics.DrawString(sApolisiSubjects, fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                tm += cellBounds.Height
                lmAfter = e.MarginBounds.Left
                ' From the box top, 16 + 32 + 37 = 85, so the signature box starts 5 units below
                ' the 80-high summary box.
                tm += 2 * hGap + 5
                sFormat.Alignment = StringAlignment.Near
                sFormat.LineAlignment = StringAlignment.Far
                ' A 42-high framed box (2 * 16 + 10) with bold text aligned to its bottom edge.
                cellBounds = New RectangleF(lmAfter, tm, e.MarginBounds.Width, 2 * hGap + 10)
                e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                e.Graphics.DrawString("Υπεύθυνος/η Β.Δ. Παράδοσης/Παραλαβής γραπτών: ..........................................................................., Υπογραφή: .......................................................................", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                tm += cellBounds.Height
                sFormat.LineAlignment = StringAlignment.Near
                lmAfter = e.MarginBounds.Left
                ' Pulls tm back by 32. The tm += cellBounds.Height before the table headings then
                ' adds the 42-high box again, leaving a net gap of 10 below the signature box. On
                ' other pages that same step adds the 16-high date row instead.
                tm -= 2 * hGap
            End If

            ' The supervisor half adds up to 65 + 163 + 45 + 45 + 164 + 80 = 562 and the teacher
            ' half to 163 + 45 + 45 + 164 + 80 = 497, with a 2-wide divider between them. When
            ' ParalaviEpitropi is set, the widened supervisor half alone adds up to 719.
            Dim colWidthGgnam As Integer = 65
            Dim colWidthMatStudyAM As Integer = 45
            Dim colWidthMatAnaplirAM As Integer = 45
            Dim colWidthMatName As Integer = 163
            Dim colWidthSup As Integer = 164
            Dim colWidthSupSig As Integer = 80

            Dim colWidthMatMathimaName As Integer = 163
            Dim colWidthMatTotalWrittenExpected As Integer = 45
            Dim colWidthTeacher As Integer = 164
            Dim colWidthTeacherSigForWritten As Integer = 80
            If ParalaviEpitropi Then
                colWidthMatName = 215
                colWidthSup = 215
                colWidthSupSig = 134
            End If

            ' geomUpperRow is reused as the row height for each part: 16 for the top band, 32 for
            ' the column headings, and 40 per line for room blocks.
            Dim geomUpperRow As Integer = hGap
            ' LastRec3 stays 0 until every room of the slot has been drawn. A page break exits
            ' before it is raised, so a continuation page redraws the band and headings before its
            ' remaining rooms.
            If LastRec3 = 0 Then
                sFormat.Alignment = StringAlignment.Center

                lmAfter = e.MarginBounds.Left
                tm += cellBounds.Height
                ' The top band spans all supervisor-side columns. It adds colWidthMatAnaplirAM,
                ' but the body draws the second count column with colWidthMatStudyAM, so these
                ' widths must stay equal for the band to line up.
                cellBounds = New RectangleF(lmAfter, tm, colWidthGgnam + colWidthMatName + colWidthMatStudyAM + colWidthMatAnaplirAM + colWidthSup + colWidthSupSig, geomUpperRow)
                e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                e.Graphics.DrawString("ΠΑΡΑΔΟΣΗ ΓΡΑΠΤΩΝ ΑΠΟ ΕΠΙΤΗΡΗΤΕΣ", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                lmAfter += cellBounds.Width
                ' A 2-wide filled bar marks the thick divider between the supervisor half and the
                ' teacher half.
                cellBounds = New RectangleF(lmAfter, tm, 2, geomUpperRow)
                e.Graphics.FillRectangle(Brushes.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                lmAfter += cellBounds.Width

                ' The teacher half's band is drawn only when ParalaviEpitropi is False, which
                ' leaves that side of the page blank otherwise.
                If ParalaviEpitropi = False Then
                    cellBounds = New RectangleF(lmAfter, tm, colWidthMatMathimaName + colWidthMatTotalWrittenExpected + colWidthMatTotalWrittenExpected + colWidthTeacher + colWidthTeacherSigForWritten, geomUpperRow)
                    e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                    e.Graphics.DrawString("ΠΑΡΑΛΑΒΗ ΓΡΑΠΤΩΝ ΑΠΟ ΔΙΔΑΣΚΟΝΤΕΣ", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                End If

                ' Stepping back one unit lets the following 3-high bar cover the band's bottom
                ' border.
                tm += cellBounds.Height
                tm -= 1

                lmAfter = e.MarginBounds.Left
                cellBounds = New RectangleF(lmAfter, tm, e.MarginBounds.Width, 3)
                e.Graphics.FillRectangle(Brushes.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                tm += cellBounds.Height

                sFormat.Alignment = StringAlignment.Near
                geomUpperRow = 32

                ' start heading
                lmAfter = e.MarginBounds.Left
                sFormat.Alignment = StringAlignment.Center
                cellBounds = New RectangleF(lmAfter, tm, colWidthGgnam, geomUpperRow)
                e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                e.Graphics.DrawString("Αίθουσα", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                lmAfter += cellBounds.Width

                cellBounds = New RectangleF(lmAfter, tm, colWidthMatName, geomUpperRow)
                e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                e.Graphics.DrawString("Μαθήματα", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                lmAfter += cellBounds.Width

                ' Both count columns, expected and actual, use colWidthMatStudyAM. The room rows
                ' below use the same width, so heading and body stay aligned.
                cellBounds = New RectangleF(lmAfter, tm, colWidthMatStudyAM, geomUpperRow)
                e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                e.Graphics.DrawString("Αναμ. Αρ. Μαθ.", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                lmAfter += cellBounds.Width

                cellBounds = New RectangleF(lmAfter, tm, colWidthMatStudyAM, geomUpperRow)
                e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                e.Graphics.DrawString("Πραγ. Αρ. Μαθ.", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                lmAfter += cellBounds.Width

                cellBounds = New RectangleF(lmAfter, tm, colWidthSup, geomUpperRow)
                e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                e.Graphics.DrawString("Επιτηρητές", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                lmAfter += cellBounds.Width

                cellBounds = New RectangleF(lmAfter, tm, colWidthSupSig, geomUpperRow)
                e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                e.Graphics.DrawString("Υπογραφή Επιτηρητή", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                lmAfter += cellBounds.Width

                cellBounds = New RectangleF(lmAfter, tm, 2, geomUpperRow)
                e.Graphics.FillRectangle(Brushes.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                lmAfter += cellBounds.Width

                ' The teacher headings use the same five widths as the teacher band above, so
                ' their edges line up.
                If ParalaviEpitropi = False Then

                    cellBounds = New RectangleF(lmAfter, tm, colWidthMatMathimaName, geomUpperRow)
                    e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                    e.Graphics.DrawString("Μάθημα", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                    lmAfter += cellBounds.Width

                    cellBounds = New RectangleF(lmAfter, tm, colWidthMatTotalWrittenExpected, geomUpperRow)
                    e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                    e.Graphics.DrawString("Αναμ. Αρ. Γραπτών", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                    lmAfter += cellBounds.Width

                    cellBounds = New RectangleF(lmAfter, tm, colWidthMatTotalWrittenExpected, geomUpperRow)
                    e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                    e.Graphics.DrawString("Πραγ. Αρ. Γραπτών", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                    lmAfter += cellBounds.Width

                    cellBounds = New RectangleF(lmAfter, tm, colWidthTeacher, geomUpperRow)
                    e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                    e.Graphics.DrawString("Διδάσκων", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)
                    lmAfter += cellBounds.Width

                    cellBounds = New RectangleF(lmAfter, tm, colWidthTeacherSigForWritten, geomUpperRow)
                    e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                    e.Graphics.DrawString("Υπογραφή Παραλαβής", fontBold, System.Drawing.Brushes.Black, cellBounds, sFormat)

                End If

                ' end heading

                tm += cellBounds.Height
                tm -= 1
                lmAfter = e.MarginBounds.Left
                cellBounds = New RectangleF(lmAfter, tm, e.MarginBounds.Width, 3)
                e.Graphics.FillRectangle(Brushes.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                tm += cellBounds.Height

                ' From here each room line is 40 units high. The fit test and every block height
                ' multiply by this value.
                geomUpperRow = 40

                ' Rooms are sorted first by the number Val reads from the front of the name, then
                ' by text, so "2" comes before "10". Extra rooms not already present are then
                ' appended, sorted by name.
                Dim RoomsList = (From sts In dtSupervisors Order By Val(sts("ExamRoom")), sts("ExamRoom") Select sts("ExamRoom")).Distinct.ToList
                ' Print Extra Rooms
                RoomsList = RoomsList.Concat((From sts In dtExtraRooms Where Not RoomsList.Contains(sts("ExamRoom")) Order By sts("ExamRoom") Select sts("ExamRoom")).Distinct).ToList

                ' With no rooms at all, a single 40-high full-width row carries the notice and the
                ' table ends.
                If RoomsList.Count = 0 Then
                    sFormat.Alignment = StringAlignment.Near
                    lmAfter = e.MarginBounds.Left
                    cellBounds = New RectangleF(lmAfter, tm, e.MarginBounds.Width, geomUpperRow)
                    e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                    e.Graphics.DrawString("Δεν υπάρχουν Επιτηρητές", fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                    lmAfter += cellBounds.Width
                    tm += cellBounds.Height

                Else

                    Dim NoOfRooms As Integer = 0

                    ' NoOfRooms is the 1-based position of the room in RoomsList. Rooms at or
                    ' below LastRoomRec were printed on earlier pages and are skipped. For
                    ' example, LastRoomRec 3 skips rooms 1 to 3.
                    For Each TmS As String In RoomsList

                        sFormat.LineAlignment = StringAlignment.Center
                        NoOfRooms += 1

                        If LastRoomRec < NoOfRooms Then
                            ' The room's subjects come from its seated students, plus subjects
                            ' from extra-room rows for the same room that are not already listed.
                            Dim RoomSubjects = (From sts In dtSupervisors Order By sts("ExamsSubject") Where sts("ExamRoom") = TmS Select sts("ExamsSubject")).Distinct.ToList
                            RoomSubjects = RoomSubjects.Concat((From sts In dtExtraRooms Order By sts("ExamsSubject") Where sts("ExamRoom") = TmS AndAlso Not RoomSubjects.Contains(sts("ExamsSubject")) Select sts("ExamsSubject")).Distinct).ToList

                            ' Supervisors are gathered the same way: those of the room's
                            ' registrations first, then extra-room supervisors not yet listed.
                            Dim SupervisorsList = (From sts In dtSupervisors Order By sts("Supervisor") Where sts("ExamRoom") = TmS Select sts("Supervisor")).Distinct.ToList
                            SupervisorsList = SupervisorsList.Concat((From sts In dtExtraRooms Order By sts("Supervisor") Where sts("ExamRoom") = TmS AndAlso Not SupervisorsList.Contains(sts("Supervisor")) Select sts("Supervisor")).Distinct).ToList

                            Dim ParonNo = (From sts In dtSupervisors Where sts("ExamRoom") = TmS Select sts("AM")).Distinct.Count

                            ' Groups the room's registrations by subject and flattens them into
                            ' (subject, count) pairs, the expected numbers. AbscentCounts does the
                            ' same for the absent registrations.
                            Dim SubjectGroups = (From sts In dtSupervisors Where sts("ExamRoom") = TmS).GroupBy(Function(sts) sts("ExamsSubject"), Function(ExamsSubject, a) New With {ExamsSubject, .Group = a})
                            Dim TimeTableRow = (From a In SubjectGroups From g In a.Group Select ExamsSubject = g("ExamsSubject"), Count = a.Group.Count).Distinct
                            Dim AbscentGroups = (From sts In dtAbscentStudents Where sts("ExamRoom") = TmS).GroupBy(Function(sts) sts("ExamsSubject"), Function(ExamsSubject, a) New With {ExamsSubject, .Group = a})
                            Dim AbscentCounts = (From a In AbscentGroups From g In a.Group Select ExamsSubject = g("ExamsSubject"), Count = a.Group.Count).Distinct
                            Dim RoomHasStudents As Boolean = (From sts In dtSupervisors Where sts("ExamRoom") = TmS Select sts("ExamRoom")).Distinct.Count > 0
                            ' A room needs as many 40-high lines as its longest column: subjects,
                            ' supervisors or, in the teacher half, teacher rows.
                            Dim GreatestRowCount As Integer = Max(RoomSubjects.Count, SupervisorsList.Count)
                            Dim lr As Integer = 0
                            ' Pre-counts the teacher rows the teacher half will need. For each
                            ' subject it adds the number of distinct teacher names found for the
                            ' room's students.
                            If ParalaviEpitropi = False Then

                                For Each ConstraintMatTeacher In RoomSubjects
                                    ' Pairs each student seated in the room with their class. The
                                    ' second query pairs them with each chosen group from
                                    ' StudentChoices_, and Union lets a teacher match through
                                    ' either.
                                    Dim studentClasses = (From st In Students_ Join sts In dtSupervisors On st("AM").ToString Equals sts("AM").ToString
                                                          Where sts("ExamRoom") = TmS
                                                          Select AM = st("AM"), stClass = st("Class")).Distinct.ToList
                                    Dim studentClassesChoice = (From st In Students_ Join sc In StudentChoices_ On st("StudentID") Equals sc("StudentID")
                                                                Join sts In dtSupervisors On st("AM").ToString Equals sts("AM").ToString
                                                                Where sts("ExamRoom") = TmS
                                                                Select AM = st("AM"), stClass = sc("Choice")).Distinct.ToList
                                    Dim studentClassesChoiceAndClasses = studentClasses.Union(studentClassesChoice)

                                    Dim teachersForWrittens = (From tt In dtSecondTable Join st In studentClassesChoiceAndClasses On tt("TmSynd") Equals st.stClass
                                                               Join sts In dtSupervisors On st.AM.ToString Equals sts("AM").ToString
                                                               Where sts("ExamsSubject") = ConstraintMatTeacher
                                                               Select TeacherName = tt("TeacherName"), st.AM).Distinct.ToList
                                    Dim TeacherWrGrouping_Planillies = teachersForWrittens.GroupBy(Function(D) D.TeacherName, Function(TeacherName, a) New With {TeacherName, .Group = a})
                                    Dim mathGroups = (From a In TeacherWrGrouping_Planillies
                                                      From g In a.Group
                                                      Select g.TeacherName, Count = a.Group.Count).Distinct
                                    lr += mathGroups.Count
                                Next
                            End If

                            ' For example, 2 subjects, 3 supervisors and 4 teacher rows give 4
                            ' lines, a block 160 units high.
                            GreatestRowCount = Max(GreatestRowCount, lr)
                            ' A room's block needs 40 units per line. For example, with a margin
                            ' bottom of 900 and 3 lines (120), the block must start at tm ≤ 780,
                            ' or the whole room moves to the next page, unless it already heads a continued page.
                            Dim doesNotFit As Boolean = tm > e.MarginBounds.Bottom - (geomUpperRow * GreatestRowCount) AndAlso Not (PageNo > 1 AndAlso LastRoomRec = NoOfRooms - 1)
                            ' On a break, LastRec2 rewinds to the slot start so the next call
                            ' rebuilds the same rows. LastRoomRec records the rooms already done,
                            ' and PageNo goes up so the summary box is not redrawn. LastRec3 is
                            ' left untouched.
                            If doesNotFit Then
                                LastRec2 = startedNumbers
                                LastRoomRec = NoOfRooms - 1
                                PageNo += 1
                                e.HasMorePages = True
                                Exit Sub
                            End If

                            sFormat.Alignment = StringAlignment.Center
                            lmAfter = e.MarginBounds.Left
                            ' The room name cell spans the full block height, and its text is
                            ' centered both ways.
                            cellBounds = New RectangleF(lmAfter, tm, colWidthGgnam, geomUpperRow * GreatestRowCount)
                            e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                            e.Graphics.DrawString(TmS, fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                            lmAfter += cellBounds.Width

                            ' ww sums the heights each column steps down. Subtracting it
                            ' afterwards returns tm to the block top for the next column.
                            Dim ww As Integer = 0

                            sFormat.Alignment = StringAlignment.Near
                            cellBounds = New RectangleF(lmAfter, tm, colWidthMatName, geomUpperRow * GreatestRowCount)
                            e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                            For Each m In RoomSubjects
                                ' Each subject gets an equal share of the block. For example, 160
                                ' units over 2 subjects gives 80 per subject.
                                cellBounds = New RectangleF(lmAfter, tm, colWidthMatName, geomUpperRow * GreatestRowCount / RoomSubjects.Count)
                                e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                                e.Graphics.DrawString(getFixedExamSubject(CStr(m)), fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                tm += cellBounds.Height
                                ww += cellBounds.Height
                            Next
                            tm -= ww
                            lmAfter += cellBounds.Width
                            ww = 0

                            ' Ξεκινάει ο αριθμός δικαιούχων μαθητών
                            Dim w As Integer
                            Dim lmm As Integer = 0
                            cellBounds = New RectangleF(lmAfter, tm, colWidthMatStudyAM, geomUpperRow * GreatestRowCount)
                            e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                            ' w keeps the x of the count columns, so each subject's expected and
                            ' actual cells restart at the same position.
                            w = lmAfter

                            For Each roomSubject In RoomSubjects

                                lmAfter = w

                                ' Indexing these query results calls ElementAtOrDefault. A subject
                                ' with no absent rows therefore reads 0 from xx(0), and the actual
                                ' count equals the expected count.
                                Dim ty = From stc In TimeTableRow Where stc.ExamsSubject = roomSubject Select stc.Count
                                Dim xx = From stc In AbscentCounts Where stc.ExamsSubject = roomSubject Select stc.Count

                                sFormat.Alignment = StringAlignment.Center
                                cellBounds = New RectangleF(lmAfter, tm, colWidthMatStudyAM, geomUpperRow * GreatestRowCount / RoomSubjects.Count)
                                e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                                e.Graphics.DrawString(CStr(ty(0)), fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)

                                lmAfter += cellBounds.Width
                                sFormat.Alignment = StringAlignment.Center
                                cellBounds = New RectangleF(lmAfter, tm, colWidthMatStudyAM, geomUpperRow * GreatestRowCount / RoomSubjects.Count)
                                e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                                ' When the box is checked, the actual-count cell is left blank for
                                ' handwriting instead of showing expected minus absent.
                                If chkDoNotPrintAbsenceNo.Checked Then
                                    e.Graphics.DrawString("", fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                Else
                                    e.Graphics.DrawString(CStr(ty(0) - xx(0)), fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                End If

                                tm += cellBounds.Height
                                lmm += ty(0)
                                ww += cellBounds.Height
                            Next

                            tm -= ww
                            ' After the loop lmAfter already sits at the second count cell. Adding
                            ' that cell's width places it at the supervisor column.
                            lmAfter += cellBounds.Width
                            ww = 0

                            ' Επιτηρητές αίθουσας
                            sFormat.Alignment = StringAlignment.Near
                            ' Supervisor names split the block into equal shares without inner
                            ' borders, drawn top-aligned by the Near alignment.
                            cellBounds = New RectangleF(lmAfter, tm, colWidthSup, geomUpperRow * GreatestRowCount)
                            e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)

                            For Each ParonSups In SupervisorsList
                                cellBounds = New RectangleF(lmAfter, tm, colWidthSup, geomUpperRow * GreatestRowCount / SupervisorsList.Count)
                                e.Graphics.DrawString(CStr(ParonSups), fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                tm += cellBounds.Height
                                ww += cellBounds.Height
                            Next
                            tm -= ww
                            lmAfter += cellBounds.Width
                            ww = 0

                            ' Υπογραφή επιτηρητών
                            sFormat.Alignment = StringAlignment.Near
                            ' The signature column repeats the same equal shares with empty text,
                            ' one blank slot per supervisor.
                            cellBounds = New RectangleF(lmAfter, tm, colWidthSupSig, geomUpperRow * GreatestRowCount)
                            e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)

                            For Each ParonSups In SupervisorsList
                                cellBounds = New RectangleF(lmAfter, tm, colWidthSupSig, geomUpperRow * GreatestRowCount / SupervisorsList.Count)
                                e.Graphics.DrawString("", fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                tm += cellBounds.Height
                                ww += cellBounds.Height
                            Next
                            tm -= ww
                            lmAfter += cellBounds.Width

                            ' Διαχωριστική γραμμή
                            cellBounds = New RectangleF(lmAfter, tm, 2, geomUpperRow * GreatestRowCount)
                            e.Graphics.FillRectangle(Brushes.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                            lmAfter += cellBounds.Width

                            If ParalaviEpitropi = False Then

                                ww = 0

                                sFormat.Alignment = StringAlignment.Near
                                ' The teacher half's outer frame covers the whole block. Each
                                ' subject then gets its own share, split further by teacher.
                                cellBounds = New RectangleF(lmAfter, tm, colWidthMatMathimaName, geomUpperRow * GreatestRowCount)
                                e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)

                                Dim lmByTeacher As Integer = lmAfter

                                For Each roomSubject In RoomSubjects

                                    lmAfter = lmByTeacher

                                    Dim studentTeachersWrittens = (From st In Students_ Join sts In dtSupervisors On st("AM").ToString Equals sts("AM").ToString
                                                                   Where sts("ExamRoom") = TmS
                                                                   Select AM = st("AM"), stClass = st("Class")).Distinct.ToList

                                    Dim studentClassesChoice = (From st In Students_ Join sc In StudentChoices_ On st("StudentID") Equals sc("StudentID")
                                                                Join sts In dtSupervisors On st("AM").ToString Equals sts("AM").ToString
                                                                Where sts("ExamRoom") = TmS
                                                                Select AM = st("AM"), stClass = sc("Choice")).Distinct.ToList

                                    Dim studentClassesChoiceAndClasses = studentTeachersWrittens.Union(studentClassesChoice)

                                    ' Unlike the pre-count, this join also needs the teacher's
                                    ' Subject to equal the registration's subject. The result is a
                                    ' distinct set of (teacher, student) pairs for the current
                                    ' subject.
                                    Dim teachersForWrittens = (From tt In dtSecondTable Join st In studentClassesChoiceAndClasses On tt("TmSynd") Equals st.stClass
                                                               Join sts In dtSupervisors On st.AM.ToString Equals sts("AM").ToString And tt("Subject") Equals sts("ExamsSubject")
                                                               Where sts("ExamsSubject") = roomSubject
                                                               Select TeacherName = tt("TeacherName"), st.AM).Distinct.ToList

                                    ' The same join against the absent registrations gives, for
                                    ' each teacher, the pairs whose student was absent.
                                    Dim teachersAbscent = (From tt In dtSecondTable Join st In studentClassesChoiceAndClasses On tt("TmSynd") Equals st.stClass
                                                           Join sts In dtAbscentStudents On st.AM.ToString Equals sts("AM").ToString And tt("Subject") Equals sts("ExamsSubject")
                                                           Where sts("ExamsSubject") = roomSubject
                                                           Select TeacherName = tt("TeacherName"), st.AM).Distinct.ToList

                                    ' TeacherTold gives one (teacher, student count) entry per
                                    ' teacher. That count becomes the expected number of papers
                                    ' for the teacher.
                                    Dim TeacherWrGrouping = teachersForWrittens.GroupBy(Function(D) D.TeacherName, Function(TeacherName, a) New With {TeacherName, .Group = a})
                                    Dim TeacherTold = (From a In TeacherWrGrouping
                                                       From g In a.Group
                                                       Select g.TeacherName, Count = a.Group.Count).Distinct

                                    Dim TeacherWrGrouping_Planillies = teachersForWrittens.GroupBy(Function(D) D.TeacherName, Function(TeacherName, a) New With {TeacherName, .Group = a})
                                    Dim mathTeacherWrGrouping = (From a In TeacherWrGrouping_Planillies
                                                                 From g In a.Group
                                                                 Select g.TeacherName, Count = a.Group.Count).Distinct

                                    cellBounds = New RectangleF(lmAfter, tm, colWidthMatMathimaName, geomUpperRow * GreatestRowCount / RoomSubjects.Count)
                                    e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                                    e.Graphics.DrawString(CStr(roomSubject), fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                    lmAfter += cellBounds.Width

                                    ' When no teacher matched, a single row shows the subject's
                                    ' expected and actual counts, with blank teacher and signature
                                    ' cells.
                                    If TeacherTold.Count = 0 Then

                                        Dim subjectStudentCounts = From stc In TimeTableRow Where stc.ExamsSubject = roomSubject Select stc.Count
                                        Dim xx = From stc In AbscentCounts Where stc.ExamsSubject = roomSubject Select stc.Count
                                        sFormat.Alignment = StringAlignment.Center
                                        cellBounds = New RectangleF(lmAfter, tm, colWidthMatTotalWrittenExpected, geomUpperRow * GreatestRowCount / RoomSubjects.Count)
                                        e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                                        e.Graphics.DrawString(CStr(subjectStudentCounts(0)), fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                        lmAfter += cellBounds.Width

                                        cellBounds = New RectangleF(lmAfter, tm, colWidthMatTotalWrittenExpected, geomUpperRow * GreatestRowCount / RoomSubjects.Count)
                                        e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                                        If chkDoNotPrintAbsenceNo.Checked Then
                                            e.Graphics.DrawString("", fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                        Else
                                            e.Graphics.DrawString(CStr(subjectStudentCounts(0) - xx(0)), fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                        End If
                                        lmAfter += cellBounds.Width

                                        sFormat.Alignment = StringAlignment.Near

                                        cellBounds = New RectangleF(lmAfter, tm, colWidthTeacher, geomUpperRow * GreatestRowCount / RoomSubjects.Count)
                                        e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                                        e.Graphics.DrawString("", fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                        lmAfter += cellBounds.Width
                                        cellBounds = New RectangleF(lmAfter, tm, colWidthTeacherSigForWritten, geomUpperRow * GreatestRowCount / RoomSubjects.Count)
                                        e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                                        e.Graphics.DrawString("", fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)

                                        tm += cellBounds.Height
                                        ww += cellBounds.Height

                                    End If

                                    ' Each teacher row splits the subject's share. For example,
                                    ' 160 units over 2 subjects and 2 teachers gives rows 40 high.
                                    w = lmAfter
                                    For Each teacherItem In TeacherTold
                                        Dim abscentOfTeacher = (From ad In teachersAbscent Where ad.TeacherName = teacherItem.TeacherName Select ad).Distinct
                                        lmAfter = w

                                        sFormat.Alignment = StringAlignment.Center
                                        cellBounds = New RectangleF(lmAfter, tm, colWidthMatTotalWrittenExpected, geomUpperRow * GreatestRowCount / RoomSubjects.Count / TeacherTold.Count)
                                        e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                                        e.Graphics.DrawString(CStr(teacherItem.Count), fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                        lmAfter += cellBounds.Width

                                        cellBounds = New RectangleF(lmAfter, tm, colWidthMatTotalWrittenExpected, geomUpperRow * GreatestRowCount / RoomSubjects.Count / TeacherTold.Count)
                                        e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                                        If chkDoNotPrintAbsenceNo.Checked Then
                                            e.Graphics.DrawString("", fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                        Else
                                            ' Actual papers for a teacher are that teacher's
                                            ' students minus those found absent, unless absences
                                            ' are hidden.
                                            e.Graphics.DrawString(CStr(teacherItem.Count - abscentOfTeacher.Count), fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                        End If
                                        lmAfter += cellBounds.Width

                                        sFormat.Alignment = StringAlignment.Near
                                        cellBounds = New RectangleF(lmAfter, tm, colWidthTeacher, geomUpperRow * GreatestRowCount / RoomSubjects.Count / TeacherTold.Count)
                                        e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                                        e.Graphics.DrawString(CStr(teacherItem.TeacherName), fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)
                                        lmAfter += cellBounds.Width

                                        cellBounds = New RectangleF(lmAfter, tm, colWidthTeacherSigForWritten, geomUpperRow * GreatestRowCount / RoomSubjects.Count / TeacherTold.Count)
                                        e.Graphics.DrawRectangle(Pens.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                                        e.Graphics.DrawString("", fontSmall, System.Drawing.Brushes.Black, cellBounds, sFormat)

                                        tm += cellBounds.Height
                                        ww += cellBounds.Height
                                    Next

                                Next
                                ' The teacher rows add up to each subject's share, so ww equals
                                ' the block height and tm returns to the block top.
                                tm -= ww
                                lmAfter += cellBounds.Width
                            End If

                            ' Moves to the block bottom, steps back one unit and draws a 3-high
                            ' bar to close the room.
                            tm += geomUpperRow * GreatestRowCount
                            tm -= 1
                            lmAfter = e.MarginBounds.Left
                            cellBounds = New RectangleF(lmAfter, tm, e.MarginBounds.Width, 3)
                            e.Graphics.FillRectangle(Brushes.Black, cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height)
                            tm += cellBounds.Height
                        End If

                    Next
                End If
                ' Leaves a 40-unit gap after the table. Raising LastRec3 marks the slot's table as
                ' finished, so a further call for this slot skips the table.
                tm += geomUpperRow
                LastRec3 += 1

            End If

            lmAfter = e.MarginBounds.Left

            ' LastRec2 reaching i means the date's last slot was printed. LastRec2 = 0 means the
            ' date had a single slot. Both move to the next date. In the 08:00/11:00 example, the
            ' first slot page leaves LastRec at 2 < 3, and the second advances it.
            If LastRec2 >= i Or LastRec2 = 0 Then
                LastRec += 1
                LastRec2 = 0
            End If
            ' While dates remain, another page is requested and the per-slot counters are reset.
            ' After the last date, HasMorePages stays False and the job ends.
            If LastRec < Arr.Count Then
                e.HasMorePages = True
                LastRec3 = 0
                LastRec4 = 0
                LastRoomRec = 0
                PageNo = 1
            End If
        End If

        Finally
            ' Releases the fonts and StringFormat created for this page on every exit path,
            ' including early exits and page breaks.
            fontBold.Dispose()
            fontTopics.Dispose()
            fontMyriad.Dispose()
            fontExtraSmall.Dispose()
            fontSmall.Dispose()
            sFormat.Dispose()
        End Try
    End Sub

End Class
