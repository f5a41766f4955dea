' Prints a one-page-per-subject sheet recording corrected exam papers returned by teachers, and
' builds a right-click "move to" menu on the exam timetable grid. The page handler reads the
' school settings and the subjects selected in dgvExetazomena, then draws one subject per call.
' For each teacher of that subject, it draws a block of per-class exam counts. The shared fields
' LastRec (subject index) and LastRec2 (teacher index) carry position between page calls, so they
' must be reset before each print run, as PrintExamTimeTable2 does for its own report.
' PrintExamTimeTable2 sets up an A4 PrintDocument with fixed margins and either prints it or opens
' a preview.
Imports Melvirel.MyModule
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO.File

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

#Region "ΤΥΠΩΣΗ ΜΕΤΑΚΟΜΙΣΗΣ Γ.Ε.Λ."


    ''' <summary>
    ''' Draws the page for the subject at index LastRec and sets HasMorePages while selected
    ''' subjects remain. For example, with three selected subjects the calls see LastRec 0, 1 and 2.
    ''' After the third page LastRec is 3, which is not greater than the array length, so printing
    ''' stops. Each call creates and disposes its own fonts and StringFormat.
    ''' </summary>
    Public Sub PrintReturned_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim X As Single = e.MarginBounds.Left
        ' LineHeight is the unit row height in page units, and every cell height is a multiple of
        ' it. RowHeight is only used as the font size in points.
        Dim LineHeight As Integer = 22
        Dim RowHeight As Integer = 10
        Dim myFont As String = "Arial"
        Dim BoldFontStyle As System.Drawing.FontStyle = System.Drawing.FontStyle.Bold
        Dim RegularFontStyle As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
        Dim UnderlinedFontStyle As System.Drawing.FontStyle = System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline

        Dim Y As Single = e.MarginBounds.Top()
        Dim DefaultRec As RectangleF
        Dim CellSpacing As Single = 0
        Dim RemainRowNo As Integer = 0
        Dim TitleBlockFont As New Font(myFont, RowHeight, BoldFontStyle)
        Dim TitleFont As New Font(myFont, RowHeight + 10, UnderlinedFontStyle)
        Dim ColTitleFont As New Font(myFont, RowHeight, UnderlinedFontStyle)
        Dim Col2FonT As New Font(myFont, RowHeight, BoldFontStyle)
        Dim SmallFont As New Font(myFont, RowHeight - 3, RegularFontStyle)
        Dim ColFont As New Font(myFont, RowHeight, RegularFontStyle)
        Dim ColBrush As Brush = Brushes.Black
        ' LineLimit stops a partly visible last line from being drawn inside a cell rectangle.
        Dim sf As StringFormat = New StringFormat(System.Drawing.StringFormatFlags.LineLimit)
        Try
        sf.LineAlignment = StringAlignment.Center
        ' Projects the settings rows into school name, year and type. Only the first row's name
        ' and year are printed.
        Dim ExistsData = From Settings In Settings_ Select New With {.SchoolName = Settings!SchoolName, .SchoolYear = Settings!SchoolYear, .SchoolType = Settings!SchoolType}
        Dim noOfSchoolAdmins As Integer = (From u In tblUsers_ Where u!userPrivilages = 3 Select u).Count
        ' With no settings row, only a message box is shown and nothing is printed. HasMorePages
        ' stays false, so the job ends after this page.
        If Not ExistsData.Count > 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." _
                   & vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information,
                   "Όνομα Σχολείου και Σχολική χρονιά")
        Else '-------------------------- PRINT ------------------------
            sf.Alignment = StringAlignment.Near
            ' The header line sits 30 units (LineHeight plus 8) above the top margin, inside the
            ' margin area. It is split into two half-width cells: the school name is left-aligned
            ' and the year is right-aligned.
            DefaultRec = New RectangleF(X, Y - LineHeight - 8, CSng(e.MarginBounds.Width / 2), LineHeight)
            e.Graphics.DrawString(ExistsData(0).SchoolName, SmallFont, Brushes.Black, DefaultRec, sf)

            X += DefaultRec.Width

            sf.Alignment = StringAlignment.Far
            DefaultRec = New RectangleF(X, Y - LineHeight - 8, CSng(e.MarginBounds.Width / 2), LineHeight)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & (ExistsData(0).SchoolYear), SmallFont, Brushes.Black, DefaultRec, sf)

            X = e.MarginBounds.Left()
            Y += DefaultRec.Height

            X = e.MarginBounds.Left()
            sf.Alignment = StringAlignment.Center
            DefaultRec = New RectangleF(X, Y, e.MarginBounds.Width, LineHeight)
            e.Graphics.DrawString("ΕΠΙΣΤΡΟΦΗ ΔΙΟΡΘΩΜΕΝΩΝ ΓΡΑΠΤΩΝ ΑΠΟ ΔΙΔΑΣΚΟΝΤΕΣ", ColTitleFont, Brushes.Black, DefaultRec, sf)

            X = X + DefaultRec.Width
            Y += DefaultRec.Height
            Y = Y + 5

            X = e.MarginBounds.Left()
            ' Without a selection, only the header and title are drawn before the Return. The
            ' Finally block still disposes the drawing objects.
            If Not IsNothing(dgvExetazomena.SelectedRows) AndAlso dgvExetazomena.SelectedRows.Count > 0 Then
                Dim subjects() As String = Nothing
                ' Collects the Μάθημα cell of every selected row, growing the array one slot at a
                ' time. Two selected rows with the same subject are both kept and so print as two
                ' pages.
                For Each R As DataGridViewRow In dgvExetazomena.SelectedRows
                    If IsNothing(subjects) Then
                        ReDim subjects(0)
                    Else
                        ReDim Preserve subjects(subjects.Length)
                    End If
                    subjects(subjects.Length - 1) = R.Cells("Μάθημα").Value
                Next
                ' Swap sort into ascending order using the string > operator. The list is rebuilt
                ' and re-sorted on every page call, so LastRec indexes the same order each time as
                ' long as the selection does not change.
                For i As Int32 = 0 To subjects.Length - 2
                    For j As Int32 = i To subjects.Length - 1
                        If subjects(i) > subjects(j) Then
                            Dim tempString As String = subjects(i)
                            subjects(i) = subjects(j)
                            subjects(j) = tempString
                        End If
                    Next
                Next
                ' The subject is taken before LastRec is advanced. The later HasMorePages test
                ' therefore compares against the index of the next page.
                Dim Subject As String = subjects(LastRec) : LastRec += 1
                X = e.MarginBounds.Left()
                sf.Alignment = StringAlignment.Near
                DefaultRec = New RectangleF(X, Y, e.MarginBounds.Width, LineHeight)
                e.Graphics.DrawString("ΜΑΘΗΜΑ: " & getFixedExamSubject(Subject), Col2FonT, Brushes.Black, DefaultRec, sf)
                X = X + DefaultRec.Width
                Y += DefaultRec.Height
                Y += 5
                ' The trimmed name is written back to the text box. A name made only of spaces is
                ' therefore treated as empty below.
                txtBDParalavi.Text = Trim(txtBDParalavi.Text)
                ' The signature strip is split into a 500-unit name cell and the rest of the
                ' margin width for the signature. Its height is 2*22+10 = 54. LineAlignment Far
                ' puts the text on the bottom edge of the box.
                Dim w2 As Int32 = 500
                Dim w3 As Int32 = e.MarginBounds.Width - w2
                X = e.MarginBounds.Left()
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Far
                DefaultRec = New RectangleF(X, Y, e.MarginBounds.Width, 2 * LineHeight + 10)
                e.Graphics.DrawRectangle(Pens.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                DefaultRec = New RectangleF(X, Y, w2, 2 * LineHeight + 10)
                ' An empty receiver name prints a dotted line to fill in by hand instead.
                If txtBDParalavi.Text = "" Then
                    e.Graphics.DrawString("Υπεύθυνος/η Β.Δ. Παραλαβής γραπτών: ................................................,",
                                      TitleBlockFont, Brushes.Black, DefaultRec, sf)
                Else
                    e.Graphics.DrawString("Υπεύθυνος/η Β.Δ. Παραλαβής γραπτών: " & txtBDParalavi.Text & ",",
                                      TitleBlockFont, Brushes.Black, DefaultRec, sf)
                End If
                X = X + DefaultRec.Width
                DefaultRec = New RectangleF(X, Y, w3, 2 * LineHeight + 10)
                e.Graphics.DrawString("Υπογραφή: ..............................", TitleBlockFont, Brushes.Black, DefaultRec, sf)
                sf.LineAlignment = StringAlignment.Near
                Y = Y + DefaultRec.Height
                Y = Y + 5
                ' Single quotes are doubled because the subject is spliced into SQL text literals.
                ' The same escaped value is reused in every query below.
                Dim SubjectSql As String = Strings.Replace(Subject, "'", "''")
                ' Distinct teachers of this subject from the timetable table named by
                ' TimeTable2Use, sorted by name. These decide the order and number of teacher
                ' blocks.
                Dim SQL As String = "SELECT DISTINCT TeacherName FROM " & TimeTable2Use & " WHERE Subject='" & SubjectSql & "' Order by TeacherName"
                Dim t As DataTable = RunSqlAccessR(SQL)
                Dim Teachers() As String = Nothing
                For Each r As DataRow In t.Rows
                    If IsNothing(Teachers) Then
                        ReDim Teachers(0)
                    Else
                        ReDim Preserve Teachers(Teachers.Length)
                    End If
                    Teachers(Teachers.Length - 1) = r!TeacherName
                Next
                ' Fixed column widths. The teacher column w3c takes what is left of the margin
                ' width. For example, a 719-unit margin width gives 719-50-70-60-200-130 = 209.
                Dim w1 As Int32 = 50
                Dim w2b As Int32 = 70
                Dim w2c As Int32 = 60
                Dim w3a As Int32 = 200
                Dim w3b As Int32 = 130
                Dim w3c As Int32 = e.MarginBounds.Width - w1 - w2b - w2c - w3a - w3b
                Dim teach_count As Int32 = t.Rows.Count
                X = e.MarginBounds.Left()
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                ' Header cells are drawn left to right in this order: teacher, class, class count,
                ' total, return date, signature. The body cells further down must follow the same
                ' order and widths to line up.
                DefaultRec = New RectangleF(X, Y, w3c, 2 * LineHeight)
                e.Graphics.FillRectangle(Brushes.LightGray, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                e.Graphics.DrawRectangle(Pens.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                e.Graphics.DrawString("Διδάσκων", TitleBlockFont, Brushes.Black, DefaultRec, sf)
                X = X + DefaultRec.Width

                DefaultRec = New RectangleF(X, Y, w1, 2 * LineHeight)
                e.Graphics.FillRectangle(Brushes.LightGray, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                e.Graphics.DrawRectangle(Pens.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                e.Graphics.DrawString("Τμήμα", TitleBlockFont, Brushes.Black, DefaultRec, sf)
                X = X + DefaultRec.Width

                DefaultRec = New RectangleF(X, Y, w2b, 2 * LineHeight)
                e.Graphics.FillRectangle(Brushes.LightGray, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                e.Graphics.DrawRectangle(Pens.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                e.Graphics.DrawString("Αρ. Μαθ. Τμήματος", TitleBlockFont, Brushes.Black, DefaultRec, sf)
                X = X + DefaultRec.Width

                DefaultRec = New RectangleF(X, Y, w2c, 2 * LineHeight)
                e.Graphics.FillRectangle(Brushes.LightGray, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                e.Graphics.DrawRectangle(Pens.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                e.Graphics.DrawString("Σύνολο Μαθ.", TitleBlockFont, Brushes.Black, DefaultRec, sf)
                X = X + DefaultRec.Width

                DefaultRec = New RectangleF(X, Y, w3b, 2 * LineHeight)
                e.Graphics.FillRectangle(Brushes.LightGray, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                e.Graphics.DrawRectangle(Pens.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                e.Graphics.DrawString("Ημερομηνία Επιστροφής", TitleBlockFont, Brushes.Black, DefaultRec, sf)
                X = X + DefaultRec.Width

                DefaultRec = New RectangleF(X, Y, w3a, 2 * LineHeight)
                e.Graphics.FillRectangle(Brushes.LightGray, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                e.Graphics.DrawRectangle(Pens.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                e.Graphics.DrawString("Υπογραφή", TitleBlockFont, Brushes.Black, DefaultRec, sf)
                X = X + DefaultRec.Width

                sf.Alignment = StringAlignment.Near
                Y = Y + DefaultRec.Height
                ' Runs once per teacher, using LastRec2 as the index. When the timetable has no
                ' teacher for the subject, Teachers stays Nothing and the loop runs once with an
                ' empty teacher, which selects the all-students queries.
                Do
                    Dim teacher As String = ""
                    If Not IsNothing(Teachers) Then
                        teacher = Teachers(LastRec2) : LastRec2 += 1
                    End If
                    Dim teacherSql As String = Strings.Replace(teacher, "'", "''")
                    Dim SQL2 As String 'Σύνολο μαθητών ανά Τμήμα που συμμετέχουν στις εξετάσεις 
                    Dim SQL3 As String
                    ' With no teacher, the exam-student and absent-student tables are each joined
                    ' to Students on AM and counted per class for this exam subject.
                    If teacher = "" Then
                        SQL2 = "SELECT DISTINCT Class, COUNT(tblExams_Students.AM) AS cnt FROM tblExams_Students JOIN Students ON tblExams_Students.AM=Students.AM" _
                            & " WHERE ExamsSubject='" & SubjectSql & "'" _
                            & " GROUP BY Class"
                        SQL3 = "SELECT DISTINCT Class, COUNT(tblExams_AbscentStudents.AM) AS cnt FROM tblExams_AbscentStudents JOIN Students ON tblExams_AbscentStudents.AM=Students.AM" _
                            & " WHERE ExamsSubject='" & SubjectSql & "'" _
                            & " GROUP BY Class"
                    Else
                        ' Per-teacher count. A student is linked to a teacher either when their
                        ' class matches the timetable TmSynd, or when one of their StudentChoices
                        ' does. Both links are limited to students entered for this exam subject.
                        ' UNION drops duplicate StudentID/TeacherName pairs, so a student matched
                        ' both ways is counted once. The result is filtered to this teacher and
                        ' grouped by class.
                        SQL2 = "SELECT Class, COUNT(Class) AS cnt" _
                  & vbCrLf & "FROM Students JOIN (" _
                  & vbCrLf & "SELECT StudentID, TeacherName FROM Students JOIN " & TimeTable2Use & " ON Class=TmSynd WHERE Subject='" & SubjectSql &
                      "' AND StudentID IN (SELECT StudentID FROM tblExams_Students JOIN Students ON tblExams_Students.AM=Students.AM WHERE ExamsSubject='" _
                      & SubjectSql & "')" _
                  & vbCrLf & "  UNION" _
                  & vbCrLf & "SELECT StudentID, TeacherName FROM StudentChoices JOIN " & TimeTable2Use & " ON Choice=TmSynd WHERE Subject='" & SubjectSql & "' AND " _
                      & " StudentID IN (SELECT StudentID FROM tblExams_Students JOIN Students ON tblExams_Students.AM=Students.AM" _
                      & " WHERE ExamsSubject='" & SubjectSql & "')) AS Set1" _
                  & vbCrLf & "ON Students.StudentID=Set1.StudentID" _
                  & vbCrLf & "WHERE TeacherName='" & teacherSql & "'" _
                  & vbCrLf & "GROUP BY Class"

                        SQL3 = "SELECT Class, COUNT(Class) AS cnt" _
                          & vbCrLf & "FROM Students JOIN (" _
                          & vbCrLf & "SELECT StudentID, TeacherName FROM Students JOIN " & TimeTable2Use & " ON Class=TmSynd WHERE Subject='" & SubjectSql &
                              "' AND StudentID IN (SELECT StudentID FROM tblExams_AbscentStudents JOIN Students ON tblExams_AbscentStudents.AM=Students.AM WHERE ExamsSubject='" _
                              & SubjectSql & "')" _
                          & vbCrLf & "  UNION" _
                          & vbCrLf & "SELECT StudentID, TeacherName FROM StudentChoices JOIN " & TimeTable2Use & " ON Choice=TmSynd WHERE Subject='" & SubjectSql & "' AND " _
                              & " StudentID IN (SELECT StudentID FROM tblExams_AbscentStudents JOIN Students ON tblExams_AbscentStudents.AM=Students.AM" _
                              & " WHERE ExamsSubject='" & SubjectSql & "')) AS Set1" _
                          & vbCrLf & "ON Students.StudentID=Set1.StudentID" _
                          & vbCrLf & "WHERE TeacherName='" & teacherSql & "'" _
                          & vbCrLf & "GROUP BY Class"
                    End If

                    Dim dt As DataTable = RunSqlAccessR(SQL2) 'ΠΑΡΟΝΤΕΣ ΜΑΘΗΤΕΣ (Κατανομή ανά Τμήμα που συμμετέχουν στην εξέταση)
                    Dim dt2 As DataTable = RunSqlAccessR(SQL3) ' ΑΠΟΝΤΕΣ ΜΑΘΗΤΕΣ (Κατανομή ανά Τμήμα που συμμετέχουν στην εξέταση)

                    ' A teacher with no matching class rows gets no block at all, and Y does not
                    ' move.
                    If dt.Rows.Count > 0 Then
                        teach_count = dt.Rows.Count
                        X = e.MarginBounds.Left()
                        sf.Alignment = StringAlignment.Near
                        ' Block height is one LineHeight per class, but never less than two. Three
                        ' classes give 66 units; one class gives 44.
                        DefaultRec = New RectangleF(X, Y, w3c, Math.Max(teach_count * LineHeight, 2 * LineHeight))
                        e.Graphics.DrawRectangle(Pens.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                        e.Graphics.DrawString(teacher, TitleBlockFont, Brushes.Black, DefaultRec, sf)
                        X = X + DefaultRec.Width
                        ' The block's top and the x position of the class column are saved. The
                        ' class rows move Y down, and the summary columns must start again from
                        ' the top.
                        Dim YY As Int32 = Y
                        Dim X0 As Int32 = X

                        Dim StudentNoSum As Integer = 0

                        '-------------------------------------------------------------------------
                        Dim b As Int32 = 0
                        ' Draws one class-name cell and one count cell per result row, adding each
                        ' count into StudentNoSum for the total column.
                        Do
                            Dim row1 As DataRow = Nothing
                            If dt.Rows.Count > 0 Then
                                row1 = dt.Rows(b) : b += 1
                            End If
                            Dim RowH As Int32 = LineHeight
                            ' A single class row is made two lines tall so it fills the 44-unit
                            ' minimum block height.
                            If dt.Rows.Count < 2 Then
                                RowH = 2 * LineHeight
                            End If
                            X = X0
                            Dim StudClass As String = ""
                            If Not IsNothing(row1) Then StudClass = row1!Class
                            Dim StudentNo As Integer = 0
                            If Not IsNothing(row1) Then StudentNo = row1!cnt
                            StudentNoSum += StudentNo
                            sf.Alignment = StringAlignment.Center
                            DefaultRec = New RectangleF(X, Y, w1, RowH)
                            e.Graphics.DrawRectangle(Pens.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                            e.Graphics.DrawString(StudClass, TitleBlockFont, Brushes.Black, DefaultRec, sf)
                            X = X + DefaultRec.Width

                            sf.Alignment = StringAlignment.Far
                            DefaultRec = New RectangleF(X, Y, w2b, RowH)
                            e.Graphics.DrawRectangle(Pens.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                            e.Graphics.DrawString(StudentNo, TitleBlockFont, Brushes.Black, DefaultRec, sf)
                            X = X + DefaultRec.Width
                            Y = Y + DefaultRec.Height
                        Loop While b < dt.Rows.Count
                        Dim AbscentStudentNo As Int32 = 0
                        If dt2.Rows.Count > 0 Then
                            b = 0
                            Do
                                Dim row1 As DataRow = Nothing
                                If dt.Rows.Count > 0 Then
                                    row1 = dt2.Rows(b) : b += 1
                                End If
                                Dim AbsStudentNo As Int32 = 0
                                If Not IsNothing(row1) Then AbsStudentNo = row1!cnt

                                AbscentStudentNo += AbsStudentNo
                            Loop While b < dt2.Rows.Count
                        End If
                        ' Returns to the block top so the total, return-date and signature cells
                        ' span the whole teacher block to the right of the class rows.
                        Y = YY
                        sf.Alignment = StringAlignment.Far
                        DefaultRec = New RectangleF(X, Y, w2c, Math.Max(teach_count * LineHeight, 2 * LineHeight))
                        e.Graphics.DrawRectangle(Pens.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                        e.Graphics.DrawString(StudentNoSum, TitleBlockFont, Brushes.Black, DefaultRec, sf)
                        X = X + DefaultRec.Width

                        sf.Alignment = StringAlignment.Near
                        DefaultRec = New RectangleF(X, Y, w3b, Math.Max(teach_count * LineHeight, 2 * LineHeight))
                        e.Graphics.DrawRectangle(Pens.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                        ' The return-date and signature cells are drawn empty, to be filled in by
                        ' hand.
                        e.Graphics.DrawString("", TitleBlockFont, Brushes.Black, DefaultRec, sf)
                        X = X + DefaultRec.Width

                        sf.Alignment = StringAlignment.Near
                        DefaultRec = New RectangleF(X, Y, w3a, Math.Max(teach_count * LineHeight, 2 * LineHeight))
                        e.Graphics.DrawRectangle(Pens.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                        e.Graphics.DrawString("", TitleBlockFont, Brushes.Black, DefaultRec, sf)
                        X = X + DefaultRec.Width

                        ' After the block, a 3-unit solid black bar across the full width
                        ' separates one teacher from the next.
                        Y = Y + DefaultRec.Height
                        X = e.MarginBounds.Left()
                        DefaultRec = New RectangleF(X, Y, e.MarginBounds.Width, 3)
                        e.Graphics.FillRectangle(Brushes.Black, DefaultRec.Left, DefaultRec.Top, DefaultRec.Width, DefaultRec.Height)
                        Y = Y + DefaultRec.Height
                    End If
                Loop While (Not IsNothing(Teachers)) AndAlso (Teachers.Length > LastRec2)
                ' The teacher index is reset so the next subject's page starts from its first
                ' teacher.
                LastRec2 = 0
                If subjects.Length > LastRec Then
                    e.HasMorePages() = True
                End If
            Else
                Return
            End If
        End If
        Finally
            TitleBlockFont.Dispose()
            TitleFont.Dispose()
            ColTitleFont.Dispose()
            Col2FonT.Dispose()
            SmallFont.Dispose()
            ColFont.Dispose()
            sf.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' On right-click only, builds the grid's context menu afresh for the cell under the pointer.
    ''' Clicks on row headers, column headers or outside the cells leave the menu empty.
    ''' </summary>
    Private Sub dgvExamTimeTable_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvExamTimeTable.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.Cursor = Cursors.WaitCursor
            ' Items are cleared on every right-click, so the menu never keeps entries from an
            ' earlier click.
            dgvExamTimeTableContextMenu.Items.Clear()
            Dim ht As DataGridView.HitTestInfo = dgvExamTimeTable.HitTest(e.X, e.Y)
            Dim colid As Integer = ht.ColumnIndex
            If ht.RowIndex <> -1 AndAlso ht.ColumnIndex <> -1 Then
                If ht.Type = DataGridViewHitTestType.Cell Then
                    ' CurrentCell is cleared and then set, so the clicked cell becomes current and
                    ' selected before the menu opens.
                    dgvExamTimeTable.CurrentCell = Nothing
                    dgvExamTimeTable.CurrentCell = dgvExamTimeTable(ht.ColumnIndex, ht.RowIndex)
                    dgvExamTimeTable.ContextMenuStrip = dgvExamTimeTableContextMenu
                    dgvExamTimeTableContextMenu.Items.Add("Μετακίνηση στις...")
                    ' Because the menu was just cleared, index 0 is the "Μετακίνηση στις..." entry
                    ' just added.
                    Dim it As ToolStripItem = dgvExamTimeTableContextMenu.Items(0)
                    Dim newItems() As ToolStripItem = Nothing
                    ReDim newItems(0)
                    ' The first sub-item is the picked exam date, formatted as abbreviated day
                    ' name and dd/MM/yy. Every sub-item uses
                    ' dgvExamTimeTableContextMenu_SubItemClicked, which receives the clicked
                    ' item's text.
                    newItems(newItems.Length - 1) = New ToolStripMenuItem(dtExamDate.Value.ToString("ddd dd/MM/yy"), Nothing, _
                                     AddressOf dgvExamTimeTableContextMenu_SubItemClicked)
                    ' Adds one sub-item per column whose HeaderText is not Nothing, after the
                    ' date, in column order.
                    For Each col As DataGridViewColumn In dgvExamTimeTable.Columns
                        If Not IsNothing(col.HeaderText) Then
                            If IsNothing(newItems) Then
                                ReDim newItems(0)
                            Else
                                ReDim Preserve newItems(newItems.Length)
                            End If
                            newItems(newItems.Length - 1) = New ToolStripMenuItem(col.HeaderText, Nothing, _
                                     AddressOf dgvExamTimeTableContextMenu_SubItemClicked)
                        End If
                    Next
                    If Not IsNothing(newItems) Then CType(it, ToolStripMenuItem).DropDownItems.AddRange(newItems)
                ElseIf ht.Type = DataGridViewHitTestType.RowHeader Then
                ElseIf ht.Type = DataGridViewHitTestType.ColumnHeader Then
                End If

            End If
            ' The wait cursor is restored only here, inside the right-click branch where it was
            ' set.
            Me.Cursor = Cursors.Default
        End If
    End Sub
    '##############################
    'Προεπισκόπηση εκτυπώσεων
    '##############################
    Public Sub PrintExamTimeTable2()
        ' Page and record counters are zeroed before the document is built, so the first render
        ' starts at page 1 and record 0.
        PageNo = 1
        LastRec = 0
        Dim Print As New PrintDocument

        AddHandler Print.PrintPage, New _
            PrintPageEventHandler(AddressOf PrintDocumentExamTimeTable_PrintPage2)
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler Print.BeginPrint, AddressOf ResetReportCounters
        Dim PrintDlg As New PrintDialog
        Dim DlgResult As DialogResult

        ' Uses the first paper size of kind A4 that the default printer reports. If it has none,
        ' the printer's default size is kept.
        For i As Int32 = 0 To Print.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If Print.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Drawing.Printing.PaperKind.A4 Then
                Print.DefaultPageSettings.PaperSize = Print.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        ' Margins are in hundredths of an inch: 0.54 in left and right, 0.5 in top and 0.4 in
        ' bottom. MarginBounds in the page handler is derived from these values.
        Print.DefaultPageSettings.Margins.Left = 54
        Print.DefaultPageSettings.Margins.Right = 54
        Print.DefaultPageSettings.Margins.Top = 50
        Print.DefaultPageSettings.Margins.Bottom = 40

        PrintDlg.Document = Print

        DlgResult = PrintDlg.ShowDialog

        ' OK sends the document straight to the printer. Any other result, such as Cancel, opens a
        ' preview of the same document instead of doing nothing.
        If (DlgResult = Windows.Forms.DialogResult.OK) Then
            Print.Print()
        Else
            Dim objPP As New PrintPreviewDialog() With {.Document = Print}
            objPP.ShowDialog()
        End If
    End Sub

#End Region

End Class
