' Renders printed offence report pages for the offences queued in OffenceIDsToPrint, with each
' PrintPage call drawing one sheet from rows read through RunSqlAccessR. The students of an
' offence are grouped into sets that share the same punishment fields, and each set gets its own
' report. A report too long for one sheet continues over the following calls. Progress between
' calls lives in class-level fields: LastRecID marks the next offence, PunishedStudentsSet marks
' the current set, and the OffenceStudents*, OffenceDetails* and OffencePunishment* fields record
' which section still has text to print, how far it got and its page number. These fields must
' hold their starting values (0, 1, False) when a print job begins, because they are reset here
' only after a report or an offence is finished.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Management
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class Frmoffense
    Inherits Form

    ''' <summary>
    ''' Handles one page. It walks the queued offence IDs, skips those already finished, builds the
    ''' current student set, and draws the school header, the title and whichever sections are due
    ''' on this page. Before returning it does one of three things: keeps the counters for a
    ''' continuation page, moves to the next student set, or moves LastRecID to the next offence. It
    ''' sets e.HasMorePages whenever more output follows. Every path through the loop body leaves
    ''' after drawing at most one offence.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        Dim AScript As String = ""
        Dim atbl1, atbl2 As DataTable
        Dim oId, mTblIndex As Integer
        ' Last valid index into OffenceIDsToPrint. With three queued IDs the loop runs I = 0, 1,
        ' 2; with none it does not run at all, and e.HasMorePages stays unset.
        mTblIndex = OffenceIDsToPrint.Count - 1

        For I As Integer = 0 To mTblIndex
            ' Offences before LastRecID were finished on earlier pages. With LastRecID = 2,
            ' indexes 0 and 1 are skipped and this call resumes at the third offence.
            If I < LastRecID Then Continue For
            ' CInt converts the queued entry, so an entry that is not numeric throws here.
            oId = CInt(OffenceIDsToPrint(I))

            ' The CASE columns collapse unpunished rows, setting both Distin and ofStudentID to 0.
            ' DISTINCT then merges unpunished students whose punishment fields are identical into
            ' a single row. Punished rows keep their own row and student IDs, so they stay
            ' separate. Each resulting row is one student set, and PunishedStudentsSet indexes
            ' into these rows.
            AScript = "Select DISTINCT case when ofPun_Punished=1 then tblOffences_StudentsID else 0 END AS Distin, case when ofPun_Punished=0 then 0 else ofStudentID END AS ofStudentID, of_st_OffenceID, ofPun_TeacherBD, " &
                "ofPun_Comments, ofPun_Punishment, ofPun_SavedTemp, ofPun_Punished, ofPun_ContactParents, ofPun_ContactMeans, ofPun_ContactDate, ofPun_ContactTime " &
                "FROM tblOffences_Students WHERE of_st_OffenceID=" & oId & ";"
            atbl1 = RunSqlAccessR(AScript) 'Main Table to Print

            'Create punishment tables for each and for each has more rows.

            Dim IsPrintingOne As Boolean = False
            ' Index 0 of cbPun_Students leaves every set to be printed in turn. Any higher index
            ' picks exactly one set: SelectedIndex 3 prints set 2 only. IsPrintingOne then blocks
            ' the advance to later sets near the end of the loop.
            If cbPun_Students.SelectedIndex > 0 Then
                PunishedStudentsSet = cbPun_Students.SelectedIndex - 1
                IsPrintingOne = True
            End If

            'For Reprint
            If Not IsNothing(StudentIDsToPrint) Then
                ' On a reprint, atbl1 is narrowed to the rows for the first ID in
                ' StudentIDsToPrint. If no row matches, the unfiltered table is kept.
                Dim atbl1a As DataRow() = atbl1.Select("ofStudentID=" & StudentIDsToPrint(0))
                If atbl1a.Count > 0 Then atbl1 = atbl1a.CopyToDataTable()
            End If

            ' First looks for a punished record for the set row's student; a match means the set
            ' is that single student. Single quotes in text values are doubled so they survive
            ' inside the SQL literal.
            AScript = "Select ofStudentID FROM tblOffences_Students WHERE of_st_OffenceID=" & atbl1.Rows(PunishedStudentsSet).Item("of_st_OffenceID") & " And ofStudentID='" & Replace(atbl1.Rows(PunishedStudentsSet).Item("ofStudentID").ToString, "'", "''") & "' And ofPun_Punished=1"
            atbl2 = RunSqlAccessR(AScript) 'Temporary Tables
            ' With no punished match, this gathers every student of the offence whose teacher,
            ' comments, punishment and flags equal the set row's values. Contact means, date (as
            ' yyyy/MM/dd text) and time are compared only when parents were contacted. This is how
            ' an unpunished set row expands back into its students.
            If atbl2.Rows.Count = 0 Then
                AScript = "Select ofStudentID FROM tblOffences_Students WHERE of_st_OffenceID=" & atbl1.Rows(PunishedStudentsSet).Item("of_st_OffenceID") & " And ofPun_TeacherBD='" & Replace(atbl1.Rows(PunishedStudentsSet).Item("ofPun_TeacherBD").ToString, "'", "''") & "' AND ofPun_Comments='" & Replace(atbl1.Rows(PunishedStudentsSet).Item("ofPun_Comments").ToString, "'", "''") & "' AND ofPun_Punishment='" & Replace(atbl1.Rows(PunishedStudentsSet).Item("ofPun_Punishment").ToString, "'", "''") & "' AND ofPun_SavedTemp=" & If(CBool(atbl1.Rows(PunishedStudentsSet).Item("ofPun_SavedTemp")), 1, 0) & " AND ofPun_Punished=" & If(CBool(atbl1.Rows(PunishedStudentsSet).Item("ofPun_Punished")), 1, 0) & " AND ofPun_ContactParents=" & If(CBool(atbl1.Rows(PunishedStudentsSet).Item("ofPun_ContactParents")), 1, 0) & If(CBool(atbl1.Rows(PunishedStudentsSet).Item("ofPun_ContactParents")), " AND ofPun_ContactMeans='" & Replace(atbl1.Rows(PunishedStudentsSet).Item("ofPun_ContactMeans").ToString, "'", "''") & "' AND ofPun_ContactDate='" & CDate(atbl1.Rows(PunishedStudentsSet).Item("ofPun_ContactDate")).ToString("yyyy/MM/dd") & "' AND ofPun_ContactTime='" & Replace(atbl1.Rows(PunishedStudentsSet).Item("ofPun_ContactTime").ToString, "'", "''") & "'", "") & ";" 'Temporary Tables
                atbl2 = RunSqlAccessR(AScript) 'Temporary Tables
            End If

            atbl2 = RunSqlAccessR(AScript)

            Dim arow As DataRow

            ' One slot per student in the set. These IDs are later joined into the IN list of the
            ' student query.
            Dim aofStudentID(atbl2.Rows.Count - 1) As String
            For Each arow In atbl2.Rows
                aofStudentID(atbl2.Rows.IndexOf(arow)) = arow.Item("ofStudentID")
            Next

            Dim leftMargin As Single = e.MarginBounds.Left
            Dim fontSize As Integer = 12
            Dim fontName As String = "Arial"
            Dim regularStyle As FontStyle = FontStyle.Regular
            ' underlineStyle holds plain Bold and boldStyle holds Bold plus Underline. The fonts
            ' below use these values as they stand: aFontB is 12pt bold, aFontB2 is 14pt bold, and
            ' aFontBU and aFontTitleU are bold underlined.
            Dim underlineStyle As FontStyle = FontStyle.Bold
            Dim boldStyle As FontStyle = FontStyle.Bold Or FontStyle.Underline

            ' topMargin is the running y position. Each drawn row adds its rectangle height,
            ' usually 22.
            Dim topMargin As System.Single = e.MarginBounds.Top

            Dim oldTopMargin As Integer = 0
            Dim arect0 As RectangleF
            Dim aFont, aFontN, aFontB, aFontB2, aFontBU As Font
            aFont = New Font(fontName, 10, regularStyle)
            aFontN = New Font(fontName, 12, regularStyle)
            aFontB = New Font(fontName, 12, underlineStyle)
            aFontB2 = New Font(fontName, 14, underlineStyle)
            aFontBU = New Font(fontName, 14, underlineStyle Or boldStyle)
            Dim aFontTitleU As Font
            aFontTitleU = New Font(fontName, fontSize, boldStyle)
            ' LineLimit lays out only whole lines inside each rectangle, and EllipsisWord ends cut
            ' text at a word with an ellipsis. This one object is reused for every string, which
            ' is why Alignment is set again before most draws.
            Dim stringFormat As New StringFormat(StringFormatFlags.LineLimit)
            stringFormat.Trimming = StringTrimming.EllipsisWord
            ' The Finally block disposes the fonts and the string format built for this offence on
            ' every exit from the body, including Exit For and Exit Sub.
            Try

            Dim aBrush As Brush = Brushes.Black

            ' School name and year come from Settings_. Only the first resulting row is printed.
            Dim SchoolInfo = From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

            Dim atbl As New DataTable
            atbl.Columns.Add("SchoolName", Type.GetType("System.String"))
            atbl.Columns.Add("SchoolYear", Type.GetType("System.String"))
            For Each row In SchoolInfo
                Dim arowx As DataRow = atbl.NewRow
                arowx.Item("SchoolName") = row.SchoolName
                arowx.Item("SchoolYear") = row.SchoolYear
                atbl.Rows.Add(arowx)
            Next

            ' Without school settings, a message is shown and the loop is left before anything is
            ' drawn. e.HasMorePages has not been set in this call, so printing stops with this
            ' page.
            If atbl.Rows.Count = 0 Then MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά") : Exit For

            leftMargin = e.MarginBounds.Left
            stringFormat.Alignment = StringAlignment.Near
            ' The header line is split into two half-width cells: the name is left-aligned and the
            ' year right-aligned. With a 650-wide margin area, each cell is 325 wide.
            arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString(atbl.Rows(0).Item("SchoolName"), aFont, aBrush, arect0, stringFormat)
            leftMargin = leftMargin + arect0.Width
            stringFormat.Alignment = StringAlignment.Far
            arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & atbl.Rows(0).Item("SchoolYear"), aFont, aBrush, arect0, stringFormat)
            leftMargin = leftMargin + arect0.Width
            topMargin = topMargin + arect0.Height

            stringFormat.Alignment = StringAlignment.Near
            ' The offence ID is placed using MarginBounds.Height + 70 rather than an offset from
            ' Top. With Top 100 and Height 900 it lands at y = 970. It is drawn on every page of
            ' the report.
            arect0 = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Height + 70, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("ID: " & oId, aFontN, aBrush, arect0, stringFormat)

            leftMargin = e.MarginBounds.Left
            stringFormat.Alignment = StringAlignment.Center
            arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("ΔΕΛΤΙΟ ΚΑΤΑΓΓΕΛΙΑΣ", aFontBU, aBrush, arect0, stringFormat)
            leftMargin = leftMargin + arect0.Width
            topMargin = topMargin + arect0.Height
            ' oldTopMargin records the top of the next box, 5 units above the first section line.
            ' A later DrawRectangle closes the box around the section.
            topMargin += 22
            oldTopMargin = topMargin - 5

            'Continuing Students

            AScript = "SELECT tblOffences_StudentsID, of_st_OffenceID, ofStudentID, ofViewedByBD, ofViewedByTec, ofViewedBySEA, ofPun_TeacherBD, ofPun_Comments ,ofPun_Punishment, ofPun_SavedTemp, ofPun_Punished, ofPun_ContactParents, ofPun_ContactMeans, ofPun_ContactDate, ofPun_ContactTime FROM tblOffences_Students WHERE of_st_OffenceID =" & oId & " AND ofStudentID IN (" & Join(aofStudentID, ",") & ");"
            Dim atbl1Clone = RunSqlAccessR(AScript)
            AScript = "SELECT OffenceID, ofTeacherName, ofFiledDate, OffenceName, OffenceDetails, OffenceAdditionalInfo, ofSugestions, ofSavedTemp, ofDate, ofLocation, ofTime FROM tblOffences WHERE OffenceID =" & oId & ";"
            Dim atbl2Clone = RunSqlAccessR(AScript)

            ' Each entry reads Class, AM, LastName and FirstName separated by spaces, in the row
            ' order of atbl1Clone. A student with no Students row leaves its entry Nothing.
            Dim aStudentsInfo(atbl1Clone.Rows.Count - 1) As String
            For Each arow In atbl1Clone.Rows
                AScript = "SELECT AM, Class, LastName, FirstName FROM Students WHERE StudentID=" & arow.Item("ofStudentID") & ";"
                Dim atblName = RunSqlAccessR(AScript)
                If atblName.Rows.Count > 0 Then
                    aStudentsInfo(atbl1Clone.Rows.IndexOf(arow)) = atblName.Rows(0).Item("Class") & " " & atblName.Rows(0).Item("AM") & " " & atblName.Rows(0).Item("LastName") & " " & atblName.Rows(0).Item("FirstName")
                End If
            Next

            ' Student names print inline when there are at most 10, or on continuation pages once
            ' the list has spilled over. Both cases apply only while the details and punishment
            ' counters are still on page 1.
            If Not e.HasMorePages Then
                If ((aStudentsInfo.Count <= 10) Or OffenceStudentsHasMorePages) And OffenceDetailsPageNo = 1 And OffencePunishmentPageNo = 1 Then
                    leftMargin = e.MarginBounds.Left
                    stringFormat.Alignment = StringAlignment.Near
                    ' Section labels sit in a 200-wide cell, and the value starts right after it
                    ' on the same row.
                    arect0 = New RectangleF(leftMargin, topMargin, 200, 22)
                    e.Graphics.DrawString("1. Όνομα μαθητή/τριας: ", aFontB, aBrush, arect0, stringFormat)
                    leftMargin = leftMargin + arect0.Width
                    ' Prints up to 43 names per page, starting at OffenceStudentsNo, which counts
                    ' the names printed so far. With 60 names, the first continuation page prints
                    ' indexes 0 to 42 and leaves the counter at 43; the next page prints 43 to 59.
                    For J As Integer = OffenceStudentsNo To Math.Min(OffenceStudentsNo + 42, aStudentsInfo.Count - 1)
                        Dim Astudent = aStudentsInfo(J)
                        OffenceStudentsNo += 1
                        stringFormat.Alignment = StringAlignment.Near
                        ' The width runs from the current x to the right margin. With Left 100,
                        ' Width 650 and x at 300, it is 450.
                        arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                        e.Graphics.DrawString(Astudent, aFontN, aBrush, arect0, stringFormat)
                        topMargin = topMargin + arect0.Height
                    Next
                    ' A long list gets its own box, from oldTopMargin down to the last name.
                    If aStudentsInfo.Count > 10 Then
                        arect0 = New RectangleF(e.MarginBounds.Left, oldTopMargin, e.MarginBounds.Width, topMargin - oldTopMargin + 5)
                        e.Graphics.DrawRectangle(Pens.Black, arect0.X, arect0.Y, arect0.Width, arect0.Height)
                    End If
                ElseIf OffenceStudentsPageNo = 1 And OffenceDetailsPageNo = 1 And OffencePunishmentPageNo = 1 Then
                    leftMargin = e.MarginBounds.Left
                    stringFormat.Alignment = StringAlignment.Near
                    arect0 = New RectangleF(leftMargin, topMargin, 200, 22)
                    e.Graphics.DrawString("1. Όνομα μαθητή/τριας: ", aFontB, aBrush, arect0, stringFormat)
                    leftMargin = leftMargin + arect0.Width
                    stringFormat.Alignment = StringAlignment.Near
                    arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                    e.Graphics.DrawString("Τα ονόματα των μαθητών έχουν τυπωθεί σε επόμενη/ες σελίδα/ες...", aFontN, aBrush, arect0, stringFormat)
                    topMargin = topMargin + arect0.Height
                    OffenceStudentsHasMorePages = True
                End If
            End If

            ' Date, location and time appear only on the first page of a report, while all three
            ' page counters are still 1.
            If OffenceStudentsPageNo = 1 And OffenceDetailsPageNo = 1 And OffencePunishmentPageNo = 1 Then
                leftMargin = e.MarginBounds.Left
                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, 200, 22)
                e.Graphics.DrawString("2. Ημερομηνία: ", aFontB, aBrush, arect0, stringFormat)
                leftMargin = leftMargin + arect0.Width

                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                ' The dddd part gives the weekday name in the current culture, followed by the
                ' date as dd/MM/yyyy.
                e.Graphics.DrawString(CDate(atbl2Clone.Rows(0).Item("ofDate")).ToString("dddd, dd/MM/yyyy"), aFontN, aBrush, arect0, stringFormat)
                topMargin = topMargin + arect0.Height

                leftMargin = e.MarginBounds.Left
                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, 200, 22)
                e.Graphics.DrawString("3. Τοποθεσία: ", aFontB, aBrush, arect0, stringFormat)
                leftMargin = leftMargin + arect0.Width

                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                e.Graphics.DrawString(atbl2Clone.Rows(0).Item("ofLocation"), aFontN, aBrush, arect0, stringFormat)
                topMargin = topMargin + arect0.Height

                leftMargin = e.MarginBounds.Left
                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, 200, 22)
                e.Graphics.DrawString("4. Ώρα: ", aFontB, aBrush, arect0, stringFormat)
                leftMargin = leftMargin + arect0.Width

                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                e.Graphics.DrawString(atbl2Clone.Rows(0).Item("ofTime"), aFontN, aBrush, arect0, stringFormat)
                topMargin = topMargin + arect0.Height

            Else

            End If

            ' Continuation page for the offence description. It is reached once the student list
            ' is finished and the description overflowed an earlier page.
            If Not e.HasMorePages Then
                If OffenceDetailsHasMorePages And Not OffenceStudentsHasMorePages Then

                    'For Header
                    If OffenceStudentsPageNo = 1 And OffenceDetailsPageNo = 1 And OffencePunishmentPageNo = 1 Then
                        arect0 = New RectangleF(e.MarginBounds.Left, oldTopMargin, e.MarginBounds.Width, topMargin - oldTopMargin + 5)
                        e.Graphics.DrawRectangle(Pens.Black, arect0.X, arect0.Y, arect0.Width, arect0.Height)
                    End If

                    'Print Header
                    topMargin = topMargin + 22
                    oldTopMargin = topMargin - 5
                    leftMargin = e.MarginBounds.Left
                    stringFormat.Alignment = StringAlignment.Near
                    arect0 = New RectangleF(leftMargin, topMargin, 115, 22)
                    e.Graphics.DrawString("Παράπτωμα: ", aFontB, aBrush, arect0, stringFormat)
                    leftMargin = leftMargin + arect0.Width

                    stringFormat.Alignment = StringAlignment.Near
                    arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                    e.Graphics.DrawString(atbl2Clone.Rows(0).Item("OffenceName"), aFontN, aBrush, arect0, stringFormat)
                    topMargin = topMargin + arect0.Height

                    ' strx_ is the part not yet printed. For a 1000-character description with
                    ' OffenceDetailsStringLength at 400, Strings.Right takes the last 600
                    ' characters.
                    Dim strx As String = atbl2Clone.Rows(0).Item("OffenceDetails")
                    Dim strx_ As String = Strings.Right(strx, strx.Length - OffenceDetailsStringLength)

                    leftMargin = e.MarginBounds.Left + 15
                    stringFormat.Alignment = StringAlignment.Near
                    ' The text area stops 149 units above the bottom margin, leaving room for the
                    ' teacher name and signature rows below it.
                    Dim heightx As Integer = e.MarginBounds.Bottom - 149 - topMargin
                    arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, heightx)

                    Dim newLines As Integer = 0
                    ' re is compared with the remainder's length, so it serves as the number of
                    ' characters that fit in the area.
                    Dim re As Integer = GetTextThatFitsLength(e, strx_, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, heightx, aFontB, newLines)
                    If re < strx_.Length Then
                        OffenceDetailsHasMorePages = True
                        ' The cut moves back to the last space before re so no word is split. For
                        ' "aa bb cc dd" with re = 7, the spaces at 2, 5 and 8 leave
                        ' OffenceDetailsStringLength at 5, and "aa bb" is drawn. The offset
                        ' becomes 5 + previous offset + 1, skipping the space, so the next page
                        ' starts at "cc". A remainder with no space leaves the method here, after
                        ' the Finally block runs.
                        Dim afoundPos = strx_.IndexOf(" ")
                        If afoundPos = -1 Then Exit Sub
                        Dim lasL = OffenceDetailsStringLength
                        OffenceDetailsStringLength = afoundPos
                        Do Until afoundPos = -1 Or afoundPos >= re
                            OffenceDetailsStringLength = afoundPos
                            afoundPos = strx_.IndexOf(" ", afoundPos + 1)
                        Loop
                        strx_ = Strings.Left(strx_, OffenceDetailsStringLength)
                        OffenceDetailsStringLength += lasL + 1
                        e.Graphics.DrawString(strx_, aFontN, aBrush, arect0, stringFormat)
                    Else
                        ' The rest fits, so this page completes the description.
                        OffenceDetailsHasMorePages = False
                        e.Graphics.DrawString(strx_, aFontN, aBrush, arect0, stringFormat)
                    End If

                    leftMargin = leftMargin + arect0.Width
                    topMargin = topMargin + arect0.Height

                    topMargin = topMargin + 22
                    ' The teacher name and signature rows are indented by an empty 100-wide cell.
                    Dim leftM = 100
                    leftMargin = e.MarginBounds.Left
                    arect0 = New RectangleF(leftMargin, topMargin, leftM, 22)
                    leftMargin = leftMargin + arect0.Width

                    stringFormat.Alignment = StringAlignment.Near
                    arect0 = New RectangleF(leftMargin, topMargin, 210, 22)
                    e.Graphics.DrawString("Όνομα καθηγητή/τριας: ", aFontB, aBrush, arect0, stringFormat)
                    leftMargin = leftMargin + arect0.Width

                    stringFormat.Alignment = StringAlignment.Center
                    ' The name cell is 44 high, two 22-unit rows, so a long name can wrap.
                    arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 44)
                    e.Graphics.DrawString(atbl2Clone.Rows(0).Item("ofTeacherName"), aFontN, aBrush, arect0, stringFormat)
                    topMargin = topMargin + arect0.Height

                    leftMargin = e.MarginBounds.Left
                    arect0 = New RectangleF(leftMargin, topMargin, leftM, 22)
                    leftMargin = leftMargin + arect0.Width

                    stringFormat.Alignment = StringAlignment.Near
                    arect0 = New RectangleF(leftMargin, topMargin, 210, 22)
                    e.Graphics.DrawString("Υπογραφή: ", aFontB, aBrush, arect0, stringFormat)
                    leftMargin = leftMargin + arect0.Width

                    stringFormat.Alignment = StringAlignment.Center
                    arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                    e.Graphics.DrawString("...............................................", aFontN, aBrush, arect0, stringFormat)
                    topMargin = topMargin + arect0.Height

                    arect0 = New RectangleF(e.MarginBounds.Left, oldTopMargin, e.MarginBounds.Width, topMargin - oldTopMargin + 5)
                    e.Graphics.DrawRectangle(Pens.Black, arect0.X, arect0.Y, arect0.Width, arect0.Height)
                    ' Setting HasMorePages here makes the punishment block below skip this page,
                    ' because that block runs only while HasMorePages is false.
                    If OffenceDetailsHasMorePages Or OffencePunishmentHasMorePages Then e.HasMorePages = True
                End If
            End If

            If Not e.HasMorePages Then
                ' Continuation page for the examination comments. It is reached only once both the
                ' student list and the description are finished.
                If OffencePunishmentHasMorePages And Not OffenceDetailsHasMorePages And Not OffenceStudentsHasMorePages Then

                    'For Header
                    If OffenceStudentsPageNo = 1 And OffenceDetailsPageNo = 1 And OffencePunishmentPageNo = 1 Then
                        arect0 = New RectangleF(e.MarginBounds.Left, oldTopMargin, e.MarginBounds.Width, topMargin - oldTopMargin + 5)
                        e.Graphics.DrawRectangle(Pens.Black, arect0.X, arect0.Y, arect0.Width, arect0.Height)
                    End If

                    'Print Header
                    topMargin = topMargin + 22
                    oldTopMargin = topMargin - 5
                    leftMargin = e.MarginBounds.Left
                    stringFormat.Alignment = StringAlignment.Near
                    arect0 = New RectangleF(leftMargin, topMargin, 220, 22)
                    e.Graphics.DrawString("Εξέταση παραπτώματος: ", aFontB, aBrush, arect0, stringFormat)
                    leftMargin = leftMargin + arect0.Width

                    topMargin = topMargin + arect0.Height

                    leftMargin = e.MarginBounds.Left + 15
                    stringFormat.Alignment = StringAlignment.Near
                    ' Uses the same remainder and word-break scheme as the description, driven by
                    ' OffencePunishmentStringLength. The area stops 260 units above the bottom
                    ' margin, leaving room for the punishment list and signature.
                    Dim strx As String = atbl1Clone.Rows(0).Item("ofPun_Comments")
                    Dim strx_ As String = Strings.Right(strx, strx.Length - OffencePunishmentStringLength)

                    leftMargin = e.MarginBounds.Left + 15
                    stringFormat.Alignment = StringAlignment.Near
                    Dim heightx As Integer = e.MarginBounds.Bottom - 260 - topMargin
                    arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, heightx)

                    ' The literal 0 is passed for the line count, which is not read afterwards in
                    ' this branch.
                    Dim re As Integer = GetTextThatFitsLength(e, strx_, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, heightx, aFontB, 0)
                    If re < strx_.Length Then
                        OffencePunishmentHasMorePages = True
                        Dim afoundPos = strx_.IndexOf(" ")
                        If afoundPos = -1 Then Exit Sub
                        Dim lasL = OffencePunishmentStringLength
                        OffencePunishmentStringLength = afoundPos
                        Do Until afoundPos = -1 Or afoundPos >= re
                            OffencePunishmentStringLength = afoundPos
                            afoundPos = strx_.IndexOf(" ", afoundPos + 1)
                        Loop
                        strx_ = Strings.Left(strx_, OffencePunishmentStringLength)
                        OffencePunishmentStringLength += lasL + 1
                        e.Graphics.DrawString(strx_, aFontN, aBrush, arect0, stringFormat)
                    Else
                        OffencePunishmentHasMorePages = False
                        e.Graphics.DrawString(strx_, aFontN, aBrush, arect0, stringFormat)
                    End If

                    leftMargin = leftMargin + arect0.Width

                    topMargin = topMargin + arect0.Height

                    ' The punishment list, one line per ";"-separated entry, is drawn only on the
                    ' page that finishes the comments.
                    If Not OffencePunishmentHasMorePages Then
                        leftMargin = e.MarginBounds.Left
                        stringFormat.Alignment = StringAlignment.Near
                        arect0 = New RectangleF(leftMargin, topMargin, 200, 22)
                        e.Graphics.DrawString("Ποινή: ", aFontB, aBrush, arect0, stringFormat)
                        leftMargin += arect0.Width
                        topMargin = topMargin + arect0.Height

                        leftMargin = e.MarginBounds.Left + 15
                        Dim key() As String = Split(atbl1Clone.Rows(0).Item("ofPun_Punishment"), ";")
                        Dim kvp() As String = key

                        For Each msg As String In kvp

                            stringFormat.Alignment = StringAlignment.Near
                            arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                            e.Graphics.DrawString(msg, aFontN, aBrush, arect0, stringFormat)
                            topMargin = topMargin + arect0.Height
                        Next
                        topMargin = topMargin + 22
                    Else
                        ' While the comments still continue, topMargin advances as if the heading
                        ' and each entry had been drawn, though nothing is drawn. The signature
                        ' rows below therefore sit at the same height either way.
                        leftMargin = e.MarginBounds.Left
                        stringFormat.Alignment = StringAlignment.Near
                        arect0 = New RectangleF(leftMargin, topMargin, 200, 22)
                        leftMargin += arect0.Width
                        topMargin = topMargin + arect0.Height
                        leftMargin = e.MarginBounds.Left + 15
                        Dim kvp() As String = Split(atbl1Clone.Rows(0).Item("ofPun_Punishment"), ";")
                        For Each msg As String In kvp
                            stringFormat.Alignment = StringAlignment.Near
                            arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                            topMargin = topMargin + arect0.Height
                        Next
                        topMargin = topMargin + 22
                    End If

                    ' The signature rows here are indented by an empty 200-wide cell.
                    leftMargin = e.MarginBounds.Left
                    arect0 = New RectangleF(leftMargin, topMargin, 200, 22)
                    leftMargin = leftMargin + arect0.Width
                    stringFormat.Alignment = StringAlignment.Near
                    arect0 = New RectangleF(leftMargin, topMargin, 210, 22)
                    e.Graphics.DrawString("Ο/Η Β. Διευθυντής/τρια: ", aFontB, aBrush, arect0, stringFormat)
                    leftMargin = leftMargin + arect0.Width
                    stringFormat.Alignment = StringAlignment.Center
                    arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 44)
                    e.Graphics.DrawString(atbl1Clone.Rows(0).Item("ofPun_TeacherBD"), aFontN, aBrush, arect0, stringFormat)
                    topMargin = topMargin + arect0.Height
                    leftMargin = e.MarginBounds.Left
                    arect0 = New RectangleF(leftMargin, topMargin, 200, 22)
                    leftMargin = leftMargin + arect0.Width
                    stringFormat.Alignment = StringAlignment.Near
                    arect0 = New RectangleF(leftMargin, topMargin, 200, 22)
                    e.Graphics.DrawString("Υπογραφή: ", aFontB, aBrush, arect0, stringFormat)
                    leftMargin = leftMargin + arect0.Width

                    stringFormat.Alignment = StringAlignment.Center
                    arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                    e.Graphics.DrawString(".........................................", aFontN, aBrush, arect0, stringFormat)
                    topMargin = topMargin + arect0.Height

                    ' Closes the section box from oldTopMargin down to the signature row.
                    ' topMargin and oldTopMargin then advance for any following box.
                    arect0 = New RectangleF(e.MarginBounds.Left, oldTopMargin, e.MarginBounds.Width, topMargin - oldTopMargin + 5)
                    e.Graphics.DrawRectangle(Pens.Black, arect0.X, arect0.Y, arect0.Width, arect0.Height)
                    topMargin = topMargin + 22
                    oldTopMargin = topMargin - 5
                End If
            End If

            ' Full first-page layout. It runs only while no section has overflowed and all three
            ' page counters are 1, which holds for the first page of each report after the
            ' counters are reset.
            If Not OffenceDetailsHasMorePages And Not OffencePunishmentHasMorePages And OffenceDetailsPageNo = 1 And OffencePunishmentPageNo = 1 And OffenceStudentsPageNo = 1 Then
                ' Closes the box opened above the student list, date, location and time.
                arect0 = New RectangleF(e.MarginBounds.Left, oldTopMargin, e.MarginBounds.Width, topMargin - oldTopMargin + 5)
                e.Graphics.DrawRectangle(Pens.Black, arect0.X, arect0.Y, arect0.Width, arect0.Height)
                topMargin = topMargin + 22
                oldTopMargin = topMargin - 5
                leftMargin = e.MarginBounds.Left
                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, 115, 22)
                e.Graphics.DrawString("Παράπτωμα: ", aFontB, aBrush, arect0, stringFormat)
                leftMargin += arect0.Width

                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                e.Graphics.DrawString(atbl2Clone.Rows(0).Item("OffenceName"), aFontN, aBrush, arect0, stringFormat)
                topMargin = topMargin + arect0.Height

                leftMargin = e.MarginBounds.Left + 15
                stringFormat.Alignment = StringAlignment.Near
                ' On the first page, the description gets the space ending 650 units above the
                ' bottom margin. If it does not fit, a note is printed instead, and the whole
                ' description goes to later pages starting at offset 0.
                Dim heightx As Integer = e.MarginBounds.Bottom - 650 - topMargin
                arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, heightx)

                ' Fit is measured with aFontN, the same font the description is drawn in.
                Dim re As Integer = GetTextThatFitsLength(e, atbl2Clone.Rows(0).Item("OffenceDetails"), arect0.Width, heightx, aFontN, 0)
                If re < atbl2Clone.Rows(0).Item("OffenceDetails").ToString.Length Then
                    OffenceDetailsHasMorePages = True
                    e.Graphics.DrawString("Η περιγραφή του παραπτώματος έχει τυπωθεί σε επόμενη/ες σελίδα/ες...", aFontN, aBrush, arect0, stringFormat)
                Else
                    e.Graphics.DrawString(atbl2Clone.Rows(0).Item("OffenceDetails"), aFontN, aBrush, arect0, stringFormat)
                End If

                leftMargin = leftMargin + arect0.Width

                topMargin = topMargin + arect0.Height

                topMargin = topMargin + 22
                Dim leftM = 100
                leftMargin = e.MarginBounds.Left
                arect0 = New RectangleF(leftMargin, topMargin, leftM, 22)
                leftMargin = leftMargin + arect0.Width

                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, 210, 22)
                e.Graphics.DrawString("Όνομα καθηγητή/τριας: ", aFontB, aBrush, arect0, stringFormat)
                leftMargin = leftMargin + arect0.Width

                stringFormat.Alignment = StringAlignment.Center
                arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 44)
                e.Graphics.DrawString(atbl2Clone.Rows(0).Item("ofTeacherName"), aFontN, aBrush, arect0, stringFormat)
                topMargin = topMargin + arect0.Height

                leftMargin = e.MarginBounds.Left
                arect0 = New RectangleF(leftMargin, topMargin, leftM, 22)
                leftMargin = leftMargin + arect0.Width

                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, 210, 22)
                e.Graphics.DrawString("Υπογραφή: ", aFontB, aBrush, arect0, stringFormat)
                leftMargin = leftMargin + arect0.Width

                stringFormat.Alignment = StringAlignment.Center
                arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                e.Graphics.DrawString("...............................................", aFontN, aBrush, arect0, stringFormat)
                topMargin = topMargin + arect0.Height

                arect0 = New RectangleF(e.MarginBounds.Left, oldTopMargin, e.MarginBounds.Width, topMargin - oldTopMargin + 5)
                e.Graphics.DrawRectangle(Pens.Black, arect0.X, arect0.Y, arect0.Width, arect0.Height)

                'Punishment Details
                topMargin = topMargin + 22
                ' The examination section opens its own box, closed after the deputy head's
                ' signature row.
                oldTopMargin = topMargin - 5
                leftMargin = e.MarginBounds.Left
                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, 220, 22)
                e.Graphics.DrawString("Εξέταση παραπτώματος: ", aFontB, aBrush, arect0, stringFormat)
                leftMargin = leftMargin + arect0.Width

                topMargin = topMargin + arect0.Height

                leftMargin = e.MarginBounds.Left + 15
                stringFormat.Alignment = StringAlignment.Near
                ' The examination comments get a fixed area 150 high. On overflow, a note is
                ' printed and OffencePunishmentHasMorePages is set, so the comments continue from
                ' offset 0 on later pages.
                arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 150)

                ' A record still saved as temporary shows a fixed "not yet examined" message in
                ' place of its comments. Only the in-memory row changes; nothing here writes it
                ' back.
                If CBool(atbl1Clone.Rows(0).Item("ofPun_SavedTemp")) Then atbl1Clone.Rows(0).Item("ofPun_Comments") = "Δεν έχει εξεταστεί ακόμα το παράπτωμα"

                re = GetTextThatFitsLength(e, atbl1Clone.Rows(0).Item("ofPun_Comments"), e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 150, aFontN, 0)
                If re < atbl1Clone.Rows(0).Item("ofPun_Comments").ToString.Length Then
                    OffencePunishmentHasMorePages = True
                    e.Graphics.DrawString("Η εξέταση του παραπτώματος έχει τυπωθεί σε επόμενη/ες σελίδα/ες...", aFontN, aBrush, arect0, stringFormat)
                Else
                    e.Graphics.DrawString(atbl1Clone.Rows(0).Item("ofPun_Comments"), aFontN, aBrush, arect0, stringFormat)
                End If

                leftMargin = leftMargin + arect0.Width

                topMargin = topMargin + arect0.Height

                leftMargin = e.MarginBounds.Left
                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, 200, 22)
                e.Graphics.DrawString("Παιδαγωγικό μέτρο: ", aFontB, aBrush, arect0, stringFormat)
                leftMargin += arect0.Width

                topMargin = topMargin + arect0.Height
                leftMargin = e.MarginBounds.Left + 15
                ' Punishment entries are ";"-separated, so "A;B" prints two lines. An empty value
                ' splits into one empty entry, which is replaced by the "not yet imposed" message.
                ' A temporary record always shows that message alone.
                Dim kvp() As String = Split(atbl1Clone.Rows(0).Item("ofPun_Punishment"), ";")
                If kvp.Length = 1 Then
                    If kvp(0) = "" Then kvp(0) = "Δεν έχει επιβληθεί ακόμα παιδαγωγικό μέτρο"
                End If
                If CBool(atbl1Clone.Rows(0).Item("ofPun_SavedTemp")) Then kvp = New String(0) {"Δεν έχει επιβληθεί ακόμα παιδαγωγικό μέτρο"}
                For Each msg As String In kvp
                    stringFormat.Alignment = StringAlignment.Near
                    arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                    e.Graphics.DrawString(msg, aFontN, aBrush, arect0, stringFormat)
                    topMargin = topMargin + arect0.Height
                Next
                ' A 22-unit gap separates the list from the deputy head's row.
                topMargin = topMargin + 22

                leftMargin = e.MarginBounds.Left
                arect0 = New RectangleF(leftMargin, topMargin, leftM, 22)
                leftMargin = leftMargin + arect0.Width
                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, 210, 22)
                e.Graphics.DrawString("Ο/Η Β. Διευθυντής/τρια: ", aFontB, aBrush, arect0, stringFormat)
                leftMargin = leftMargin + arect0.Width
                stringFormat.Alignment = StringAlignment.Center
                arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 44)
                ' A temporary record leaves the deputy head's name cell empty.
                If CBool(atbl1Clone.Rows(0).Item("ofPun_SavedTemp")) Then atbl1Clone.Rows(0).Item("ofPun_TeacherBD") = ""
                e.Graphics.DrawString(atbl1Clone.Rows(0).Item("ofPun_TeacherBD"), aFontN, aBrush, arect0, stringFormat)
                topMargin = topMargin + arect0.Height

                leftMargin = e.MarginBounds.Left
                arect0 = New RectangleF(leftMargin, topMargin, leftM, 22)
                leftMargin = leftMargin + arect0.Width
                stringFormat.Alignment = StringAlignment.Near
                arect0 = New RectangleF(leftMargin, topMargin, 210, 22)
                e.Graphics.DrawString("Υπογραφή: ", aFontB, aBrush, arect0, stringFormat)
                leftMargin = leftMargin + arect0.Width

                stringFormat.Alignment = StringAlignment.Center
                arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                e.Graphics.DrawString("...............................................", aFontN, aBrush, arect0, stringFormat)
                topMargin = topMargin + arect0.Height


                arect0 = New RectangleF(e.MarginBounds.Left, oldTopMargin, e.MarginBounds.Width, topMargin - oldTopMargin + 5)
                e.Graphics.DrawRectangle(Pens.Black, arect0.X, arect0.Y, arect0.Width, arect0.Height)

                ' The parents-contact section gets its own box, opened here and closed after the
                ' contact text.
                topMargin = topMargin + 22
                oldTopMargin = topMargin - 5
                If CBool(atbl1Clone.Rows(0).Item("ofPun_ContactParents")) Then
                    leftMargin = e.MarginBounds.Left
                    stringFormat.Alignment = StringAlignment.Near
                    ' The contact sentence is built from the contact means and the date as
                    ' dd/MM/yyyy; the time is appended only when it is non-empty.
                    Dim ParentsContactText As String = "Οι γονείς/κηδεμόνες ενημερώθηκαν " & atbl1Clone.Rows(0).Item("ofPun_ContactMeans") & " για την καταγγελία από τη διεύθυνση του σχολείου στις " & CDate(atbl1Clone.Rows(0).Item("ofPun_ContactDate")).ToString("dd/MM/yyyy") & If(atbl1Clone.Rows(0).Item("ofPun_ContactTime") <> "", " και ώρα " & atbl1Clone.Rows(0).Item("ofPun_ContactTime"), "")
                    If CBool(atbl1Clone.Rows(0).Item("ofPun_SavedTemp")) Then ParentsContactText = "Επικοινωνία με τους γονείς/κηδεμόνες: Δεν έχει εξεταστεί ακόμα το παράπτωμα"
                    Dim newLines As Integer
                    ' The return value is ignored because the call is made for newLines. The
                    ' rectangle height is newLines * 20, so 3 lines give 60.
                    GetTextThatFitsLength(e, ParentsContactText, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 150, aFontN, newLines)
                    arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, newLines * 20)
                    e.Graphics.DrawString(ParentsContactText, aFontN, aBrush, arect0, stringFormat)
                    leftMargin = leftMargin + arect0.Width

                    topMargin = topMargin + arect0.Height

                    ' Name and signature lines for the parent are added only for a non-temporary
                    ' record. The name cell takes 5/9 of the width, about 361 of 650.
                    If Not atbl1Clone.Rows(0).Item("ofPun_SavedTemp") Then
                        topMargin += 22
                        leftMargin = e.MarginBounds.Left
                        stringFormat.Alignment = StringAlignment.Near
                        arect0 = New RectangleF(leftMargin, topMargin, 0.5555555555555556 * e.MarginBounds.Width, 22)
                        e.Graphics.DrawString("Όνομα: .....................................................................", aFontB, aBrush, arect0, stringFormat)
                        leftMargin = leftMargin + arect0.Width

                        stringFormat.Alignment = StringAlignment.Near
                        arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 22)
                        e.Graphics.DrawString("Υπογραφή: .........................................", aFontN, aBrush, arect0, stringFormat)
                        topMargin = topMargin + arect0.Height
                    End If

                Else
                    leftMargin = e.MarginBounds.Left
                    stringFormat.Alignment = StringAlignment.Near
                    ' With no contact recorded, a fixed sentence is printed. It is sized the same
                    ' way, through newLines * 20.
                    Dim ParentsContactText As String = "Δεν υπήρξε επικοινωνία του σχολείου με τους γονείς/κηδεμόνες"
                    Dim newLines As Integer
                    GetTextThatFitsLength(e, ParentsContactText, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, 150, aFontN, newLines)
                    arect0 = New RectangleF(leftMargin, topMargin, e.MarginBounds.Width - leftMargin + e.MarginBounds.Left, newLines * 20)
                    e.Graphics.DrawString(ParentsContactText, aFontN, aBrush, arect0, stringFormat)
                    leftMargin = leftMargin + arect0.Width
                    topMargin = topMargin + arect0.Height
                    topMargin += 22
                End If
                arect0 = New RectangleF(e.MarginBounds.Left, oldTopMargin, e.MarginBounds.Width, topMargin - oldTopMargin + 5)
                e.Graphics.DrawRectangle(Pens.Black, arect0.X, arect0.Y, arect0.Width, arect0.Height)
                topMargin = topMargin + 22
                oldTopMargin = topMargin - 5
            End If

            ' The student list is pending while fewer names have been printed than aStudentsInfo
            ' holds. With 10 or fewer names, the first page prints all of them and this becomes
            ' False.
            If Not OffenceStudentsNo = aStudentsInfo.Count Then OffenceStudentsHasMorePages = True Else OffenceStudentsHasMorePages = False

            ' Only one counter advances per page, in the order students, details, punishment. Each
            ' new counter starts after the highest one used so far. If the names finish while
            ' OffenceStudentsPageNo is 3, a pending description gets OffenceDetailsPageNo 4 for
            ' the next page.
            If OffenceDetailsHasMorePages Or OffencePunishmentHasMorePages Or OffenceStudentsHasMorePages Then
                If OffenceStudentsHasMorePages Then
                    OffenceStudentsPageNo += 1
                ElseIf OffenceDetailsHasMorePages Then
                    OffenceDetailsPageNo = Math.Max(OffenceDetailsPageNo, OffenceStudentsPageNo) + 1
                ElseIf OffencePunishmentHasMorePages Then
                    OffencePunishmentPageNo = Math.Max(OffenceStudentsPageNo, Math.Max(OffenceDetailsPageNo, OffencePunishmentPageNo)) + 1
                End If
                e.HasMorePages = True
            End If

            'For Header
            If OffenceDetailsHasMorePages Or OffencePunishmentHasMorePages Or OffenceStudentsHasMorePages Then
                ' The footer number is the highest page counter. When another page follows, that
                ' counter has already been advanced for it, so 1 is subtracted. A two-page report
                ' prints 1 on the first page and 2 on the second; a one-page report prints no
                ' number.
                If Math.Max(OffenceStudentsPageNo, Math.Max(OffenceDetailsPageNo, OffencePunishmentPageNo)) > 1 Then
                    stringFormat.Alignment = StringAlignment.Far
                    arect0 = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom - 45, e.MarginBounds.Width, 22)
                    e.Graphics.DrawString(Math.Max(OffenceStudentsPageNo, Math.Max(OffenceDetailsPageNo, OffencePunishmentPageNo)) - 1, aFontB, aBrush, arect0, stringFormat)
                End If
            Else
                If Math.Max(OffenceStudentsPageNo, Math.Max(OffenceDetailsPageNo, OffencePunishmentPageNo)) > 1 Then
                    stringFormat.Alignment = StringAlignment.Far
                    arect0 = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom - 45, e.MarginBounds.Width, 22)
                    e.Graphics.DrawString(Math.Max(OffenceStudentsPageNo, Math.Max(OffenceDetailsPageNo, OffencePunishmentPageNo)), aFontB, aBrush, arect0, stringFormat)
                End If
            End If

            ' When this set is finished and more sets remain, the next page starts the next set of
            ' the same offence. The counters return to their starting values, and LastRecID stays
            ' unchanged so the loop resumes at this offence.
            If Not e.HasMorePages And PunishedStudentsSet < atbl1.Rows.Count - 1 And Not IsPrintingOne Then
                PunishedStudentsSet += 1
                e.HasMorePages = True
                OffenceDetailsHasMorePages = False
                OffenceDetailsPageNo = 1
                OffenceDetailsStringLength = 0
                OffencePunishmentHasMorePages = False
                OffencePunishmentPageNo = 1
                OffencePunishmentStringLength = 0
                OffenceStudentsHasMorePages = False
                OffenceStudentsNo = 0
                OffenceStudentsPageNo = 1
                Exit For
            End If
            ' A section still overflows, so the method leaves with the counters kept. The next
            ' call continues this report.
            If OffenceDetailsHasMorePages Or OffencePunishmentHasMorePages Or OffenceStudentsHasMorePages Then Exit Sub
            ' The offence is finished. The counters and PunishedStudentsSet reset, and LastRecID
            ' moves past this offence.
            OffenceDetailsHasMorePages = False
            OffenceDetailsPageNo = 1
            OffenceDetailsStringLength = 0
            OffencePunishmentHasMorePages = False
            OffencePunishmentPageNo = 1
            OffencePunishmentStringLength = 0
            PunishedStudentsSet = 0
            OffenceStudentsHasMorePages = False
            OffenceStudentsNo = 0
            OffenceStudentsPageNo = 1
            LastRecID = I + 1
            ' Each further offence starts on a new page. After the last one, the loop ends with
            ' HasMorePages false, which ends the print job.
            If LastRecID < OffenceIDsToPrint.Count Then e.HasMorePages = True : Exit For
            Finally
                aFont.Dispose()
                aFontN.Dispose()
                aFontB.Dispose()
                aFontB2.Dispose()
                aFontBU.Dispose()
                aFontTitleU.Dispose()
                stringFormat.Dispose()
            End Try
        Next I
    End Sub

End Class
