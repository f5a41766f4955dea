' Lets the user pick students from a tree and prints a weekly timetable for each of them, with up
' to two students on a page. The three loaders fill tvStudents in different layouts, and every
' student node's text begins with the AM followed by a space, which GetCheckedChildNodesAMs relies
' on. cmdPrint_Click checks that something is selected, PrintTimeTable sets up an A4
' PrintDocument, and PrintDocument2_PrintPage draws each page from the checked tree nodes. Across
' PrintPage calls the form keeps two pieces of state: AmIndx counts the students drawn so far, and
' sqlResult_Students holds the latest query result. On load the form may also show the
' special-needs button on frmMain.
Imports System.Drawing.Printing

Public Class frmPrintStudentTimeTable

    ''' <summary>
    ''' Number of students already drawn in the current print job. PrintPage compares its running
    ''' counter against this value to skip the students drawn on earlier pages. cmdPrint_Click and
    ''' the BeginPrint handler reset it to 0.
    ''' </summary>
    Dim AmIndx As Integer
    ''' <summary>
    ''' Result of the most recent timetable query. PrintDocument2_PrintPage overwrites it for each
    ''' checked entry. The _old handler fills it once, when AmIndx is 0, and reuses it on later
    ''' pages.
    ''' </summary>
    Dim sqlResult_Students As DataTable

    ''' <summary>
    ''' Reads TeacherName's approved extra duties and shows frmMain.btnSpecialNeeds if any of their
    ''' distinct dtType values is 17. Nothing here hides the button again.
    ''' </summary>
    Private Sub frmPrintStudentTimeTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Single quotes in the name are doubled so the value stays inside the SQL string literal.
        ' For example, ab'c becomes ab''c.
        Dim sqlStr As String = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';"
        Dim dt As DataTable = RunSqlAccessR(sqlStr, -10, 0)
        Dim groupStudents = dt.AsEnumerable.Select(Function(dt1) dt1("dtType")).Distinct
        ' The For Each converts each distinct value to Integer. One match is enough, and later
        ' matches only set the same property again.
        For Each i As Integer In groupStudents
            If i = 17 Then
                frmMain.btnSpecialNeeds.Visible = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds the same class-grouped tree as LoadStudents but without the AM length filter, so
    ''' students with longer AMs are listed as well.
    ''' </summary>
    Private Sub LoadStudents_old()

        Me.Cursor = Cursors.WaitCursor

        Dim sqlStr As String = "SELECT " _
                                & "StudentID, " _
                                & "AM, LastName, " _
                                & "FirstName, " _
                                & "Class " _
                                & "FROM Students WHERE Class<>'' " _
                                & "ORDER BY Class, LastName, FirstName, AM"
        Dim sqlStudents As DataTable
        Dim i As Integer = 0

        tvStudents.BeginUpdate()
        tvStudents.Nodes.Clear()
        tvStudents.Nodes.Add("Όλοι οι μαθητές")
        sqlStudents = RunSqlAccessR(sqlStr, -10, 0)
        While sqlStudents.Rows.Count > 0
            Dim cls As String = sqlStudents.Rows(0).Item("Class")
            tvStudents.Nodes(0).Nodes.Add(cls)
            Dim clsExpression = "Class='" & cls & "'"
            Dim rows As DataRow() = sqlStudents.Select(clsExpression)
            For Each row As DataRow In rows
                tvStudents.Nodes(0).Nodes(i).Nodes.Add(row.Item("AM") & " " & row.Item("LastName") & " " & row.Item("FirstName"))
                sqlStudents.Rows.Remove(row)
            Next
            i += 1
        End While
        tvStudents.EndUpdate()
        lblNumberOfSelectedStudents.Text = 0
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds a root → class → student tree. It consumes the class-ordered table one class at a
    ''' time: it takes the class of the first remaining row, adds a class node, selects every row of
    ''' that class, adds one student node per row and removes those rows. It repeats until the table
    ''' is empty.
    ''' </summary>
    Private Sub LoadStudents()

        Me.Cursor = Cursors.WaitCursor

        Dim sqlStr As String = "SELECT " _
                                & "StudentID, " _
                                & "AM, LastName, " _
                                & "FirstName, " _
                                & "Class " _
                                & "FROM Students WHERE Class<>'' " _
                                & "AND LEN(AM)<=" & AM_Length & " " _
                                & "ORDER BY Class, LastName, FirstName, AM"
        Dim sqlStudents As DataTable
        ' i is the index of the class node just added under the root, which equals the number of
        ' classes finished so far. Example: for rows of classes A1, A1, B2, the first pass adds A1
        ' at index 0 with two students, and the second pass adds B2 at index 1.
        Dim i As Integer = 0

        ' BeginUpdate and EndUpdate hold back repainting while the nodes are added one by one.
        tvStudents.BeginUpdate()
        tvStudents.Nodes.Clear()
        ' A single root node lets one check mark select every student, through the cascade in
        ' tvStudents_AfterCheck.
        tvStudents.Nodes.Add("Όλοι οι μαθητές")

        sqlStudents = RunSqlAccessR(sqlStr, -10, 0)
        While sqlStudents.Rows.Count > 0

            Dim cls As String = sqlStudents.Rows(0).Item("Class")

            tvStudents.Nodes(0).Nodes.Add(cls)

            ' This is a DataTable filter expression. It is evaluated against the local table, not
            ' sent to the database.
            Dim clsExpression = "Class='" & cls & "'"
            Dim rows As DataRow() = sqlStudents.Select(clsExpression)

            ' Rows are removed through the array returned by Select, not while enumerating
            ' sqlStudents.Rows, so the removal does not disturb this loop. The emptying table is
            ' what ends the While loop.
            For Each row As DataRow In rows
                ' The node text must start with the AM followed by a space, because
                ' GetCheckedChildNodesAMs cuts the AM out of that prefix.
                tvStudents.Nodes(0).Nodes(i).Nodes.Add(row.Item("AM") & " " & row.Item("LastName") & " " & row.Item("FirstName"))
                sqlStudents.Rows.Remove(row)
            Next

            i += 1
        End While
        tvStudents.EndUpdate()
        ' Nodes.Clear drops every check mark, so the selected count goes back to 0.
        lblNumberOfSelectedStudents.Text = 0
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Lists, under a separate root node, the students who have a second, longer AM. It uses the
    ''' same class-grouping loop as LoadStudents.
    ''' </summary>
    Private Sub LoadStudentsSpecialNeeds()

        Me.Cursor = Cursors.WaitCursor

        ' Set01 takes every student whose AM is longer than AM_Length and derives AM_Small, the
        ' numeric value of its last AM_Length characters. The join matches that to the student
        ' whose AM equals it. The grouping then leaves one row per matched student, with the
        ' smallest long AM and the name and class of the matched record. For example, with an
        ' AM_Length of 4, the AM 900001234 gives AM_Small 1234 and lines up with student 1234.
        Dim sqlStr As String = "SELECT MIN(Set01.AM) AS AM, Students.LastName, Students.FirstName, Students.Class FROM Students
