' Prints one-page-per-two-teachers weekly timetables for the teachers ticked in a tree view. The
' tree is built either as a flat list of teachers or grouped under specialty nodes, depending on
' which radio button is chosen. The print button checks that at least one teacher leaf is ticked,
' then opens a print dialog, with a preview if the dialog is cancelled. The PrintPage handler
' draws two teachers per page using the NameIndx field. That field is reset before every rendering
' and counts the teachers drawn so far, so later pages resume after them. All timetable rows are
' read once per rendering into sqlResult_Teachers and filtered in memory for each teacher, period
' and day.
Imports System.Drawing.Printing

''' <summary>
''' Class for Printing TimeTable for each teacher
''' </summary>
''' <remarks></remarks>
Public Class frmPrintTeacherTimeTable
    ''' <summary>
    ''' Counts the teachers already drawn in the current rendering; PrintPage skips that many
    ''' selected names and decides page breaks from it, so it must be zero before the first page.
    ''' </summary>
    Dim NameIndx As Integer
    ''' <summary>
    ''' Holds every timetable row, loaded on the first page of a rendering and reused by the
    ''' following pages of the same rendering.
    ''' </summary>
    Dim sqlResult_Teachers As DataTable

    ''' <summary>
    ''' Nothing is loaded here; the tree is filled only when one of the two radio buttons below
    ''' becomes checked.
    ''' </summary>
    Private Sub frmPrintTeacherTimeTable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Loads treeview with teachers
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadTeachers()
        Me.Cursor = Cursors.WaitCursor
        Dim sSQL As String
        Dim sqlResult As DataTable
        Dim iReturnNumberOfRows As Integer = 0

        ' BeginUpdate/EndUpdate suspend repainting while the whole tree is rebuilt under a single
        ' root node, which GetCheckedChildNodes later excludes by its level.
        tvTeachers.BeginUpdate()
        tvTeachers.Nodes.Clear()
        tvTeachers.Nodes.Add("Όλοι οι καθηγητές")

        sSQL = "SELECT DISTINCT(TeacherName) FROM TimeTable ORDER BY TeacherName"
        sqlResult = RunSqlAccessR(sSQL, -10, 0)

        For Each row As DataRow In sqlResult.Rows
            tvTeachers.Nodes(0).Nodes.Add(row!TeacherName)
        Next

        tvTeachers.EndUpdate()
        ' The rebuilt tree has nothing ticked, so the selection count shown is reset to zero.
        lblNumberOfSelectedStudents.Text = 0
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Loads treeview with teachers, splitted by specialty
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadTeachersBySpecialty()
        ' Builds root, then one specialty node per group, then teacher leaves, so only leaves
        ' count as selected teachers.
        Me.Cursor = Cursors.WaitCursor
        Dim sSQL As String
        Dim sqlResult As DataTable
        Dim iReturnNumberOfRows As Integer = 0

        tvTeachers.BeginUpdate()
        tvTeachers.Nodes.Clear()
        tvTeachers.Nodes.Add("Όλοι οι καθηγητές")

        sSQL = "SELECT DISTINCT(TeacherName), userSpecialty FROM TimeTable JOIN Teachers on TeacherName = FullName LEFT JOIN tblUsers ON PMP=userPMP" & _
            " ORDER BY userSpecialty, TeacherName"
        sqlResult = RunSqlAccessR(sSQL, -10, 0)

        ' Each pass takes the specialty of the first remaining row, moves every row of that
        ' specialty under a new group node and deletes those rows, so the table shrinks until the
        ' loop ends; e.g. rows (null,A),(Math,B),(Math,C) give an unknown-specialty group with A,
        ' then a Math group with B and C.
        While sqlResult.Rows.Count > 0
            Dim TreeNodename As String
            If Not (IsDBNull(sqlResult.Rows(0)!userSpecialty)) Then
                TreeNodename = sqlResult.Rows(0)!userSpecialty
            Else
                TreeNodename = ""
            End If

            ' Null and empty specialties both fall into one unknown group, and the filter below
            ' matches both, so that group is created only once.
            If TreeNodename = "" Then
                TreeNodename = "Άγνωστη Ειδικότητα"
            End If

            tvTeachers.Nodes(0).Nodes.Add(TreeNodename)
            Dim sqlSearch As String
            If TreeNodename = "Άγνωστη Ειδικότητα" Then
                sqlSearch = "userSpecialty is Null OR userSpecialty=''"
            Else
                sqlSearch = "userSpecialty='" & TreeNodename & "'"
            End If

            Dim Result As DataRow() = sqlResult.Select(sqlSearch)
            For Each row As DataRow In Result
                ' The loop counter is the index of the group node just added under the root, so
                ' each teacher lands in its own group.
                tvTeachers.Nodes(0).Nodes(iReturnNumberOfRows).Nodes.Add(row!TeacherName)
                sqlResult.Rows.Remove(row)
            Next
            iReturnNumberOfRows += 1
        End While
        tvTeachers.EndUpdate()
        lblNumberOfSelectedStudents.Text = 0
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Recursively collects checked leaves below the root; specialty group nodes have children and
    ''' the root has level 0, so neither is ever returned as a teacher.
    ''' </summary>
    Private Function GetCheckedChildNodes(ByVal nodes As TreeNodeCollection) As TreeNode()
        Dim list As New List(Of TreeNode)()
        For Each node As TreeNode In nodes
            If node.Checked AndAlso node.Level > 0 AndAlso node.Nodes.Count = 0 Then list.Add(node)
            list.AddRange(GetCheckedChildNodes(node.Nodes))
        Next
        Return list.ToArray()
    End Function

    ''' <summary>
    ''' Maps the collected nodes to their texts, which are the teacher names used in the timetable
    ''' filters.
    ''' </summary>
    Private Function GetCheckedChildNodesNames(ByVal nodes As TreeNode()) As String()
        Dim list As New List(Of String)
        For Each node As TreeNode In nodes
            list.Add(node.Text)
        Next
        Return list.ToArray()
    End Function

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Me.Cursor = Cursors.WaitCursor

        ' Restarts page counting; the BeginPrint handler resets it again for each rendering.
        NameIndx = 0
        'Ελέγχουμε αν έχει επιλεγεί κάποιος καθηγητής για εκτύπωση προγράμματος
        Dim SelectedTeachersNames() As String = GetCheckedChildNodesNames(GetCheckedChildNodes(tvTeachers.Nodes))

        If SelectedTeachersNames.Length > 0 Then
            PrintTimeTable()
        Else
            MsgBox("Δεν υπάρχει επιλεγμένος καθηγητής. Παρακαλώ επιλέξτε καθηγητή/ές και δοκιμάστε ξανά.", MsgBoxStyle.Information, "Αδυναμία Εκτύπωσης")
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds a fresh PrintDocument each time, wiring the page handler and the per-rendering reset
    ''' before the dialog can start any printing.
    ''' </summary>
    Public Sub PrintTimeTable()
        Dim PD As New System.Drawing.Printing.PrintDocument
        AddHandler PD.PrintPage, AddressOf PrintDocument2_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again at
        ' the first selected teacher.
        AddHandler PD.BeginPrint, Sub(s, ev) NameIndx = 0

        'Εδώ συμβαίνει η ερώτηση "Θα εκτυπώσεις;" για να πατήσουμε OK.
        Dim PrintDialog1 As New PrintDialog
        Dim PrintDialogReturnvalue As DialogResult

        'Εδώ ζητάμε να μαζέψει όλα τα διαθέσιμα χαρτιά χρειάζεται για να μπορεί να εντοπίσει αργότερα αυτόματα το χαρτί Α4
        For iii = 0 To PD.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If PD.DefaultPageSettings.PrinterSettings.PaperSizes(iii).Kind = PaperKind.A4 Then
                'Αφού εντόπισε το χαρτί, το θέτει προτίμηση διότι οι ρυθμίσεις που αποθηκεύσαμε στα Windows είναι τελείως αδιάφορες.
                PD.DefaultPageSettings.PaperSize = PD.DefaultPageSettings.PrinterSettings.PaperSizes(iii)
                Exit For
            End If
        Next

        ' PrintDocument margins are in hundredths of an inch, so 50 gives half an inch on every
        ' side; MarginBounds in the page handler derives from these.
        PD.DefaultPageSettings.Margins.Left = 50
        PD.DefaultPageSettings.Margins.Right = 50
        PD.DefaultPageSettings.Margins.Top = 50
        PD.DefaultPageSettings.Margins.Bottom = 50

        PrintDialog1.Document = PD
        PrintDialogReturnvalue = PrintDialog1.ShowDialog
        If PrintDialogReturnvalue = Windows.Forms.DialogResult.OK Then

            'Και με ένα δεύτερο πέρασμα σιγουρευόμαστε να του επιβάλλουμε για το Α4 χαρτί.
            For iii = 0 To PD.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If PD.DefaultPageSettings.PrinterSettings.PaperSizes(iii).Kind = PaperKind.A4 Then
                    PD.DefaultPageSettings.PaperSize = PD.DefaultPageSettings.PrinterSettings.PaperSizes(iii)
                    Exit For
                End If
            Next

            'Η εντολή αυτή δίνει εντολή στον υπολογιστή να τυπώσει το Α4 έγγραφο στον εκτυπωτή.
            PD.Print()
        Else

            'Εάν πατήσεις CANCEL τότε και αποφάσισες πως δεν θέλεις να γίνει η εκτύπωση, τότε
            'σου ανοίγει παράθυρο PrintPreview να δεις πρώτα πώς πάνε τα πράματα.
            Dim PPD As New PrintPreviewDialog
            PPD.Document = PD
            PPD.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Runs once per page; the selected names are read again from the tree each time, and the loop
    ''' skips the first NameIndx of them.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim sSQL As String
        Dim SelectedTeachersNames() As String

        SelectedTeachersNames = GetCheckedChildNodesNames(GetCheckedChildNodes(tvTeachers.Nodes))

        ' Loads the full timetable only on the first page of a rendering; later pages rely on the
        ' stored table.
        If NameIndx = 0 Then
            sSQL = "SELECT TimeTableID, TeacherName, Day, Period, Subject, Room, TmSynd FROM TimeTable"
            sqlResult_Teachers = RunSqlAccessR(sSQL, -10, 0)
        End If

        'Δημιουργία εγγράφου προς εκτύπωση: Ιδιότητες εγγράφου και γραμματοσειρές
        Dim LeftMargin As Single = e.MarginBounds.Left
        Dim LoopCounter As Integer
        Dim sFontFamily As String = "Arial"
        Dim fsRegular As FontStyle = FontStyle.Regular
        Dim fsBold As FontStyle = FontStyle.Bold
        Dim fsBoldUnderlined As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim YpositionStart As Single = e.MarginBounds.Top
        Dim YPositionReset As Single = e.MarginBounds.Top
        Dim CellWidthFit As Integer
        Dim fntArial10 As New Font(sFontFamily, 10, fsRegular)
        Dim fntArial12 As New Font(sFontFamily, 12, fsRegular)
        Dim fntArial12Bold As New Font(sFontFamily, 12, fsBold)
        ' Or-ing bold with bold-plus-underline gives a bold underlined font.
        Dim fntArial14BoldAndUnderlined As New Font(sFontFamily, 14, fsBold Or fsBoldUnderlined)
        ' LineLimit shows only whole lines that fit the cell, and EllipsisWord trims overflowing
        ' text at a word boundary with an ellipsis.
        Dim drawFormat As New StringFormat(StringFormatFlags.LineLimit)
        drawFormat.Trimming = StringTrimming.EllipsisWord
        Dim RectangleCell As RectangleF
        Dim CellTextBrush = Brushes.Black

        LoopCounter = 0
        For Each TeacherName As String In SelectedTeachersNames
            ' A name is drawn only when it is at or beyond the resume position and has timetable
            ' rows; single quotes are doubled so the name is valid inside the DataTable filter
            ' string.
            If LoopCounter >= NameIndx And sqlResult_Teachers.Select("TeacherName= '" & Replace(TeacherName, "'", "''") & "'").Length > 0 Then
                'Εάν έχουμε αφήσει κενό πεδίο τότε ο υπολογιστής μας ενημερώνει να εισάγουμε σχολική χρονιά και όνομα Σχολείου
                Dim vValues = From Settings In Settings_ _
                            Select SchoolName = Settings("SchoolName"), _
                            SchoolYear = Settings("SchoolYear")
                Dim dtSchooleData As New DataTable
                dtSchooleData.Columns.Add("SchoolName", Type.GetType("System.String"))
                dtSchooleData.Columns.Add("SchoolYear", Type.GetType("System.String"))
                For Each mSchoolData In vValues
                    Dim rDTC As DataRow = dtSchooleData.NewRow
                    rDTC("SchoolName") = mSchoolData.SchoolName
                    rDTC("SchoolYear") = mSchoolData.SchoolYear
                    dtSchooleData.Rows.Add(rDTC)
                Next

                If dtSchooleData.Rows.Count = 0 Then
                    MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & _
                            "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
                    Exit Sub
                Else
                    'Καθορισμός θέσης σχολικού ονόματος και εμφάνισης
                    LeftMargin = e.MarginBounds.Left
                    drawFormat.Alignment = StringAlignment.Near
                    ' The header line is split into two half-width cells: school name aligned
                    ' left, school year aligned right.
                    RectangleCell = New RectangleF(LeftMargin, YpositionStart, CSng(e.MarginBounds.Width / 2), 22)
                    e.Graphics.DrawString(dtSchooleData.Rows(0)("SchoolName"), fntArial10, CellTextBrush, RectangleCell, drawFormat)
                    LeftMargin += RectangleCell.Width

                    'Καθορισμός θέσης σχολικής χρονιάς και εμφάνισης
                    drawFormat.Alignment = StringAlignment.Far
                    RectangleCell = New RectangleF(LeftMargin, YpositionStart, CSng(e.MarginBounds.Width / 2), 22)
                    e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dtSchooleData.Rows(0)("SchoolYear"), fntArial10, CellTextBrush, RectangleCell, drawFormat)
                    LeftMargin += RectangleCell.Width
                    ' Each block moves YpositionStart down by its height, and that position is
                    ' where the next block starts.
                    YpositionStart += RectangleCell.Height

                    'Καθορισμός θέσης τίτλου πίνακα και εμφάνισης
                    LeftMargin = e.MarginBounds.Left
                    drawFormat.Alignment = StringAlignment.Center
                    RectangleCell = New RectangleF(LeftMargin, YpositionStart, e.MarginBounds.Width, 22)
                    e.Graphics.DrawString("ΑΤΟΜΙΚΟ ΠΡΟΓΡΑΜΜΑ ΚΑΘΗΓΗΤΗ", fntArial14BoldAndUnderlined, CellTextBrush, RectangleCell, drawFormat)
                    LeftMargin += RectangleCell.Width
                    YpositionStart += RectangleCell.Height

                    'Πρώτη σειρά του πίνακα
                    YpositionStart += 10

                    'Στήλη 1α συγκεκριμένου πλάτους
                    LeftMargin = e.MarginBounds.Left
                    drawFormat.Alignment = StringAlignment.Near
                    RectangleCell = New RectangleF(LeftMargin, YpositionStart, 200, 22)

                    'Τελευταία στήλη έως το τέλος του δικαιου περιθωρίου του χαρτιού 
                    e.Graphics.DrawString("ΣΤΟΙΧΕΙΑ ΚΑΘΗΓΗΤΗ:", fntArial12, CellTextBrush, RectangleCell, drawFormat)
                    LeftMargin += RectangleCell.Width
                    Dim tblResultteacherName = sqlResult_Teachers.Select("TeacherName= '" & Replace(TeacherName, "'", "''") & "'")

                    drawFormat.Alignment = StringAlignment.Near
                    ' This cell spans from the end of the 200-wide label to the right margin, i.e.
                    ' margin width minus 200.
                    RectangleCell = New RectangleF(LeftMargin, YpositionStart, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, 22)
                    e.Graphics.DrawString(tblResultteacherName(0)("TeacherName"), fntArial12Bold, CellTextBrush, RectangleCell, drawFormat)
                    LeftMargin += RectangleCell.Width
                    YpositionStart += RectangleCell.Height

                    'Δεύτερη σειρά του πίνακα
                    YpositionStart += 10

                    'Στήλη 1α συγκεκριμένου πλάτους
                    LeftMargin = e.MarginBounds.Left
                    drawFormat.Alignment = StringAlignment.Near
                    ' The empty 20-wide corner cell sits above the column of period numbers.
                    RectangleCell = New RectangleF(LeftMargin, YpositionStart, 20, 22)
                    e.Graphics.DrawRectangle(Pens.Black, LeftMargin, YpositionStart, RectangleCell.Width, RectangleCell.Height)
                    LeftMargin += RectangleCell.Width

                    'Υπολογίζω το πλάτος τσαμπιού ημέρας
                    Dim ColumnWidthDivided = e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left
                    CellWidthFit = ColumnWidthDivided / 5
                    Dim DayList() As String = {"Δευτέρα", "Τρίτη", "Τετάρτη", "Πέμπτη", "Παρασκευή"}
                    For DayCounter = 0 To 4
                        drawFormat.Alignment = StringAlignment.Center
                        RectangleCell = New RectangleF(LeftMargin, YpositionStart, CellWidthFit, 22)
                        'Τυπώνει τις γωνίες του ορθογωνίου για τη θέση του πλέγματος
                        e.Graphics.DrawRectangle(Pens.Black, LeftMargin, YpositionStart, RectangleCell.Width, RectangleCell.Height)
                        e.Graphics.DrawString(DayList(DayCounter), fntArial12, CellTextBrush, RectangleCell, drawFormat)
                        LeftMargin += RectangleCell.Width
                    Next
                    ' RectangleCell still holds the last day cell, so this moves down by the
                    ' 22-unit header height.
                    YpositionStart += RectangleCell.Height
                    'Εάν η όγδοη ώρα του προγράμματος είναι κενή, αφαίρεσε την γραμμή της όγδοης ώρας.
                    Dim PaintExtralines As Boolean = True

                    'Ορισμός κατακόρυφης στοίχησης στο κέντρο
                    drawFormat.LineAlignment = StringAlignment.Center

                    ' Periods 1 to 7 are drawn for every teacher; the flag is cleared only at
                    ' period 8, when the teacher has no period-8 row, and then the eighth row is
                    ' skipped.
                    For PeriodCounter = 1 To 8
                        If PeriodCounter = 8 Then
                            Dim iTimeTable = sqlResult_Teachers.Select("Period = " & CStr(PeriodCounter) & " AND TeacherName = " & "'" & Replace(TeacherName, "'", "''") & "'")
                            If iTimeTable.Length = 0 Then
                                PaintExtralines = False
                            End If
                        End If
                        If PaintExtralines Then
                            'Στήλη 1α συγκεκριμένου πλάτους
                            Dim RowHeightFit As Integer = 48
                            LeftMargin = e.MarginBounds.Left
                            drawFormat.Alignment = StringAlignment.Near
                            RectangleCell = New RectangleF(LeftMargin, YpositionStart, 20, RowHeightFit)
                            e.Graphics.DrawRectangle(Pens.Black, LeftMargin, YpositionStart, RectangleCell.Width, RectangleCell.Height)
                            e.Graphics.DrawString(PeriodCounter, fntArial10, CellTextBrush, RectangleCell, drawFormat)
                            LeftMargin += RectangleCell.Width
                            ' The teacher is known to have rows from the check above, so this
                            ' copied table is never built from an empty result.
                            Dim Table1 As DataTable = sqlResult_Teachers.Select("TeacherName = '" & Replace(TeacherName, "'", "''") & "'").CopyToDataTable

                            'Τυπώνουμε την ώρα διδασκαλίας
                            Dim iTimeTable As DataRow()
                            For j = 0 To 4
                                drawFormat.Alignment = StringAlignment.Center
                                RectangleCell = New RectangleF(LeftMargin, YpositionStart, CellWidthFit, RowHeightFit)
                                ' Only the first row that matches the day, period and teacher is
                                ' shown in a slot; empty slots get just the cell border.
                                iTimeTable = Table1.Select("Day='" & DayList(j) & "' AND Period = " & CStr(PeriodCounter) & "" & " AND TeacherName = " & "'" & Replace(TeacherName, "'", "''") & "'")
                                'Τυπώνει τις γωνίες του ορθογωνίου για τη θέση του πλέγματος
                                e.Graphics.DrawRectangle(Pens.Black, LeftMargin, YpositionStart, RectangleCell.Width, RectangleCell.Height)

                                'Πως θα κατανεμηθεί το ορθογώνιο πλήθος κουτιών μέσα στο κύριο ορθογώνιο.
                                Dim CellRectComboClass, CellRectComboSubject, CellRectComboClrrom As RectangleF

                                'διαμόρφωση του πρώτου ορθογωνίου για το τμήμα (τμήμα)
                                CellRectComboClass = New RectangleF(LeftMargin, YpositionStart, CellWidthFit, RowHeightFit / 3)
                                ' YPositionReset walks down inside the current cell through the
                                ' three bands, while YpositionStart stays at the row top until the
                                ' whole row is drawn.
                                YPositionReset = YpositionStart

                                'Εμφάνιση του Τμήματος (τμήμα)
                                If iTimeTable.Length > 0 Then e.Graphics.DrawString(iTimeTable(0)("TmSynd"), fntArial10, CellTextBrush, CellRectComboClass, drawFormat)
                                YPositionReset += CellRectComboClass.Height

                                'διαμόρφωση του δεύτερου ορθογωνίου για το ΜΑΘΗΜΑ (περιεχόμενο)
                                CellRectComboSubject = New RectangleF(LeftMargin, YPositionReset, CellWidthFit, RowHeightFit / 3)

                                'Εμφάνιση του Ωρολογίου Προγράμματος του Διδακτικού Προσωπικού (Μάθημα) 
                                If iTimeTable.Length > 0 Then e.Graphics.DrawString(iTimeTable(0)("Subject"), fntArial10, CellTextBrush, CellRectComboSubject, drawFormat)
                                YPositionReset += CellRectComboSubject.Height

                                'διαμόρφωση του τρίτου ορθογωνίου για την αίθουσα (περιεχόμενο)
                                CellRectComboClrrom = New RectangleF(LeftMargin, YPositionReset, CellWidthFit, RowHeightFit / 3)

                                'Εμφάνιση της Αίθουσας του μαθήματος
                                If iTimeTable.Length > 0 Then e.Graphics.DrawString(iTimeTable(0)("Room"), fntArial10, CellTextBrush, CellRectComboClrrom, drawFormat)
                                LeftMargin += RectangleCell.Width
                            Next
                            ' Advances by one row height, 48, after all five day cells of the
                            ' period.
                            YpositionStart += RectangleCell.Height
                        End If
                    Next

                    'Ημερομηνία εκτύπωσης κάτω από τον πίνακα
                    LeftMargin = e.MarginBounds.Left
                    drawFormat.Alignment = StringAlignment.Near
                    RectangleCell = New RectangleF(LeftMargin, YpositionStart, e.MarginBounds.Width, 20)
                    ' The date follows the current culture's day and month names.
                    e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & GetDateTimeFromSQLServer().ToString("dddd, dd MMMM yyyy"), fntArial10, CellTextBrush, RectangleCell, drawFormat)
                    LeftMargin += RectangleCell.Width
                End If

                ' Leaves a 50-unit gap so a second teacher drawn on the same page starts below the
                ' first.
                YpositionStart += 50

                NameIndx += 1
                ' Breaks the page after every second drawn teacher unless that teacher was the
                ' last one; e.g. with 5 selected, pages hold teachers 1–2, 3–4 and 5, and with 4
                ' selected no empty fifth page is requested.
                If NameIndx Mod 2 = 0 And SelectedTeachersNames.Length <> NameIndx Then
                    e.HasMorePages = True
                    Exit Sub
                End If
            End If
            ' Counts every selected name, drawn or not, so it can be compared with the resume
            ' position.
            LoopCounter += 1
        Next
    End Sub

    ''' <summary>
    ''' Setting a child's Checked raises this event again for that child, so a tick on the root or a
    ''' group cascades down to every teacher leaf.
    ''' </summary>
    Private Sub tvTeachers_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvTeachers.AfterCheck
        Me.Cursor = Cursors.WaitCursor
        If (e.Node.Nodes.Count > 0) Then
            For Each tn As TreeNode In e.Node.Nodes
                tn.Checked = e.Node.Checked
            Next
        End If

        ' The label shows the number of ticked teacher leaves only; group and root nodes are not
        ' counted.
        Dim SelectedTeachersNames() As String = GetCheckedChildNodesNames(GetCheckedChildNodes(tvTeachers.Nodes))
        lblNumberOfSelectedStudents.Text = SelectedTeachersNames.Length
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub rbName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbName.CheckedChanged
        ' CheckedChanged also fires for the button being cleared, so the tree is rebuilt only for
        ' the newly checked one.
        If rbName.Checked Then
            LoadTeachers()
        End If
    End Sub

    Private Sub rbSpecialty_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSpecialty.CheckedChanged
        If rbSpecialty.Checked Then
            LoadTeachersBySpecialty()
        End If
    End Sub

End Class
