' Prints a personal supervision schedule for each selected teacher, and loads the teacher
' supervision tab when it is shown. The print system calls the PrintPage handler once per page.
' The form-level counters LastRec (an index into the list from GetSelectedTeachers) and LastRec2
' (the rows already drawn for the current teacher) carry progress between those calls. Printing
' resumes from whatever values they hold, so they need resetting before a new job. Each call
' queries one teacher's duties between the two date pickers, merges the duties that share a room,
' date and start time into one numbered row, then draws the header, table and footer. HasMorePages
' stays set while rows or teachers remain.
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws at most one teacher per call. Every size is in the page units of e.Graphics, with the
    ''' origin at the margin bounds.
    ''' </summary>
    Sub PrintDocumentTeacherSup_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim Left As Single = e.MarginBounds.Left

        Dim FontSize As Integer = 11
        Dim FontName$ = "Arial"
        Dim FontStyle0 = System.Drawing.FontStyle.Bold
        Dim FontStyle1 = System.Drawing.FontStyle.Regular
        Dim FontStyle2 = System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline

        Dim Top As Single = e.MarginBounds.Top
        Dim RectHead As New RectangleF()

        Dim textHeight As Single = 0

        ' The fonts are created on every call, so each exit path must dispose them, including the
        ' early return below.
        Dim Font0 As New Font(FontName, FontSize, FontStyle0)
        Dim Font0HEAD As New Font(FontName, FontSize + 10, FontStyle2)
        Dim Font0u As New Font(FontName, FontSize, FontStyle2)
        Dim Font1 As New Font(FontName, FontSize - 3, FontStyle1)
        Dim Font2 As New Font(FontName, FontSize, FontStyle1)

        Dim oBrushes As Brush = System.Drawing.Brushes.Black
        Dim sFormat As New StringFormat(StringFormatFlags.LineLimit) With {.LineAlignment = StringAlignment.Center}

        ' Only the first settings entry is used, for the school name in the header and as a room
        ' substitute, and for the school year.
        Dim qSettings = From Settings In Settings_
                        Select SchoolName = Settings.Item("SchoolName"),
                                SchoolYear = Settings.Item("SchoolYear")
        ' With no settings, the method returns without setting HasMorePages, so the print job ends
        ' on this empty page.
        If qSettings.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." &
                   vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε",
                   MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Font0.Dispose()
            Font0HEAD.Dispose()
            Font0u.Dispose()
            Font1.Dispose()
            Font2.Dispose()
            Exit Sub
        End If

        Dim lastSupervisor As String() = Nothing

        ' The list is fetched again on every page, so the selection must not change during
        ' printing or LastRec would point at a different teacher.
        lastSupervisor = GetSelectedTeachers()

        ' LastRec keeps the index of the next teacher between PrintPage calls, and it is advanced
        ' before the loop, so each call prints at most one teacher and each teacher starts a page.
        ' A teacher whose rows do not fit steps LastRec back, and LastRec2 keeps the rows drawn.
        Dim i As Integer = LastRec
        LastRec += 1
        Do While i < lastSupervisor.Count And i < LastRec

            ' The first half takes the teacher's supervisions of student exam sessions, labelled
            ' Επιτήρηση. The second half takes extra-room duties with their own Comment. Both
            ' halves are limited to the inclusive date range of the two pickers, formatted
            ' yyyy/MM/dd, and quotes in the name are doubled. UNION drops duplicate rows. The
            ' ordering by date and start time gives the row numbers chronological order.
            Dim SqlStr =
                    "SELECT DISTINCT tblExams_Students.ExamsSubject, ExamRoom, Supervisor, ExamDate, tblExams_Subjects.StartTime, tblExams_Subjects.EndTime, 'Επιτήρηση' AS Comment
  FROM tblExams_Students
  JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
  JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
  WHere Supervisor='" & Replace(lastSupervisor(i), "'", "''") & "' AND ExamDate>='" & dtpPrintTeacherProgramFrom.Value.ToString("yyyy/MM/dd") & "'  AND ExamDate<='" & dtpPrintTeacherProgramTo.Value.ToString("yyyy/MM/dd") & "'
            UNION
  SELECT tblExams_ExtraRooms.ExamsSubject
            
                             , ExamRoom, Supervisor, tblExams_ExtraRooms.ExamDate, tblExams_ExtraRooms.StartTime, EndTime, Comment
      
  FROM tblExams_ExtraRooms
  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_ExtraRooms.ExamsSubject
  WHere Supervisor='" & Replace(lastSupervisor(i), "'", "''") & "' AND tblExams_TimeTable.ExamDate>='" & dtpPrintTeacherProgramFrom.Value.ToString("yyyy/MM/dd") & "' AND tblExams_TimeTable.ExamDate<='" & dtpPrintTeacherProgramTo.Value.ToString("yyyy/MM/dd") & "'
   ORDER BY Supervisor, ExamDate, StartTime"

            Dim TableLogistiki As DataTable = RunSqlAccessR(SqlStr, -10, 0)

            Left = e.MarginBounds.Left

            sFormat.Alignment = StringAlignment.Near
            ' The school name and school year share a strip 30 units above the top margin, each in
            ' half the margin width: one aligned left, one aligned right.
            RectHead = New RectangleF(Left, Top - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString(qSettings(0).SchoolName, Font1, System.Drawing.Brushes.Black, RectHead, sFormat)
            Left += RectHead.Width

            sFormat.Alignment = StringAlignment.Far
            RectHead = New RectangleF(Left, Top - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & qSettings(0).SchoolYear, Font1, System.Drawing.Brushes.Black, RectHead, sFormat)

            Left = e.MarginBounds.Left

            ' The entry keyed atomikokathigiti from GetTitles becomes the second centred title
            ' line.
            Dim Title = GetTitles(0, "", lastSupervisor(i))
            Dim ATOMIKOKATHIGITI$ = Title("atomikokathigiti")
            sFormat.Alignment = StringAlignment.Center
            RectHead = New RectangleF(Left, Top, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("ΑΤΟΜΙΚΟ ΠΡΟΓΡΑΜΜΑ ΕΠΙΤΗΡΗΣΕΩΝ ΚΑΘΗΓΗΤΩΝ", Font0u, System.Drawing.Brushes.Black, RectHead, sFormat)
            Top += RectHead.Height

            sFormat.Alignment = StringAlignment.Center
            Left = e.MarginBounds.Left
            RectHead = New RectangleF(Left, Top, e.MarginBounds.Width, 22)
            e.Graphics.DrawString(ATOMIKOKATHIGITI, Font0u, System.Drawing.Brushes.Black, RectHead, sFormat)
            Top += RectHead.Height


            ' Advancing Top a second time leaves an empty 22-unit gap before the name line.
            Top += RectHead.Height
            Dim ExamsSubjectTitle = "ΜΑΘΗΜΑ"
            Dim AAwidth As Integer = 40
            Dim ExamsSubjectWidth As Integer = 300
            ' Ticking the box collapses the subject column to zero width and blanks its heading.
            ' The room column below takes up the freed width.
            If chkDoNotPrintExamsSubject.Checked = True Then
                ExamsSubjectWidth = 0
                ExamsSubjectTitle = ""
            End If
            Dim ΩΡΑwidth As Integer = 120
            Dim ΗΜΕΡΟΜΗΝΙΑwidth As Integer = 250

            ' The room column takes what the fixed columns leave. With a 969-unit margin width,
            ' 969 - 250 - 120 - 300 - 40 = 259, or 559 when the subject column is hidden.
            Dim ΑΙΘΟΥΣΑwidth As Integer = e.MarginBounds.Width - ΗΜΕΡΟΜΗΝΙΑwidth - ΩΡΑwidth - ExamsSubjectWidth - AAwidth

            sFormat.Alignment = StringAlignment.Near
            RectHead = New RectangleF(Left, Top, 70, 22)
            e.Graphics.DrawString("Όνομα: ", Font2, Brushes.Black, RectHead, sFormat)
            Left += RectHead.Width

            sFormat.Alignment = StringAlignment.Near
            RectHead = New RectangleF(Left, Top, e.MarginBounds.Width - 70, 22)
            e.Graphics.DrawString(lastSupervisor(i), Font0, Brushes.Black, RectHead, sFormat)
            Left = e.MarginBounds.Left

            Top += 2 * RectHead.Height
            Left = e.MarginBounds.Left
            sFormat.Alignment = StringAlignment.Center
            RectHead = New RectangleF(Left, Top, AAwidth, 22)
            e.Graphics.DrawString("AA", Font0, Brushes.Black, RectHead, sFormat)
            e.Graphics.DrawRectangle(Pens.Black, RectHead.Left, RectHead.Top, RectHead.Width, RectHead.Height)
            Left += RectHead.Width

            sFormat.Alignment = StringAlignment.Center
            RectHead = New RectangleF(Left, Top, ExamsSubjectWidth, 22)
            e.Graphics.DrawString(ExamsSubjectTitle, Font0, Brushes.Black, RectHead, sFormat)
            e.Graphics.DrawRectangle(Pens.Black, RectHead.Left, RectHead.Top, RectHead.Width, RectHead.Height)
            Left += RectHead.Width

            sFormat.Alignment = StringAlignment.Center
            RectHead = New RectangleF(Left, Top, ΑΙΘΟΥΣΑwidth, 22)
            e.Graphics.DrawString("ΑΙΘΟΥΣΑ - ΣΧΟΛΕΙΟ", Font0, Brushes.Black, RectHead, sFormat)
            e.Graphics.DrawRectangle(Pens.Black, RectHead.Left, RectHead.Top, RectHead.Width, RectHead.Height)
            Left += RectHead.Width

            sFormat.Alignment = StringAlignment.Center
            RectHead = New RectangleF(Left, Top, ΩΡΑwidth, 22)
            e.Graphics.DrawString("ΩΡΑ", Font0, Brushes.Black, RectHead, sFormat)
            e.Graphics.DrawRectangle(Pens.Black, RectHead.Left, RectHead.Top, RectHead.Width, RectHead.Height)
            Left += RectHead.Width

            sFormat.Alignment = StringAlignment.Center
            RectHead = New RectangleF(Left, Top, ΗΜΕΡΟΜΗΝΙΑwidth, 22)
            e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ", Font0, Brushes.Black, RectHead, sFormat)
            e.Graphics.DrawRectangle(Pens.Black, RectHead.Left, RectHead.Top, RectHead.Width, RectHead.Height)
            Left += RectHead.Width

            Top += RectHead.Height + 2
            Dim RowNumber As Integer = 1

            ' Each pass consumes one group of rows from the front of the table. The loop ends when
            ' the table is empty or when a row does not fit on the page.
            Do While TableLogistiki.Rows.Count > 0
                Dim ExamRoom As String

                ' Every row sharing the first row's room, supervisor, date and start time is
                ' gathered, so two subjects supervised together in one room print as a single
                ' numbered line.
                Dim rowsFound() =
                    TableLogistiki.Select("ExamRoom = '" & Replace(TableLogistiki.Rows(0).Item("ExamRoom"), "'", "''") & "' AND Supervisor = '" & Replace(lastSupervisor(i), "'", "''") & "' AND " _
                                      & "ExamDate = '" & CDate(TableLogistiki.Rows(0).Item("ExamDate")).ToString("yyyy/MM/dd") & "' AND " _
                                      & "StartTime = '" & TableLogistiki.Rows(0).Item("StartTime") & "'")
                ' Rows drawn on the teacher's earlier pages are passed over, keeping their numbers.
                If RowNumber <= LastRec2 Then
                    For Each com As DataRow In rowsFound
                        TableLogistiki.Rows.Remove(com)
                    Next
                    RowNumber += 1
                    Continue Do
                End If

                Dim ExamsSubject = ""
                ' 30 is the minimum row height. A subject that wraps raises it further down.
                Dim lineHeight As Integer = 30

                Dim Comment As String = rowsFound(0).Item("Comment")
                Dim extraRoom = False
                ' For these two duty kinds, the subject column shows only the duty kind, and no
                ' subject or bracketed comment is added.
                If {"Αναπλήρωση", "Διάδρομος"}.Contains(Comment) = True Then
                    ExamsSubject = Comment
                Else
                    ' Distinct comments and subjects are joined with " - ", and the trailing
                    ' separator is trimmed afterwards. Example: two Επιτήρηση rows for subjects A
                    ' and B give ExamsSubject "A - B" and Comment "Επιτήρηση".
                    If rowsFound.Count > 1 Then
                        For Each row As DataRow In rowsFound
                            If Comment.Contains(row.Item("Comment")) = False Then
                                Comment += row.Item("Comment") + " - "
                            End If
                            If Microsoft.VisualBasic.Right(Comment, 3) <> " - " Then Comment = Comment + " - "

                            If ExamsSubject.Contains(getFixedExamSubject(row.Item("ExamsSubject"))) = False Then
                                ExamsSubject = ExamsSubject & getFixedExamSubject(row.Item("ExamsSubject")) & " - "
                            End If
                            If Microsoft.VisualBasic.Right(ExamsSubject, 3) <> " - " Then ExamsSubject = ExamsSubject + " - "
                        Next
                        If ExamsSubject.Contains(" - ") = True Then
                            ExamsSubject = Microsoft.VisualBasic.Left(ExamsSubject, ExamsSubject.Length - 3)
                        End If
                        If Comment.Contains(" - ") = True Then
                            Comment = Microsoft.VisualBasic.Left(Comment, Comment.Length - 3)
                        End If
                    Else
                        'Εδώ ελέγχει αν υπάρχει σε άλλη αίθουσα = τότε επιτήρηση σε άλλο σχολείο παγκύπριας εξέτασης
                        Dim sqstr As String =
                            "SELECT * FROM [tblExams_SubjectOfficialName] WHERE ExamsSubject='" & Replace(rowsFound(0).Item("ExamsSubject"), "'", "''") & "' AND ExamType=6"
                        sqstr =
                            "SELECT * FROM [tblExams_ExtraRooms] WHERE Comment='Παγκύπριες' AND ExamRoom='" & Replace(rowsFound(0).Item("ExamRoom"), "'", "''") & "' AND ExamRoom IN (SELECT [Room] FROM " & TimeTable2Use &
                            "   WHERE Room<>'' UNION SELECT [RoomCode]  FROM [tblExtraRooms]) AND ExamsSubject='" & Replace(rowsFound(0).Item("ExamsSubject"), "'", "''") & "' AND Supervisor='" & Replace(lastSupervisor(i), "'", "''") & "'"
                        sqstr =
                            "SELECT * FROM [tblExams_ExtraRooms] JOIN [tblExams_SubjectOfficialName] ON [tblExams_ExtraRooms].ExamsSubject=[tblExams_SubjectOfficialName].ExamsSubject WHERE ExamRoom='" & Replace(rowsFound(0).Item("ExamRoom"), "'", "''") & "' AND ExamRoom IN (SELECT [Room] FROM " & TimeTable2Use &
                            "   WHERE Room<>'' UNION SELECT [RoomCode]  FROM [tblExtraRooms]) AND [tblExams_ExtraRooms].ExamsSubject='" & Replace(rowsFound(0).Item("ExamsSubject"), "'", "''") & "' AND ExamType=6 AND Supervisor='" & Replace(lastSupervisor(i), "'", "''") & "'"
                        Dim Ptable As DataTable = RunSqlAccessR(sqstr, -10, 0)
                        If Ptable.Rows.Count > 0 Then
                            extraRoom = True
                        End If
                        ' A single row shows the subject name as returned by getFixedExamSubject.
                        ExamsSubject = getFixedExamSubject(rowsFound(0).Item("ExamsSubject"))
                    End If
                    ' Any comment other than plain Επιτήρηση is appended in brackets. For example,
                    ' subject A with comment X prints as "A (X)".
                    If Comment <> "Επιτήρηση" Then
                        ExamsSubject = ExamsSubject & " (" & Comment & ")"
                    End If
                End If


                If chkDoNotPrintExamsSubject.Checked = True Then ExamsSubject = ""

                ' The subject is measured at the column width, so a long subject that wraps makes
                ' the whole row taller. One unit is added to avoid clipping.
                Dim sf = e.Graphics.MeasureString(ExamsSubject, Font2, ExamsSubjectWidth)
                If sf.Height > lineHeight Then
                    lineHeight = CInt(sf.Height + 1)
                End If

                ExamRoom = rowsFound(0).Item("ExamRoom")
                ' When room names are hidden, a room code found in tblExtraRooms still prints as
                ' the code. Any other room prints as the school name.
                If chkDoNotPrintRoomName.Checked = True Then
                    ' The room table is loaded once into the form field and reused on later rows
                    ' and pages.
                    If IsNothing(tblExtraRooms_) = True Then
                        Dim sqStr0 = "SELECT * FROM [tblExtraRooms]"
                        tblExtraRooms_ = RunSqlAccessR(sqStr0, -10, 0)
                    End If
                    Dim qRows = From er In tblExtraRooms_.AsEnumerable()
                                Where er.Item("RoomCode") = ExamRoom
                                Select er

                    If qRows.Count = 0 Then ExamRoom = qSettings(0).SchoolName
                End If

                Dim ΩΡΑ$ = ""
                ' An end time of 00:00 is treated as having no end. For example, start 08:00
                ' prints as "08:00", while 08:00 with end 10:30 prints as "08:00 - 10:30".
                If CDate(rowsFound(0).Item("EndTime")).ToString("HH:mm") = "00:00" Then
                    ΩΡΑ = CDate(rowsFound(0).Item("StartTime")).ToString("HH:mm")
                Else
                    ΩΡΑ = CDate(rowsFound(0).Item("StartTime")).ToString("HH:mm") & " - " & CDate(rowsFound(0).Item("EndTime")).ToString("HH:mm")
                End If
                ' The month and weekday names follow the current culture. "yyy" prints a
                ' four-digit year in full.
                Dim ΗΜΕΡΟΜΗΝΙΑ = CDate(rowsFound(0).Item("ExamDate")).ToString("dd MMMM yyy, dddd")

                ' A row that would reach the closing line and print date (31 units) above the
                ' footer goes on the next page, which repeats the teacher's header.
                If Top + lineHeight > e.MarginBounds.Height - 46 - 31 Then
                    ' Decrementing LastRec makes the next call print the same teacher again, and
                    ' LastRec2 records how many rows are already on paper. For example, if row 13
                    ' does not fit, LastRec2 becomes 12.
                    LastRec -= 1
                    LastRec2 = RowNumber - 1
                    e.HasMorePages = True
                    Exit Do
                End If
                Left = e.MarginBounds.Left
                sFormat.Alignment = StringAlignment.Far
                RectHead = New RectangleF(Left, Top, AAwidth, lineHeight)
                e.Graphics.DrawString(RowNumber & ".", Font2, Brushes.Black, RectHead, sFormat)
                e.Graphics.DrawRectangle(Pens.Black, RectHead.Left, RectHead.Top, RectHead.Width, RectHead.Height)
                Left += RectHead.Width

                sFormat.Alignment = StringAlignment.Near
                RectHead = New RectangleF(Left, Top, ExamsSubjectWidth, lineHeight)
                e.Graphics.DrawString(ExamsSubject, Font2, Brushes.Black, RectHead, sFormat)
                e.Graphics.DrawRectangle(Pens.Black, RectHead.Left, RectHead.Top, RectHead.Width, RectHead.Height)
                Left += RectHead.Width

                sFormat.Alignment = StringAlignment.Near
                RectHead = New RectangleF(Left, Top, ΑΙΘΟΥΣΑwidth, lineHeight)
                e.Graphics.DrawString(ExamRoom, Font2, Brushes.Black, RectHead, sFormat)
                e.Graphics.DrawRectangle(Pens.Black, RectHead.Left, RectHead.Top, RectHead.Width, RectHead.Height)
                Left += RectHead.Width

                sFormat.Alignment = StringAlignment.Center
                RectHead = New RectangleF(Left, Top, ΩΡΑwidth, lineHeight)
                e.Graphics.DrawString(ΩΡΑ, Font2, Brushes.Black, RectHead, sFormat)
                e.Graphics.DrawRectangle(Pens.Black, RectHead.Left, RectHead.Top, RectHead.Width, RectHead.Height)
                Left += RectHead.Width

                sFormat.Alignment = StringAlignment.Near
                RectHead = New RectangleF(Left, Top, ΗΜΕΡΟΜΗΝΙΑwidth, lineHeight)
                e.Graphics.DrawString(ΗΜΕΡΟΜΗΝΙΑ, Font2, Brushes.Black, RectHead, sFormat)
                e.Graphics.DrawRectangle(Pens.Black, RectHead.Left, RectHead.Top, RectHead.Width, RectHead.Height)
                Left += RectHead.Width

                ' Removing the printed group brings the next unprinted group to Rows(0).
                For Each com As DataRow In rowsFound
                    TableLogistiki.Rows.Remove(com)
                Next
                RowNumber += 1
                ' RectHead here has height lineHeight, so the next row starts directly below this
                ' one.
                Top += RectHead.Height

            Loop
            ' The skip count is cleared only when the teacher is finished. After a page break rows
            ' remain, so it carries over to the next page.
            If TableLogistiki.Rows.Count = 0 Then LastRec2 = 0

            Left = e.MarginBounds.Left
            ' A one-unit-high rectangle serves as the closing line under the table.
            RectHead = New RectangleF(Left, Top, e.MarginBounds.Width, 1)
            e.Graphics.DrawRectangle(Pens.Black, RectHead.Left, RectHead.Top, RectHead.Width, RectHead.Height)

            Top += RectHead.Height

            sFormat.Alignment = StringAlignment.Far
            RectHead = New RectangleF(Left, Top, e.MarginBounds.Width, 30)
            ' The print date comes from the database server's clock rather than from this machine.
            e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & MyModule.GetDateTimeFromSQLServer.ToString("dddd, dd MMMM yyy"), Font1, System.Drawing.Brushes.Black, RectHead, sFormat)

            ' The footer is placed at a fixed height, however far the table reached.
            Top = e.MarginBounds.Height - 46

            Dim Pen2 As New Drawing.Pen(Color.Black) With {.DashStyle = Drawing2D.DashStyle.Solid}

            ' A 160-unit rule separates the footnote from the content above it.
            e.Graphics.DrawLine(Pen2, Left, Top, Left + 160, Top)
            Pen2.Dispose()

            Top += 2
            sFormat.Alignment = StringAlignment.Near
            RectHead = New RectangleF(Left, Top, e.MarginBounds.Width, 44)
            e.Graphics.DrawString("Όταν εμφανίζεται όνομα αίθουσας εννοείται επιτήρηση (ή άλλο καθήκον) στο σχολείο." &
                                  " Όταν εμφανίζεται όνομα σχολείου εννοείται επιτήρηση (ή άλλο καθήκον) στο σχολείο που αναγράφεται.",
                                  Font1, System.Drawing.Brushes.Black, RectHead, sFormat)
            Top += RectHead.Height
            Left = e.MarginBounds.Left
            RectHead = New RectangleF(Left, Top, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("Καλείστε να ελέγχετε με το Σχολείο για πιθανές αλλαγές που μπορεί να υπάρξουν στο πρόγραμμα εξετάσεων/επιτηρήσεων.", Font1, System.Drawing.Brushes.Black, RectHead, sFormat)

            ' Incrementing i makes it equal to LastRec, which ends the loop after one teacher.
            i += 1
        Loop

        ' Another page is requested while selected teachers remain (or, above, for the rest of a
        ' teacher's rows); once the last one is printed, printing ends.
        If i < lastSupervisor.Count Then
            e.HasMorePages = True
        End If

        Font0.Dispose()
        Font0HEAD.Dispose()
        Font0u.Dispose()
        Font1.Dispose()
        Font2.Dispose()

    End Sub

    ''' <summary>
    ''' Runs on both show and hide, but does work only when the tab becomes visible. It reloads the
    ''' teacher grid and resets the export choice to its first entry, with a wait cursor shown
    ''' meanwhile.
    ''' </summary>
    Private Sub TabPage13_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage13.VisibleChanged
        If TabPage13.Visible = True Then
            Me.Cursor = Cursors.WaitCursor
            LoaddgnTeacherSup(False)
            cbExportSups.SelectedIndex = 0
            Me.Cursor = Cursors.Default
        End If
    End Sub

End Class