JOIN
(SELECT StudentID, AM, LastName, FirstName, Class, CAST(RIGHT(AM," & AM_Length & ") AS bigint) AS AM_Small FROM Students " _
                                & "WHERE Class<>'' " _
                                & "AND LEN(AM)>" & AM_Length & ") AS Set01 ON Students.AM=Set01.AM_Small
GROUP BY CAST(RIGHT(Set01.AM," & AM_Length & ") AS bigint), Students.LastName, Students.FirstName, Students.Class " _
                                & " ORDER BY Class, LastName, FirstName, AM"
        Dim sqlStudents As DataTable
        Dim i As Integer = 0

        tvStudents.BeginUpdate()
        tvStudents.Nodes.Clear()
        tvStudents.Nodes.Add("Ειδική Αγωγή")

        sqlStudents = RunSqlAccessR(sqlStr, -10, 0)
        While sqlStudents.Rows.Count > 0
            Dim cls As String = sqlStudents.Rows(0).Item("Class")

            tvStudents.Nodes(0).Nodes.Add(cls)

            Dim clsExpression = "Class='" & cls & "'"
            Dim rows As DataRow() = sqlStudents.Select(clsExpression)

            For Each row As DataRow In rows
                ' Here the node text starts with the long AM, so PrintDocument2_PrintPage later
                ' takes its branch for AMs longer than AM_Length.
                tvStudents.Nodes(0).Nodes(i).Nodes.Add(row.Item("AM") & " " & row.Item("LastName") & " " & row.Item("FirstName"))
                sqlStudents.Rows.Remove(row)
            Next

            i += 1
        End While
        tvStudents.EndUpdate()
        lblNumberOfSelectedStudents.Text = 0
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds a flat list under the root, ordered by surname, with the class in parentheses. These
    ''' student nodes sit at level 1 with no children, so GetCheckedChildNodes picks them up just
    ''' like the level-2 nodes of the class layouts.
    ''' </summary>
    Private Sub LoadStudentsByName()

        Me.Cursor = Cursors.WaitCursor

        Dim sqlStr As String = "SELECT " _
                                & "StudentID, " _
                                & "AM, LastName, " _
                                & "FirstName, " _
                                & "Class " _
                                & "FROM Students WHERE Class<>'' " _
                                & "AND LEN(AM)<=" & AM_Length & " " _
                                & "ORDER BY LastName, FirstName, AM"
        Dim sqlStudents As DataTable
        Dim i As Integer = 0

        tvStudents.BeginUpdate()
        tvStudents.Nodes.Clear()
        tvStudents.Nodes.Add("Όλοι οι μαθητές")
        sqlStudents = RunSqlAccessR(sqlStr, -10, 0)

        For Each row As DataRow In sqlStudents.Rows
            tvStudents.Nodes(0).Nodes.Add(row.Item("AM") & " " & row.Item("LastName") & " " & row.Item("FirstName") & " (" & row.Item("Class") & ")")
        Next

        tvStudents.EndUpdate()
        lblNumberOfSelectedStudents.Text = 0
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Walks the tree depth-first and collects checked nodes that have no children and are not at
    ''' level 0. Class nodes are left out because each one is created with at least one student. The
    ''' root is left out even when it is the only node. The result follows tree order, which becomes
    ''' the print order.
    ''' </summary>
    Private Function GetCheckedChildNodes(ByVal nodes As TreeNodeCollection) As TreeNode()

        Dim list As List(Of TreeNode) = New List(Of TreeNode) ' Setup a list that will contain the nodes

        For Each node As TreeNode In nodes
            If node.Checked AndAlso node.Level > 0 AndAlso node.Nodes.Count = 0 Then
                list.Add(node)
            End If
            ' Recursion visits every node, checked or not, because a student can be checked while
            ' its class node is not.
            list.AddRange(GetCheckedChildNodes(node.Nodes))
        Next

        Return list.ToArray

    End Function

    ''' <summary>
    ''' Takes each node's text up to and including the first space. For "1234 Surname Name", InStr
    ''' returns 5, so Left gives "1234 " with the trailing space, which the callers trim or strip.
    ''' Text without a space makes InStr return 0 and yields an empty string.
    ''' </summary>
    Private Function GetCheckedChildNodesAMs(ByVal nodes As TreeNode()) As String()

        Dim list As List(Of String) = New List(Of String) ' Setup a list that will contain the nodes

        For Each node As TreeNode In nodes
            Dim AM As String = Strings.Left(node.Text, InStr(node.Text, " "))
            list.Add(AM)
        Next

        Return list.ToArray

    End Function

    ''' <summary>
    ''' The checked list is built here only to test that at least one student is selected. PrintPage
    ''' rebuilds the list from the tree on every page.
    ''' </summary>
    Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click

        Me.Cursor = Cursors.WaitCursor

        ' Each print starts counting drawn students from zero.
        AmIndx = 0
        Dim checkedNodes As String() = GetCheckedChildNodesAMs(GetCheckedChildNodes(tvStudents.Nodes))
        If Not checkedNodes.Length > 0 Then
            MsgBox("Δεν υπάρχει επιλεγμένος μαθητής. Παρακαλώ επιλέξτε μαθητή/ές και δοκιμάστε ξανά.", MsgBoxStyle.Information, "Αδυναμία Εκτύπωσης")
        Else
            PrintTimeTable()
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Creates a new PrintDocument for every run and attaches the page handler. It asks for A4
    ''' paper and half-inch margins, then either prints or previews depending on the dialog result.
    ''' </summary>
    Sub PrintTimeTable()

        Dim prtdoc As New PrintDocument()
        AddHandler prtdoc.PrintPage, AddressOf PrintDocument2_PrintPage
        ' BeginPrint fires at the start of every rendering pass, including the pass a preview runs
        ' and a print started from the preview. Resetting AmIndx there matters: otherwise a second
        ' pass would find every student already counted and draw nothing.
        AddHandler prtdoc.BeginPrint, Sub(s, ev) AmIndx = 0

        Dim PrintDlg As New PrintDialog
        ' Picks the first A4 entry in the printer's paper list. If the printer reports no A4 size,
        ' its default paper is kept.
        For i As Integer = 0 To prtdoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If prtdoc.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                prtdoc.DefaultPageSettings.PaperSize = prtdoc.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch, so 50 gives half an inch per side. On A4 (827 ×
        ' 1169), MarginBounds then becomes 727 wide and 1069 tall.
        prtdoc.DefaultPageSettings.Margins.Left = 50
        prtdoc.DefaultPageSettings.Margins.Right = 50
        prtdoc.DefaultPageSettings.Margins.Top = 50
        prtdoc.DefaultPageSettings.Margins.Bottom = 50

        PrintDlg.Document = prtdoc

        Dim result As DialogResult = PrintDlg.ShowDialog()
        If result = DialogResult.OK Then
            ' The dialog may switch to another printer with a different paper list, so A4 is
            ' looked up again before printing.
            For i As Integer = 0 To prtdoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If prtdoc.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                    prtdoc.DefaultPageSettings.PaperSize = prtdoc.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                    Exit For
                End If
            Next
            prtdoc.Print()
        Else
            ' Any result other than OK, such as Cancel, opens a preview of the same document
            ' instead of printing.
            Dim prtPreview As New PrintPreviewDialog

            prtPreview.Document = prtdoc
            prtPreview.ShowDialog()
            prtPreview.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Page handler that runs one combined query for all checked AMs on the first page and keeps
    ''' the result in sqlResult_Students for the pages after.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage_old(sender As Object, e As Drawing.Printing.PrintPageEventArgs)

        Dim sqlDs As DataTable
        Dim checkedNodes As String() = GetCheckedChildNodesAMs(GetCheckedChildNodes(tvStudents.Nodes))
        Dim len As Integer = AM_Length

        ' The pad width counts the trailing space left by GetCheckedChildNodesAMs. With an
        ' AM_Length of 4, "12 " becomes "0012 ", and after the next loop strips the space it is
        ' "0012".
        For r As Integer = 0 To checkedNodes.Length - 1

            checkedNodes(r) = checkedNodes(r).PadLeft(len + 1, "0")

        Next

        For r As Integer = 0 To checkedNodes.Length - 1

            checkedNodes(r) = checkedNodes(r).Replace(" ", "").Replace("'", "''")

        Next

        ' Quotes each AM and joins them with commas for the IN lists. For example, "0012" and
        ' "1234" give '0012','1234'.
        Dim finalStr As String = "'" & String.Join("','", checkedNodes) & "'"

        If AmIndx = 0 Then 'Only at the beggining

            Dim sqlQuery_Students As String = "SELECT DISTINCT Students.StudentID, AM, LastName, FirstName, Guardian, Class, TeacherName, Day, Period, Subject, Room, TmSynd FROM Students JOIN TimeTable ON Class=TmSynd WHERE RIGHT(AM," & AM_Length & ") IN (" & String.Join(",", checkedNodes) & " ) AND LEN(AM)>" & AM_Length & " " _
                & "UNION SELECT DISTINCT Students.StudentID, AM, LastName, FirstName, Guardian, Class, TeacherName, Day, Period, Subject, Room, TmSynd FROM Students JOIN StudentChoices ON Students.studentID=StudentChoices.studentID JOIN (SELECT  TimeTableID, TeacherName, Day, Period, Subject, Room, TmSynd FROM TimeTable WHERE TmSynd IN (SELECT DISTINCT(Choice) FROM Students JOIN StudentChoices ON Students.studentID=StudentChoices.studentID WHERE " _
                & "AM IN (" & String.Join(",", checkedNodes) & ") UNION " _
                & "SELECT DISTINCT(Class) AS Choice FROM Students WHERE AM IN (" & String.Join(",", checkedNodes) & "))) a " _
                & "ON Choice=TmSynd OR Class=TmSynd WHERE AM IN (" & String.Join(",", checkedNodes) & ") ORDER BY StudentID, Day, Period"

            sqlQuery_Students = "SELECT DISTINCT Students.StudentID, AM, LastName, FirstName, Guardian, Class, TeacherName, Day, Period, Subject, Room, TmSynd FROM Students JOIN TimeTable ON Class=TmSynd WHERE RIGHT(AM," & AM_Length & ") IN (" & finalStr & " ) OR AM IN (" & finalStr & " ) UNION SELECT DISTINCT Students.StudentID, AM, LastName, FirstName, Guardian, Class, TeacherName, Day, Period, Subject, Room, TmSynd FROM Students JOIN StudentChoices ON Students.studentID=StudentChoices.studentID JOIN (SELECT  TimeTableID, TeacherName, Day, Period, Subject, Room, TmSynd FROM TimeTable WHERE TmSynd IN (SELECT DISTINCT(Choice) FROM Students JOIN StudentChoices ON Students.studentID=StudentChoices.studentID WHERE " _
                & "AM IN (" & finalStr & ") UNION " _
                & "SELECT DISTINCT(Class) AS Choice FROM Students WHERE AM IN (" & finalStr & "))) a" _
                & " ON Choice=TmSynd OR Class=TmSynd WHERE AM IN (" & finalStr & ") ORDER BY StudentID, Day, Period"

            sqlResult_Students = RunSqlAccessR(sqlQuery_Students, -10, 480)
        End If

        Dim MarginLeft As Single = e.MarginBounds.Left
        Dim FontName As String = "Arial"
        Dim FontStyleRegular As FontStyle = FontStyle.Regular
        Dim FontStyleBold As FontStyle = FontStyle.Bold
        Dim FontStyleUnderlinedBold As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim MyPenTop As Single = e.MarginBounds.Top
        Dim MyPenTop2 As Single = e.MarginBounds.Top
        Dim rect, rect1 As RectangleF
        Dim FontNormal As New Font(FontName, 10, FontStyleRegular)
        Dim Font12 As New Font(FontName, 12, FontStyleRegular)
        Dim fontBold As New Font(FontName, 12, FontStyleBold)
        Dim FontBoldUnderlined As New Font(FontName, 14, FontStyleBold Or FontStyleUnderlinedBold)
        Dim strfmt As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
        strfmt.Trimming = StringTrimming.EllipsisWord
        Dim brush As Brush = Brushes.Black
        Dim counter As Integer = 0

        For Each strCheckedNode As String In checkedNodes

            ' Leading zeros are removed again so the DataTable filter compares against the numeric
            ' AM.
            strCheckedNode = strCheckedNode.TrimStart("0")

            ' Here counter counts every checked entry, whether or not the query returned rows for
            ' it.
            If counter >= AmIndx And sqlResult_Students.Select("AM=" & strCheckedNode).Length > 0 Then

                Dim groupSchoolNameAndYear = Settings_.AsEnumerable.Select(Function(Settings) New With {Key .SchoolName = Settings("SchoolName"), Key .SchoolYear = Settings("SchoolYear")})
                sqlDs = New DataTable
                sqlDs.Columns.Add("SchoolName", Type.GetType("System.String"))
                sqlDs.Columns.Add("SchoolYear", Type.GetType("System.String"))

                For Each i In groupSchoolNameAndYear
                    Dim dr As DataRow = sqlDs.NewRow
                    dr("SchoolName") = i.SchoolName
                    dr("SchoolYear") = i.SchoolYear
                    sqlDs.Rows.Add(dr)
                Next

                If sqlDs.Rows.Count = 0 Then
                    MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
                    Exit Sub
                End If
                MarginLeft = e.MarginBounds.Left
                strfmt.Alignment = StringAlignment.Near
                rect = New RectangleF(MarginLeft, MyPenTop, e.MarginBounds.Width / 2, 22) '0 For strings
                e.Graphics.DrawString(sqlDs.Rows(0).Item("SchoolName"), FontNormal, brush, rect, strfmt)
                MarginLeft = MarginLeft + rect.Width
                strfmt.Alignment = StringAlignment.Far
                rect = New RectangleF(MarginLeft, MyPenTop, e.MarginBounds.Width / 2, 22) '0 For strings
                e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & sqlDs.Rows(0).Item("SchoolYear"), FontNormal, brush, rect, strfmt)
                MarginLeft = MarginLeft + rect.Width
                MyPenTop = MyPenTop + rect.Height

                MarginLeft = e.MarginBounds.Left
                strfmt.Alignment = StringAlignment.Center
                rect = New RectangleF(MarginLeft, MyPenTop, e.MarginBounds.Width, 22) '0 For strings
                e.Graphics.DrawString("ΑΤΟΜΙΚΟ ΠΡΟΓΡΑΜΜΑ ΜΑΘΗΤΗ", FontBoldUnderlined, brush, rect, strfmt)
                MarginLeft = MarginLeft + rect.Width
                MyPenTop = MyPenTop + rect.Height

                MyPenTop = MyPenTop + 10

                MarginLeft = e.MarginBounds.Left
                strfmt.Alignment = StringAlignment.Near
                rect = New RectangleF(MarginLeft, MyPenTop, 180, 22) '0 For strings
                e.Graphics.DrawString("ΣΤΟΙΧΕΙΑ ΜΑΘΗΤΗ:", Font12, brush, rect, strfmt)
                MarginLeft = MarginLeft + rect.Width
                Dim sqlStudents() As DataRow = sqlResult_Students.Select("AM=" & strCheckedNode)
                strfmt.Alignment = StringAlignment.Near
                rect = New RectangleF(MarginLeft, MyPenTop, e.MarginBounds.Width - MarginLeft + e.MarginBounds.Left, 22) '0 For strings
                e.Graphics.DrawString(sqlStudents(0).Item("AM") & " " & sqlStudents(0).Item("LastName") & " " & sqlStudents(0).Item("FirstName") & " " & "(" & sqlStudents(0).Item("Class") & ")", fontBold, brush, rect, strfmt)
                MarginLeft = MarginLeft + rect.Width
                MyPenTop = MyPenTop + rect.Height

                MyPenTop = MyPenTop + 10

                MarginLeft = e.MarginBounds.Left
                strfmt.Alignment = StringAlignment.Near
                rect = New RectangleF(MarginLeft, MyPenTop, 20, 22) '0 For strings
                e.Graphics.DrawRectangle(Pens.Black, MarginLeft, MyPenTop, rect.Width, rect.Height)
                MarginLeft = MarginLeft + rect.Width

                Dim PrintColl As Integer = (e.MarginBounds.Width - MarginLeft + e.MarginBounds.Left) / 5
                Dim StrLine(4) As String

                StrLine(0) = "Δευτέρα"
                StrLine(1) = "Τρίτη"
                StrLine(2) = "Τετάρτη"
                StrLine(3) = "Πέμπτη"
                StrLine(4) = "Παρασκευή"

                For i As Integer = 0 To 4

                    strfmt.Alignment = StringAlignment.Center
                    rect = New RectangleF(MarginLeft, MyPenTop, PrintColl, 22)
                    e.Graphics.DrawRectangle(Pens.Black, MarginLeft, MyPenTop, rect.Width, rect.Height)

                    e.Graphics.DrawString(StrLine(i), Font12, brush, rect, strfmt)
                    MarginLeft = MarginLeft + rect.Width
                Next
                MyPenTop = MyPenTop + rect.Height

                Dim include8schoolDay As Boolean = True
                strfmt.LineAlignment = StringAlignment.Center

                For Ω = 1 To 8

                    If Ω = 8 Then
                        Dim schoolDay8() As DataRow = sqlResult_Students.Select("Period = " & Ω & " AND AM = " & strCheckedNode)
                        If schoolDay8.Length = 0 Then
                            include8schoolDay = False
                        End If
                    End If

                    If include8schoolDay Then

                        Dim Reduce_MyPenTop As Integer = 48

                        MarginLeft = e.MarginBounds.Left
                        strfmt.Alignment = StringAlignment.Near
                        rect = New RectangleF(MarginLeft, MyPenTop, 20, Reduce_MyPenTop)
                        e.Graphics.DrawRectangle(Pens.Black, MarginLeft, MyPenTop, rect.Width, rect.Height)
                        e.Graphics.DrawString(Ω, FontNormal, brush, rect, strfmt)
                        MarginLeft = MarginLeft + rect.Width

                        ' The copy holds the rows whose AM ends in this entry's digits. It is
                        ' rebuilt for each period row, so removals below last only for that row.
                        Dim sqlResult_Students_copy As DataTable = sqlResult_Students.Select("CONVERT(AM,System.String) Like '*" & strCheckedNode & "'").CopyToDataTable()

                        For i As Integer = 0 To 4

                            strfmt.Alignment = StringAlignment.Center
                            rect = New RectangleF(MarginLeft, MyPenTop, PrintColl, Reduce_MyPenTop)

                            Dim sqlStudentsDay() As DataRow = sqlResult_Students_copy.Select("Day='" & StrLine(i) & "' AND Period = " & Ω & " AND CONVERT(AM,System.String) Like '*" & strCheckedNode & "'")

                            ' When a slot has several rows, the first row whose AM is no longer
                            ' than AM_Length is removed from the copy and the slot is selected
                            ' again. The row drawn then comes from the rest.
                            If sqlStudentsDay.Length > 1 Then
                                Dim sqlStudents_Day_length10() As DataRow = sqlStudentsDay.CopyToDataTable().Select("LEN(CONVERT(AM,System.String))<=" & AM_Length & "".ToString)
                                Dim sqlStudentsDayDelete() As DataRow = sqlResult_Students_copy.Select("Day='" & StrLine(i) & "' AND Period = " & Ω & " AND AM = " & sqlStudents_Day_length10(0)("AM"))
                                sqlResult_Students_copy.Rows.Remove(sqlStudentsDayDelete(0))
                                sqlStudentsDay = sqlResult_Students_copy.Select("Day='" & StrLine(i) & "' AND Period = " & Ω & " AND CONVERT(AM,System.String) Like '*" & strCheckedNode & "'")
                            End If

                            e.Graphics.DrawRectangle(Pens.Black, MarginLeft, MyPenTop, rect.Width, rect.Height)
                            rect1 = New RectangleF(MarginLeft, MyPenTop, PrintColl, Reduce_MyPenTop / 3)
                            MyPenTop2 = MyPenTop
                            If sqlStudentsDay.Length > 0 Then
                                e.Graphics.DrawString(sqlStudentsDay(0).Item("TmSynd"), FontNormal, brush, rect1, strfmt)
                            End If

                            MyPenTop2 = MyPenTop2 + rect1.Height
                            rect1 = New RectangleF(MarginLeft, MyPenTop2, PrintColl, Reduce_MyPenTop / 3)
                            If sqlStudentsDay.Length > 0 Then
                                e.Graphics.DrawString(sqlStudentsDay(0).Item("Subject"), FontNormal, brush, rect1, strfmt)
                            End If
                            MyPenTop2 = MyPenTop2 + rect1.Height
                            rect1 = New RectangleF(MarginLeft, MyPenTop2, PrintColl, Reduce_MyPenTop / 3)
                            If sqlStudentsDay.Length > 0 Then
                                e.Graphics.DrawString(sqlStudentsDay(0).Item("Room"), FontNormal, brush, rect1, strfmt)
                            End If

                            MarginLeft = MarginLeft + rect.Width

                        Next i

                        MyPenTop = MyPenTop + rect.Height

                    End If

                Next Ω

                MarginLeft = e.MarginBounds.Left
                strfmt.Alignment = StringAlignment.Near
                rect = New RectangleF(MarginLeft, MyPenTop, e.MarginBounds.Width, 20) '0 For strings
                e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & GetDateTimeFromSQLServer.ToString("dddd, dd MMMM yyyy"), FontNormal, brush, rect, strfmt)
                MarginLeft = MarginLeft + rect.Width
                MyPenTop = MyPenTop + 50

                ' The page ends after every second student drawn, unless the number drawn equals
                ' the number of checked entries.
                AmIndx += 1
                If AmIndx Mod 2 = 0 And Not checkedNodes.Length = AmIndx Then 'Check for page 1 or 2 of each student and is not the case to print only 1 page.
                    e.HasMorePages = True
                    Exit Sub
                End If

            End If

            counter = counter + 1

        Next

    End Sub

    ''' <summary>
    ''' Called once per page. For each checked entry it queries that student's timetable, passes
    ''' over the entries drawn on earlier pages, and draws up to two student blocks. It asks for
    ''' another page as soon as a third block is due.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(sender As Object, e As Drawing.Printing.PrintPageEventArgs)

        Dim sqlQuery_Students As String
        Dim sqlDs As DataTable

        Dim checkedNodes As String() = GetCheckedChildNodesAMs(GetCheckedChildNodes(tvStudents.Nodes))

        Dim MarginLeft As Single = e.MarginBounds.Left
        Dim FontName As String = "Arial"
        Dim FontStyleRegular As FontStyle = FontStyle.Regular
        Dim FontStyleBold As FontStyle = FontStyle.Bold
        Dim FontStyleUnderlinedBold As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim MyPenTop As Single = e.MarginBounds.Top
        Dim MyPenTop2 As Single = e.MarginBounds.Top
        Dim rect, rect1 As RectangleF
        Dim FontNormal As New Font(FontName, 10, FontStyleRegular)
        Dim Font12 As New Font(FontName, 12, FontStyleRegular)
        Dim fontBold As New Font(FontName, 12, FontStyleBold)
        Dim FontBoldUnderlined As New Font(FontName, 14, FontStyleBold Or FontStyleUnderlinedBold)
        Dim strfmt As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
        strfmt.Trimming = StringTrimming.EllipsisWord
        Dim brush As Brush = Brushes.Black
        Dim counter As Integer = 0
        ' AmIndx minus pageStart is the number of students drawn on the current page.
        Dim pageStart As Integer = AmIndx

        For Each checkedNode As String In checkedNodes

            ' Trim drops the trailing space kept by GetCheckedChildNodesAMs.
            checkedNode = checkedNode.Trim

            ' Entries from the class or name layouts carry short AMs, and entries from the
            ' special-needs layout carry longer ones.
            If checkedNode.Length <= AM_Length Then

                Dim checkedNodeSql As String = checkedNode.Replace("'", "''")
                ' The first SELECT returns timetable rows whose TmSynd equals the student's class.
                ' The second returns rows whose TmSynd is one of the student's StudentChoices
                ' entries or the class, and UNION drops duplicate rows. A student matches on the
                ' numeric value of the last AM_Length characters, so the short AM and any longer
                ' AM ending in those digits both qualify.
                sqlQuery_Students = "SELECT DISTINCT Students.StudentID, AM, LastName, FirstName, Guardian, Class, TeacherName, Day, Period, Subject, Room, TmSynd FROM Students JOIN TimeTable ON Class=TmSynd WHERE CAST(RIGHT(AM," & AM_Length & ") AS bigint) IN ('" & checkedNodeSql & "' ) OR CAST(RIGHT(AM," & AM_Length & ") AS bigint) IN ('" & checkedNodeSql & "' ) " _
                    & "UNION SELECT DISTINCT Students.StudentID, AM, LastName, FirstName, Guardian, Class, TeacherName, Day, Period, Subject, Room, TmSynd FROM Students JOIN StudentChoices ON Students.studentID=StudentChoices.studentID JOIN (SELECT  TimeTableID, TeacherName, Day, Period, Subject, Room, TmSynd FROM TimeTable WHERE TmSynd IN (SELECT DISTINCT(Choice) FROM Students JOIN StudentChoices ON Students.studentID=StudentChoices.studentID WHERE " _
                    & "CAST(RIGHT(AM," & AM_Length & ") AS bigint) IN ('" & checkedNodeSql & "') UNION " _
                    & "SELECT DISTINCT(Class) AS Choice FROM Students WHERE CAST(RIGHT(AM," & AM_Length & ") AS bigint) IN ('" & checkedNodeSql & "'))) a" _
                    & " ON Choice=TmSynd OR Class=TmSynd WHERE CAST(RIGHT(AM," & AM_Length & ") AS bigint) IN ('" & checkedNodeSql & "') ORDER BY StudentID, Day, Period"
            Else
                ' Converting to Long drops the leading zeros of the tail. For example, with an
                ' AM_Length of 4, "900000012" gives "0012" and then 12.
                Dim showAM12 As Long = Strings.Right(checkedNode, AM_Length)
                ' Wraps the same query as Set01 and joins each row to the student whose AM equals
                ' the numeric tail. It keeps only rows whose own AM is long, and takes Class from
                ' the matched student record.
                sqlQuery_Students = "SELECT Students.StudentID, Set01.AM, Set01.LastName, Set01.FirstName, Set01.Guardian, Students.Class, TeacherName, Day, Period, Subject, Room, TmSynd FROM (" & vbNewLine & "SELECT DISTINCT Students.StudentID, AM, LastName, FirstName, Guardian, Class, TeacherName, Day, Period, Subject, Room, TmSynd FROM Students JOIN TimeTable ON Class=TmSynd WHERE CAST(RIGHT(AM," & AM_Length & ") AS bigint) IN ('" & showAM12 & "' ) OR CAST(RIGHT(AM," & AM_Length & ") AS bigint) IN ('" & showAM12 & "' ) " _
                    & "UNION SELECT DISTINCT Students.StudentID, AM, LastName, FirstName, Guardian, Class, TeacherName, Day, Period, Subject, Room, TmSynd FROM Students JOIN StudentChoices ON Students.studentID=StudentChoices.studentID JOIN (SELECT  TimeTableID, TeacherName, Day, Period, Subject, Room, TmSynd FROM TimeTable WHERE TmSynd IN (SELECT DISTINCT(Choice) FROM Students JOIN StudentChoices ON Students.studentID=StudentChoices.studentID WHERE " _
                    & "CAST(RIGHT(AM," & AM_Length & ") AS bigint) IN ('" & showAM12 & "') UNION " _
                    & "SELECT DISTINCT(Class) AS Choice FROM Students WHERE CAST(RIGHT(AM," & AM_Length & ") AS bigint) IN ('" & showAM12 & "'))) a" _
                    & " ON Choice=TmSynd OR Class=TmSynd WHERE CAST(RIGHT(AM," & AM_Length & ") AS bigint) IN ('" & showAM12 & "')" & vbNewLine _
                    & ") AS Set01 JOIN Students ON CAST(RIGHT(Set01.AM," & AM_Length & ") AS bigint)=Students.AM WHERE LEN(Set01.AM)>" & AM_Length & " ORDER BY Set01.StudentID, Day, Period"
            End If

            ' The query runs for every entry on every page, including entries passed over, because
            ' hasRows is needed to keep counter in step with AmIndx.
            sqlResult_Students = RunSqlAccessR(sqlQuery_Students, -10, 0)

            ' PrintPage runs once per page and restarts the list from the top. Entries with rows
            ' before AmIndx were drawn on earlier pages and are passed over here. An entry is drawn
            ' only if the query returned a row with exactly this AM.
            Dim hasRows As Boolean = sqlResult_Students.Select("AM=" & checkedNode).Length > 0
            If counter >= AmIndx And hasRows Then

                ' Two students already fill this page, so this one starts the next page.
                If AmIndx - pageStart = 2 Then
                    e.HasMorePages = True
                    ' The fonts and format go to DisposeAll before every exit from this handler,
                    ' including the early exits.
                    DisposeAll(FontNormal, Font12, fontBold, FontBoldUnderlined, strfmt)
                    Exit Sub
                End If

                Dim groupSchoolNameAndYear = Settings_.AsEnumerable.Select(Function(Settings) New With {Key .SchoolName = Settings("SchoolName"), Key .SchoolYear = Settings("SchoolYear")})
                sqlDs = New DataTable
                sqlDs.Columns.Add("SchoolName", Type.GetType("System.String"))
                sqlDs.Columns.Add("SchoolYear", Type.GetType("System.String"))

                For Each i In groupSchoolNameAndYear
                    Dim dr As DataRow = sqlDs.NewRow
                    dr("SchoolName") = i.SchoolName
                    dr("SchoolYear") = i.SchoolYear
                    sqlDs.Rows.Add(dr)
                Next

                ' With no school name and year in Settings_, the handler leaves without setting
                ' HasMorePages, so the job ends with this page.
                If sqlDs.Rows.Count = 0 Then
                    DisposeAll(FontNormal, Font12, fontBold, FontBoldUnderlined, strfmt)
                    MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
                    Exit Sub
                End If
                MarginLeft = e.MarginBounds.Left
                strfmt.Alignment = StringAlignment.Near
                rect = New RectangleF(MarginLeft, MyPenTop, e.MarginBounds.Width / 2, 22) '0 For strings
                e.Graphics.DrawString(sqlDs.Rows(0).Item("SchoolName"), FontNormal, brush, rect, strfmt)
                MarginLeft = MarginLeft + rect.Width
                strfmt.Alignment = StringAlignment.Far
                rect = New RectangleF(MarginLeft, MyPenTop, e.MarginBounds.Width / 2, 22) '0 For strings
                e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & sqlDs.Rows(0).Item("SchoolYear"), FontNormal, brush, rect, strfmt)
                MarginLeft = MarginLeft + rect.Width
                MyPenTop = MyPenTop + rect.Height

                MarginLeft = e.MarginBounds.Left
                strfmt.Alignment = StringAlignment.Center
                rect = New RectangleF(MarginLeft, MyPenTop, e.MarginBounds.Width, 22) '0 For strings
                e.Graphics.DrawString("ΑΤΟΜΙΚΟ ΠΡΟΓΡΑΜΜΑ ΜΑΘΗΤΗ", FontBoldUnderlined, brush, rect, strfmt)
                MarginLeft = MarginLeft + rect.Width
                MyPenTop = MyPenTop + rect.Height

                MyPenTop = MyPenTop + 10

                MarginLeft = e.MarginBounds.Left
                strfmt.Alignment = StringAlignment.Near
                rect = New RectangleF(MarginLeft, MyPenTop, 180, 22) '0 For strings
                e.Graphics.DrawString("ΣΤΟΙΧΕΙΑ ΜΑΘΗΤΗ:", Font12, brush, rect, strfmt)
                MarginLeft = MarginLeft + rect.Width
                ' Every row of this query belongs to the current entry, so the first row supplies
                ' the AM, name and class.
                Dim sqlStudents() As DataRow = sqlResult_Students.Select()
                strfmt.Alignment = StringAlignment.Near
                rect = New RectangleF(MarginLeft, MyPenTop, e.MarginBounds.Width - MarginLeft + e.MarginBounds.Left, 22) '0 For strings
                ' The AM is printed as the number in its last AM_Length characters, so a long AM
                ' shows as its base number. For example, 900001234 with an AM_Length of 4 prints
                ' as 1234.
                e.Graphics.DrawString(CLng(Strings.Right(CStr(sqlStudents(0).Item("AM")), AM_Length)) & " " & sqlStudents(0).Item("LastName") & " " & sqlStudents(0).Item("FirstName") & " " & "(" & sqlStudents(0).Item("Class") & ")", fontBold, brush, rect, strfmt)
                MarginLeft = MarginLeft + rect.Width
                MyPenTop = MyPenTop + rect.Height

                MyPenTop = MyPenTop + 10

                MarginLeft = e.MarginBounds.Left
                strfmt.Alignment = StringAlignment.Near
                rect = New RectangleF(MarginLeft, MyPenTop, 20, 22) '0 For strings
                e.Graphics.DrawRectangle(Pens.Black, MarginLeft, MyPenTop, rect.Width, rect.Height)
                MarginLeft = MarginLeft + rect.Width

                ' Five equal day columns share the width to the right of the 20-unit period
                ' column. For a width of 727, (727 − 20) / 5 = 141.4, which the Integer conversion
                ' stores as 141.
                Dim PrintColl As Integer = (e.MarginBounds.Width - MarginLeft + e.MarginBounds.Left) / 5
                Dim StrLine(4) As String

                ' These names serve as both the column headers and the Day values in the slot
                ' filter, so they must equal the strings stored in the Day column.
                StrLine(0) = "Δευτέρα"
                StrLine(1) = "Τρίτη"
                StrLine(2) = "Τετάρτη"
                StrLine(3) = "Πέμπτη"
                StrLine(4) = "Παρασκευή"

                For i As Integer = 0 To 4

                    strfmt.Alignment = StringAlignment.Center
                    rect = New RectangleF(MarginLeft, MyPenTop, PrintColl, 22)
                    e.Graphics.DrawRectangle(Pens.Black, MarginLeft, MyPenTop, rect.Width, rect.Height)

                    e.Graphics.DrawString(StrLine(i), Font12, brush, rect, strfmt)
                    MarginLeft = MarginLeft + rect.Width
                Next
                MyPenTop = MyPenTop + rect.Height

                Dim include8schoolDay As Boolean = True
                ' LineAlignment is set once here and stays in effect for every later string,
                ' including the footer.
                strfmt.LineAlignment = StringAlignment.Center

                ' Periods 1 to 7 always get a row. Row 8 appears only if some row of this
                ' student's result has Period 8.
                For Ω = 1 To 8

                    If Ω = 8 Then
                        Dim schoolDay8() As DataRow = sqlResult_Students.Select("Period = " & Ω & "")
                        If schoolDay8.Length = 0 Then
                            include8schoolDay = False
                        End If
                    End If

                    If include8schoolDay Then

                        ' Each period row is 48 units high and is split into three 16-unit lines
                        ' for TmSynd, Subject and Room. With eight rows, a block advances MyPenTop
                        ' by 108 + 384 + 50 = 542. The second block's footer then ends at 1054,
                        ' inside the 1069-unit margin height of A4.
                        Dim Reduce_MyPenTop As Integer = 48

                        MarginLeft = e.MarginBounds.Left
                        strfmt.Alignment = StringAlignment.Near
                        rect = New RectangleF(MarginLeft, MyPenTop, 20, Reduce_MyPenTop)
                        e.Graphics.DrawRectangle(Pens.Black, MarginLeft, MyPenTop, rect.Width, rect.Height)
                        e.Graphics.DrawString(Ω, FontNormal, brush, rect, strfmt)
                        MarginLeft = MarginLeft + rect.Width

                        ' The copy is rebuilt for every period row, so a removal below affects
                        ' only that row.
                        Dim sqlResult_Students_copy As DataTable = sqlResult_Students.Select().CopyToDataTable()

                        For i As Integer = 0 To 4

                            strfmt.Alignment = StringAlignment.Center
                            rect = New RectangleF(MarginLeft, MyPenTop, PrintColl, Reduce_MyPenTop)

                            Dim sqlStudentsDay() As DataRow = sqlResult_Students_copy.Select("Day='" & StrLine(i) & "' AND Period = " & Ω & "")

                            ' When two or more rows share a day and period, the first one in query
                            ' order is removed from the copy and the slot is selected again. The
                            ' next row is drawn instead.
                            If sqlStudentsDay.Length > 1 Then
                                Dim sqlStudents_Day_length10() As DataRow = sqlStudentsDay.CopyToDataTable().Select()
                                Dim sqlStudentsDayDelete() As DataRow = sqlResult_Students_copy.Select("Day='" & StrLine(i) & "' AND Period = " & Ω & "")
                                sqlResult_Students_copy.Rows.Remove(sqlStudentsDayDelete(0))
                                sqlStudentsDay = sqlResult_Students_copy.Select("Day='" & StrLine(i) & "' AND Period = " & Ω & "")
                            End If

                            ' The cell border is drawn even when the slot is empty, so the grid
                            ' stays complete.
                            e.Graphics.DrawRectangle(Pens.Black, MarginLeft, MyPenTop, rect.Width, rect.Height)
                            rect1 = New RectangleF(MarginLeft, MyPenTop, PrintColl, Reduce_MyPenTop / 3)
                            MyPenTop2 = MyPenTop
                            If sqlStudentsDay.Length > 0 Then
                                e.Graphics.DrawString(sqlStudentsDay(0).Item("TmSynd"), FontNormal, brush, rect1, strfmt)
                            End If

                            MyPenTop2 = MyPenTop2 + rect1.Height
                            rect1 = New RectangleF(MarginLeft, MyPenTop2, PrintColl, Reduce_MyPenTop / 3)
                            If sqlStudentsDay.Length > 0 Then
                                e.Graphics.DrawString(sqlStudentsDay(0).Item("Subject"), FontNormal, brush, rect1, strfmt)
                            End If
                            MyPenTop2 = MyPenTop2 + rect1.Height
                            rect1 = New RectangleF(MarginLeft, MyPenTop2, PrintColl, Reduce_MyPenTop / 3)
                            If sqlStudentsDay.Length > 0 Then
                                e.Graphics.DrawString(sqlStudentsDay(0).Item("Room"), FontNormal, brush, rect1, strfmt)
                            End If

                            MarginLeft = MarginLeft + rect.Width

                        Next i

                        MyPenTop = MyPenTop + rect.Height

                    End If

                Next Ω

                MarginLeft = e.MarginBounds.Left
                strfmt.Alignment = StringAlignment.Near
                rect = New RectangleF(MarginLeft, MyPenTop, e.MarginBounds.Width, 20) '0 For strings
                ' The date comes from GetDateTimeFromSQLServer and is written with the full
                ' weekday and month names.
                e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & GetDateTimeFromSQLServer.ToString("dddd, dd MMMM yyyy"), FontNormal, brush, rect, strfmt)
                MarginLeft = MarginLeft + rect.Width
                MyPenTop = MyPenTop + 50

                ' AmIndx counts the students drawn so far in this job. The page is closed and
                ' another requested only when a third student with rows is reached, so no empty
                ' page follows the last one.
                AmIndx += 1

            End If

            ' Entries without rows are neither drawn nor counted, which keeps counter in step with
            ' AmIndx. Example with five entries that all have rows: page 1 draws counters 0 and 1
            ' and asks for a new page at 2. Page 2 starts with pageStart 2, draws 2 and 3, and
            ' stops at 4. Page 3 draws 4 and ends with HasMorePages False.
            If hasRows Then counter = counter + 1

        Next

        ' This point is reached when the list runs out before a third block, so HasMorePages stays
        ' False and this page is the last.
        DisposeAll(FontNormal, Font12, fontBold, FontBoldUnderlined, strfmt)

    End Sub

    ''' <summary>
    ''' Returns AM_Length zeros for Nothing. A trimmed string longer than 10 characters is cut to
    ''' its last AM_Length characters. A shorter one is left-padded with zeros to AM_Length, and
    ''' PadLeft returns a string already that long unchanged.
    ''' </summary>
    Function NormalizeAM(ByVal AM As String) As String
        If (AM Is Nothing) Then
            Return New String("0"c, AM_Length)
        Else
            AM = AM.Trim()
            If (AM.Length > 10) Then
                Return AM.Substring(AM.Length - AM_Length)
            Else
                Return AM.PadLeft(AM_Length, "0"c)
            End If
        End If
    End Function

    ''' <summary>
    ''' Setting Checked on a child raises AfterCheck for that child too, so a check on the root
    ''' cascades through the class nodes down to the students. The label is recomputed in every
    ''' nested call, and the outermost call finishes last, leaving the final count of checked
    ''' student nodes.
    ''' </summary>
    Private Sub tvStudents_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvStudents.AfterCheck

        Me.Cursor = Cursors.WaitCursor

        If e.Node.Nodes.Count > 0 Then
            For Each node As TreeNode In e.Node.Nodes
                node.Checked = e.Node.Checked
            Next
        End If

        Dim nodes As String() = GetCheckedChildNodesAMs(GetCheckedChildNodes(tvStudents.Nodes))

        lblNumberOfSelectedStudents.Text = nodes.Length

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub rbByClass_CheckedChanged(sender As Object, e As EventArgs) Handles rbByClass.CheckedChanged

        ' The handler fires for both checking and clearing, so the tree is reloaded only when this
        ' button becomes checked.
        If rbByClass.Checked Then
            LoadStudents()
        End If

    End Sub

    Private Sub rbByName_CheckedChanged(sender As Object, e As EventArgs) Handles rbByName.CheckedChanged

        If rbByName.Checked Then
            LoadStudentsByName()
        End If

    End Sub

    Private Sub rbSpNeeds_CheckedChanged(sender As Object, e As EventArgs) Handles rbSpNeeds.CheckedChanged
        ' This runs on every change of the button, both when it becomes checked and when it is
        ' cleared.
        LoadStudentsSpecialNeeds()
    End Sub

End Class
