''' <summary>
''' Shows the students behind one entry of dgvTmSynd (a TmSynd value from TimeTable) as a grid. Each
''' subject gets a column holding the grade and comment code recorded in tblPO over the last two
''' months, and the grid can be printed with an optional legend page. Load reads Settings and the
''' user's privileges, and then LoadData fills dgvTmSynd. Each change of its current row runs
''' DgvTmSynd_SelectionChanged, which queries students, subjects and grades and merges them into the
''' one DataTable bound to dgvOverview. Printing goes through PrintPOOverview or
''' PrintPOOverviewCompact, whose PrintPage handlers page across columns using ColCount, PageNo,
''' PrevIndx and PrintLegend; CmdPrint_Click resets these before every run. A right-click popup on
''' the grid's top-left corner toggles column visibility, and both the screen and the printouts
''' follow it.
''' </summary>
Public Class FrmPaidagogikesOmadesOverview
    ''' <summary>
    ''' Running count of columns drawn across pages. CmdPrint_Click starts it at 1, and a column is
    ''' drawn only while the count is at most PageNo times the per-page limit (13, or 22 in the
    ''' compact layout).
    ''' </summary>
    Private ColCount As Integer
    ''' <summary>
    ''' Advanced by the PrintPage handlers when more columns remain; it is also drawn at the bottom
    ''' right of each data page.
    ''' </summary>
    Private PageNo As Integer = 1  ' Αριθμος σελιδσς για εκτυπωση σε πολλές σελίδες
    ''' <summary>
    ''' Index of the last column drawn, so the next page starts with the columns after it; -1 means
    ''' nothing has been drawn yet.
    ''' </summary>
    Private PrevIndx As Integer = -1 'Δείκτης της προηγούμενης ακολουθίας στήλης
    ''' <summary>
    ''' Set once the data pages are done and the legend is wanted, so the following PrintPage call
    ''' draws the legend instead of the grid; it stays set until CmdPrint_Click clears it.
    ''' </summary>
    Private PrintLegend As Boolean = False

    ''' <summary>
    ''' Lists every dgvOverview column with a check for its visibility; item order matches column
    ''' order, which MCheckedListBox_ItemCheck relies on.
    ''' </summary>
    Private mCheckedListBox As New CheckedListBox
    ''' <summary>
    ''' Drop-down hosting mCheckedListBox; DataGridViewColumnSelector builds it once at load and
    ''' DgvOverview_CellMouseClick shows it.
    ''' </summary>
    Private mPopup As New ToolStripDropDown()


    ''' <summary>
    ''' Layout and permission settings are read before LoadData, because LoadData reads
    ''' chkShowAll.Checked and the print code reads chkPrintCompact and chkIncludeLegend.
    ''' </summary>
    Private Sub FrmPaidagogikesOmadesOverview_Load(sender As Object, e As EventArgs) Handles Me.Load
        Const sql As String = "SELECT SchoolType FROM Settings"
        Dim dt As DataTable
        ' Rows(0) is read without a count check, so the Settings table must hold at least one row
        ' for this and each later Settings query.
        dt = RunSqlAccessR(sql, -10, 0)
        ' SchoolType 2 offers the compact printout, hides Panel1, and moves Panel2 into its place,
        ' stretched to the form width less 45 pixels.
        If dt.Rows(0).Item("SchoolType") = 2 Then
            chkPrintCompact.Visible = True
            Panel1.Visible = False
            Panel2.Left = Panel1.Left
            Panel2.Width = Me.Width - 45
        End If
        DataGridViewColumnSelector()

        ' Αν ο χρήστης είναι Αναπληρωτής
        ' Να είναι ορατότητα στο κουμπί των επιμέρους εμφανίσεων.
        Dim sql1 As String = "SELECT userPrivilages FROM tblUsers WHERE xGUID='" & Replace(My.Settings.xGUID, "'", "''") & "'"
        ' The GUID comes from My.Settings with single quotes doubled for the SQL literal; Rows(0)
        ' is read directly, so the current user must exist in tblUsers.
        Dim dt1 As DataTable = RunSqlAccessR(sql1, -10, 0)
        ' A privilege value of 3 or less reveals chkShowAll, which lets LoadData list every TmSynd
        ' rather than only the current teacher's.
        If dt1.Rows(0).Item("userPrivilages") <= 3 Then
            chkShowAll.Visible = True
        End If
        ' Ερώτημα για το αν θα συμπεριληφθεί το υπόμνημα
        sql1 = "SELECT DoNotPrintLegend FROM Settings"
        dt1 = RunSqlAccessR(sql1, -10, 0)
        ' The legend is included by default; only a non-null true DoNotPrintLegend unchecks it, so
        ' NULL behaves like false.
        chkIncludeLegend.Checked = True
        If Not IsDBNull(dt1.Rows(0).Item("DoNotPrintLegend")) Then
            If dt1.Rows(0).Item("DoNotPrintLegend") Then
                chkIncludeLegend.Checked = False
            End If
        End If
        ' Ερώτημα για το αν θα απενεργοποιηθεί ο φάκελος εκτύπωση (για αποφυγή αιφνιδίων)
        sql1 = "SELECT DoNotShowPrintButtonForPO FROM Settings"
        dt1 = RunSqlAccessR(sql1, -10, 0)
        ' The print button and the legend check are shown first and hidden together only when
        ' DoNotShowPrintButtonForPO is non-null and true.
        cmdPrint.Visible = True
        chkIncludeLegend.Visible = True
        If Not IsDBNull(dt1.Rows(0).Item("DoNotShowPrintButtonForPO")) Then
            If dt1.Rows(0).Item("DoNotShowPrintButtonForPO") Then
                cmdPrint.Visible = False
                chkIncludeLegend.Visible = False
            End If
        End If

        ' LoadData binds dgvTmSynd, and any resulting change of its current row runs
        ' DgvTmSynd_SelectionChanged, which fills dgvOverview.
        LoadData()
        SetSelect(Me)
    End Sub

    ''' <summary>
    ''' Fills the six on-screen legend label pairs for the configured grade set and loads the TmSynd
    ''' list into dgvTmSynd; it runs on load and whenever chkShowAll changes.
    ''' </summary>
    Private Sub LoadData()
        Dim Labels1 As Label()
        Dim Labels2 As Label()
        Dim i As Integer
        Dim j As Integer
        Dim sql As String
        Dim dt As DataTable

        ' The wait cursor covers the Settings query and the TmSynd query below and is restored at
        ' the end.
        Me.Cursor = Cursors.WaitCursor

        ' Labels1 takes the keys and Labels2 the values of the grade set; each array has six
        ' slots, so the chosen set may contribute at most six non-empty entries.
        Labels1 = New Label() {Label4, Label6, Label8, Label10, Label12, Label14}
        Labels2 = New Label() {Label5, Label7, Label9, Label11, Label13, Label15}


        ' Εντοπίζει ποιές από τις πεντε παραμέτρους του κεφαλαίου Επίδοσης είναι ενεργοποιημένες
        ' και τις εμφανίζει στο υπόμνημα.
        i = 2
        sql = "SELECT PO_GradeChoices_Key FROM Settings"
        dt = RunSqlAccessR(sql, -10, 0)
        ' Key 2 is used when PO_GradeChoices_Key is NULL; the print legend applies the same
        ' default.
        If Not IsDBNull(dt.Rows(0).Item("PO_GradeChoices_Key")) Then
            i = dt.Rows(0).Item("PO_GradeChoices_Key")
        End If

        ' Only the PO_GradeChoices entry whose Key equals i is used, and its pairs with an empty
        ' Value are skipped, so filled labels stay contiguous from slot 0 (j starts at 0 by VB
        ' default). Example: four non-empty pairs fill slots 0 to 3 and leave j at 4.
        For Each kvp In PO_GradeChoices
            If kvp.Key = i Then
                For Each kvp1 In kvp.Value
                    If kvp1.Value <> "" Then
                        Labels1(j).Text = kvp1.Key
                        Labels2(j).Text = kvp1.Value
                        j = j + 1
                    End If
                Next
            End If
        Next
        ' Clears the slots from j up to the last index, 5 (for example slots 4 and 5 after four
        ' entries), so text from an earlier load does not linger.
        For i = j To 5
            Labels1(i).Text = ""
            Labels2(i).Text = ""
        Next

        'Εισαγωγή Τμημάτων και Συνδιδασκαλιών για τα οποία ο δάσκαλος τις διδάσκει.
        If chkShowAll.Checked Then
            ' Every TmSynd with a non-empty Subject that matches some student's choice or some
            ' student's class; UNION removes values that both halves return.
            sql = "SELECT DISTINCT [TmSynd] AS [Τμήμα/Συνδιδασκαλία] FROM [TimeTable] JOIN StudentChoices on TimeTable.TmSynd=StudentChoices.Choice " & _
                  "WHERE Subject <> '' " & _
                  "UNION " & _
                  "SELECT DISTINCT [TmSynd] AS [Τμήμα/Συνδιδασκαλία] FROM [TimeTable] JOIN Students on TimeTable.TmSynd=Students.Class " & _
                  "WHERE Subject <> ''  " & _
                  "ORDER BY TmSynd"
        Else
            ' The same two halves restricted to TeacherName, plus classes from tblExtraDuties
            ' assigned to that teacher with dtType 2 or 3 and dtApproved 1. The trailing ORDER BY
            ' uses the first select's column name and sorts the whole union.
            sql = "SELECT DISTINCT [TmSynd] AS [Τμήμα/Συνδιδασκαλία] FROM [TimeTable] JOIN StudentChoices on TimeTable.TmSynd=StudentChoices.Choice " & _
                  "WHERE Subject <> '' And TeacherName = '" & Replace(TeacherName, "'", "''") & "' " & _
                  "UNION  " & _
                  "SELECT DISTINCT [TmSynd] AS [Τμήμα/Συνδιδασκαλία] FROM [TimeTable] JOIN Students on TimeTable.TmSynd=Students.Class " & _
                  "WHERE Subject <> '' And TeacherName = '" & Replace(TeacherName, "'", "''") & "' " & _
                  "UNION " & _
                  "SELECT [dtClass] AS [Τμήμα/Συνδιδασκαλία] FROM [tblExtraDuties] " & _
                  "WHERE dtTeacherName='" & Replace(TeacherName, "'", "''") & "' AND (dtType=2 or dtType=3) AND dtApproved=1 " & _
                  "ORDER BY TmSynd"
        End If
        dt = RunSqlAccessR(sql, -10, 0)
        ' Rebinding replaces the list; the new current row it sets triggers
        ' DgvTmSynd_SelectionChanged, which rebuilds dgvOverview.
        dgvTmSynd.DataSource = dt
        dgvTmSynd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' The Greek alias is also looked up by name in SelectionChanged and in both print
        ' handlers, so all three LoadData queries must keep it identical.
        dgvTmSynd.Columns("Τμήμα/Συνδιδασκαλία").SortMode = DataGridViewColumnSortMode.NotSortable

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Rebuilds dgvOverview for the current TmSynd. Students, subject names and recent grades are
    ''' queried separately and combined into one DataTable keyed by StudentID, with one column per
    ''' subject.
    ''' </summary>
    Private Sub DgvTmSynd_SelectionChanged(sender As Object, e As EventArgs) Handles dgvTmSynd.SelectionChanged
        Me.Cursor = Cursors.WaitCursor
        ' There is no current row while the grid is being rebound or is empty; the cursor is
        ' restored before leaving.
        If IsNothing(dgvTmSynd.CurrentRow) Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' Quotes are doubled once here because Selection is pasted into many SQL literals below.
        Dim Selection As String = dgvTmSynd.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value
        Selection = Replace(Selection, "'", "''")
        Dim sql As String
        Dim dtS As DataTable

        ' sql string για την εύρεση των μαθητών του Τμήματος ή της Συνδιδασκαλίας
        ' Μαθητές του Τμήματος δεν έχουν StudentChoices.Choice. Γιαυτό και υπάρχει το LEFT JOIN. Αυτό
        ' Επιστρέφει μαθητές και αυτών που έχουν επιλέξει. Αφου έχουν DIMINUTIVE της κατεύθυνσης επιλογής τους
        ' ενώ και των πραγματικών τμημάτων τους
        sql = _
            "SELECT DISTINCT Students.StudentID ,[AM], [LastName] AS Επίθετο, [FirstName] AS Όνομα, [Class] AS Τμήμα " &
            "FROM [Students] LEFT JOIN StudentChoices on StudentChoices.StudentID=Students.StudentID  " &
            "WHERE Class='" & Selection & "' OR Choice='" & Selection & "'" &
            "UNION SELECT DISTINCT Students.StudentID ,RIGHT([AM]," & AM_Length & ") AS AM, [LastName] AS Επίθετο, [FirstName] AS Όνομα, [Class] AS Τμήμα " &
            "FROM [Students]  WHERE RIGHT(AM," & AM_Length & ") IN (SELECT DISTINCT Students.AM " &
            "FROM [Students]  JOIN StudentChoices on StudentChoices.StudentID=Students.StudentID  WHERE Class='" &
            Selection & "' OR Choice='" & Selection & "') " &
            "ORDER BY LastName, FirstName, AM"
        ' The second half of the union adds students whose last AM_Length characters of AM equal
        ' the AM of a matched student who has a StudentChoices row, and it returns that trimmed
        ' AM. Ordering by surname, first name and AM lets the row-merging loop below find same-AM
        ' rows next to each other. The primary key requires each StudentID to appear once in the
        ' result.
        dtS = RunSqlAccessR(sql, -10, 0)
        ' Κυρίαρχο κλειδί το StudentID
        dtS.PrimaryKey = New DataColumn() {dtS.Columns("StudentID")}

        'Το sql string που ακολουθεί επιστρέφει όλα τα μαθήματα τα οποία έχει επιλέξει ένας μαθητής του Τμήματος ή της Συνδιδασκαλίας
        sql = "Select DISTINCT [Subject] FROM [TimeTable] " & _
        "WHERE TmSynd IN (SELECT DISTINCT Choice AS Επιλογή FROM StudentChoices WHERE StudentID IN " & _
        "(SELECT DISTINCT Students.StudentID FROM [Students] LEFT JOIN StudentChoices on StudentChoices.StudentID=Students.StudentID  " & _
        "WHERE Class='" & Selection & "' OR Choice='" & Selection & "'" & _
        "UNION " & _
        "SELECT DISTINCT Students.StudentID  FROM " & _
        "[Students]  WHERE RIGHT(AM," & AM_Length & ") IN (SELECT DISTINCT Students.AM FROM [Students]  JOIN StudentChoices on " & _
        "StudentChoices.StudentID=Students.StudentID  WHERE Class='" & Selection & "' OR " & _
        "Choice='" & Selection & "')) " & _
        "UNION " & "SELECT DISTINCT Class AS Επιλογή FROM Students WHERE " & _
        "StudentID in (SELECT DISTINCT Students.StudentID  FROM [Students] LEFT JOIN StudentChoices on StudentChoices.StudentID=Students.StudentID  " & _
        "WHERE Class='" & Selection & "' OR Choice='" & Selection & "'" & _
            "UNION " & _
        "SELECT DISTINCT Students.StudentID  FROM [Students]  WHERE RIGHT(AM," & AM_Length & ") IN " & _
            "(SELECT DISTINCT Students.AM FROM [Students]  JOIN StudentChoices on StudentChoices.StudentID=Students.StudentID  " & _
            "WHERE Class='" & Selection & "' OR Choice='" & Selection & "'))" & _
            ")" & _
            " " & _
            "ORDER BY Subject"

        ' Subjects taught in any TmSynd the students chose, plus those of the students' own
        ' classes; each becomes one grid column named after the subject text.
        Dim DtC As DataTable = RunSqlAccessR(sql, -10, 0)

        ' One row per student, subject and text. GradeComment is the first two characters of
        ' POGrade, followed by ' : ' and the first three characters of POComments when those are
        ' non-empty. Example: grade text 'ab' with a comment starting 'Π03' gives 'ab : Π03', and
        ' an empty comment leaves 'ab'. Only entries dated after two months before the server's
        ' current time are kept, compared against a yyyy/MM/dd literal.
        sql = "SELECT DISTINCT [POStudentID] AS StudentID, LEFT([POGrade],2) + iif(LEFT([POComments],3)<>'',' : ','') + LEFT([POComments],3) AS GradeComment,  " & _
                "POSubject " & _
                "FROM [tblPO]  " & _
                "WHERE PODate>'" & GetDateTimeFromSQLServer.AddMonths(-2).ToString("yyyy/MM/dd") & "' AND POStudentID IN (SELECT DISTINCT Students.StudentID  FROM " & _
                "[Students] LEFT JOIN StudentChoices on StudentChoices.StudentID=Students.StudentID  WHERE Class='" & Selection & "' OR " & _
                "Choice='" & Selection & "'UNION " & _
                "SELECT DISTINCT Students.StudentID  FROM " & _
                "[Students]  WHERE RIGHT(AM," & AM_Length & ") IN (SELECT DISTINCT Students.AM FROM [Students]  JOIN StudentChoices on StudentChoices.StudentID=Students.StudentID  " & _
                "WHERE Class='" & Selection & "' OR Choice='" & Selection & "'" & _
                "))"

        ' DtP is queried once and filtered per subject in memory by the loop below.
        Dim DtP As DataTable = RunSqlAccessR(sql, -10, 0)

        ' For each subject, builds a two-column table (StudentID, subject) and merges it into dtS,
        ' which adds the subject as a new column and fills it on the rows whose StudentID matches.
        For Each rowC As DataRow In DtC.Rows
            ' Υπερφόρτωση αρχείων PO με subject που δεν αντιστοιχούν σε ενεργό μάθημα
            ' αν το Τμήμα ή η Συνδιδασκαλία έχει αλλάξει ενεργό μάθημα.
            ' Φιλτράρισμα των αρχείων PO με βάση το τρέχον Subject του for loop PODate > 2 μήνες
            Dim Fltr = From sTemp In DtP.AsEnumerable()
                     Where sTemp("POSubject") = rowC("Subject")
                     Select StudentID = sTemp("StudentID"), GradeComment = sTemp("GradeComment")
            ' A fresh table each pass means every merge brings in exactly one subject column.
            Dim dtT As New DataTable
            'Δημιουργία πίνακα Μαθητης - βαθμολογια για το τρεχον μαθημα
            dtT.Columns.Add("StudentID", Type.GetType("System.Int32"))
            ' The column is named after the subject text itself, which is also the header shown on
            ' screen and printed.
            dtT.Columns.Add(rowC("Subject"), Type.GetType("System.String"))

            For Each sTemplevel1 In Fltr
                ' dtT.Select filters on the numeric StudentID; a match means this student already
                ' has a row for the current subject.
                If dtT.Select("StudentID = " & sTemplevel1.StudentID).Length > 0 Then Continue For
                Dim rowF As DataRow = dtT.NewRow
                rowF.Item("StudentID") = sTemplevel1.StudentID
                rowF.Item(rowC("Subject")) = sTemplevel1.GradeComment
                dtT.Rows.Add(rowF)
            Next
            ' The key expects one grade text per student for this subject. DtP is DISTINCT over
            ' the text, so two different entries for the same student and subject within the
            ' window give two rows with the same StudentID; the loop above keeps only the first.
            dtT.PrimaryKey = New DataColumn() {dtT.Columns("StudentID")}
            ' Merge pairs rows through the primary keys set on both tables; students with no grade
            ' for this subject keep DBNull in the new column.
            dtS.Merge(dtT)
        Next

        ' Clearing the source first makes the grid regenerate its columns from dtS, whose column
        ' set differs for each selection.
        dgvOverview.DataSource = Nothing
        dgvOverview.DataSource = dtS

        ' Τακτοποίηση γραμμών. Σε κάπια τμήματα κάποιοι μαθητές που επιλέγουν πάνω απο ένα μάθημα εμφανίζονται σε πολλαπλές γραμμές. Αυτό αντιμετωπιζέται εδώ.
        Dim i As Integer
        Dim k1 As Integer
        i = 0
        ' Walks adjacent rows and folds rows that share an AM into the first of them; stopping one
        ' short of the last row keeps i + 1 in range.
        While i < dgvOverview.RowCount - 1
            ' Relies on the ORDER BY above placing equal AM values consecutively; the inner loop
            ' repeats while the next row still matches, so three same-AM rows collapse into one.
            While dgvOverview.Item("AM", i).Value = dgvOverview.Item("AM", i + 1).Value
                ' Only the subject columns after Τμήμα are merged: a cell in row i that is DBNull
                ' or empty takes row i + 1's value, and a non-empty cell is kept. Example: row i
                ' holds a grade for one subject and row i + 1 a grade for another; afterwards row
                ' i holds both.
                For k1 = dgvOverview.Columns("Τμήμα").Index + 1 To dgvOverview.Columns.Count - 1
                    If IsDBNull(dgvOverview.Item(k1, i).Value) = True OrElse dgvOverview.Item(k1, i).Value = "" Then
                        dgvOverview.Item(k1, i).Value = dgvOverview.Item(k1, i + 1).Value
                    End If
                Next
                ' Removing the grid row also removes it from the bound dtS, so the following row
                ' moves up to index i + 1 for the next comparison.
                dgvOverview.Rows.RemoveAt(i + 1)
                ' Once i is the last row there is no i + 1 to compare, so the inner loop stops.
                If i = dgvOverview.RowCount - 1 Then
                    Exit While
                End If
            End While
            i = i + 1
        End While

        ' StudentID is needed as the merge key but is not shown; the print handlers skip it
        ' because they test col.Visible.
        dgvOverview.Columns("StudentID").Visible = False
        'Placement of StudentData
        For Each col As DataGridViewColumn In dgvOverview.Columns
            ' Columns 0 to 3 (StudentID, AM, surname, first name) size to their content, which
            ' overrides the 73 set here; subject columns keep 73.
            col.Width = 73
            If col.Index <= 3 Then
                col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            End If
            ' Index 4 is Τμήμα; freezing it keeps it and every column to its left in view while
            ' the subject columns scroll.
            If col.Index = 4 Then
                col.Width = 40
                col.Frozen = True
            End If
            col.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        ' Placement of Grades - Only one at the moment
        If dgvOverview.Columns.Count > 0 Then
            ' A 200-high header gives room for the rotated subject names drawn in
            ' DgvOverview_CellPainting; with no columns, header resizing is simply disabled.
            dgvOverview.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
            dgvOverview.ColumnHeadersHeight = 200
        Else
            dgvOverview.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Applies to header cells from index 4 on, i.e. Τμήμα and every subject column; the headers of
    ''' indexes 0 to 3 are painted normally.
    ''' </summary>
    Private Sub DgvOverview_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgvOverview.CellPainting
        ' Code from https://msdn.microsoft.com/en-us/library/ms171623(v=vs.80).aspx

        ' For the column headers of the chart, adjust the
        ' painting coordinates by turning the labels on their sides.
        If e.RowIndex = -1 And e.ColumnIndex > 3 Then

            ' Assign coordinates for the background.
            Dim backgroundRect As New RectangleF(0, 0, e.CellBounds.Height, e.CellBounds.Width)

            ' Paint the background so that any minor gaps are filled in.
            e.PaintBackground(e.CellBounds, True)

            ' Center and rotate the coordinate system 270 degrees.
            e.Graphics.TranslateTransform(e.CellBounds.Left, e.CellBounds.Bottom)
            ' After the origin moves to the cell's bottom-left corner and the axes turn 270
            ' degrees, drawing x points up the screen. That is why backgroundRect swaps the cell's
            ' width and height, and why Near alignment starts the text at the bottom of the
            ' header.
            e.Graphics.RotateTransform(270.0F)

            ' Set up a StringFormat object to rotate the text.
            Dim format As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            ' Draw the column label text, the DrawString method 
            ' accounts for the rotation of the coordinate system.
            e.Graphics.DrawString(CStr(e.FormattedValue), e.CellStyle.Font, Brushes.Black, backgroundRect, format)

            ' Restore the coordinate system.
            e.Graphics.ResetTransform()

            ' Set flag to notify that the cell has been painted.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Each MouseEnter handler gives focus to the control under the pointer, so mouse-wheel
    ''' scrolling reaches it without a click.
    ''' </summary>
    Private Sub Panel1_MouseEnter(sender As Object, e As EventArgs) Handles Panel1.MouseEnter
        Panel1.Select()
    End Sub

    Private Sub Panel2_MouseEnter(sender As Object, e As EventArgs) Handles Panel2.MouseEnter
        Panel2.Select()
    End Sub

    Private Sub DgvOverview_MouseEnter(sender As Object, e As EventArgs) Handles dgvOverview.MouseEnter
        dgvOverview.Select()
    End Sub

    Private Sub DgvTmSynd_MouseEnter(sender As Object, e As EventArgs) Handles dgvTmSynd.MouseEnter
        dgvTmSynd.Select()
    End Sub

    ''' <summary>
    ''' Resets the paging state shared with the PrintPage handlers before each run; otherwise a
    ''' second print would start from the previous run's last counters, with PrintLegend already
    ''' set.
    ''' </summary>
    Private Sub CmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        Me.Cursor = Cursors.WaitCursor
        ColCount = 1
        PageNo = 1
        PrevIndx = -1
        PrintLegend = False
        ' chkPrintCompact is visible only when SchoolType is 2, but its Checked value alone picks
        ' the layout.
        If chkPrintCompact.Checked = True Then
            PrintPOOverviewCompact()
        Else
            PrintPOOverview()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets up a landscape A4 document with fixed margins, lets the user choose a printer, and
    ''' prints; any dialog result other than OK shows a print preview instead.
    ''' </summary>
    Sub PrintPOOverview()
        Dim pd As New Printing.PrintDocument
        ' PrintDocument2_PrintPage is called once per page and uses the form's paging fields to
        ' decide which columns, or the legend, to draw.
        AddHandler pd.PrintPage, AddressOf PrintDocument2_PrintPage
        Dim ppd As New PrintDialog
        Dim DialogResult As DialogResult

        pd.DefaultPageSettings.Landscape = True
        ' Takes the first A4 entry the default printer reports; if none is A4, the printer's
        ' default paper stays.
        For i As Integer = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pd.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        ' PageSettings margins are in hundredths of an inch; these values also line up with the
        ' header rotation offsets in PrintDocument2_PrintPage.
        pd.DefaultPageSettings.Margins.Left = 54
        pd.DefaultPageSettings.Margins.Right = 54
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 50
        'Set the document property of PageSetupDialog1 to pd.
        ppd.Document = pd
        'Show PrintDialog1 as a dialog with printDialog1's ShowDialog() method.
        DialogResult = ppd.ShowDialog()
        ' The dialog may switch to a printer with a different paper list, so A4 is looked up again
        ' in the chosen printer's list.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            For i As Integer = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If pd.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                    pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                    Exit For
                End If
            Next
            pd.Print()
        Else
            ' The preview renders through the same PrintPage handler and the same paging fields.
            Dim prvw As New PrintPreviewDialog
            prvw.Document = pd
            prvw.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Draws one landscape page: a school header, then either a slice of dgvOverview's visible
    ''' columns with all rows, or the legend. Columns 1 to 4 repeat on every page; with all four
    ''' visible, 9 further columns fit per page, since a column is drawn only while ColCount is at
    ''' most PageNo * 13. HasMorePages stays set while columns remain, and once they run out the
    ''' legend page follows if chkIncludeLegend is checked.
    ''' </summary>
    Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'Range
        'Min 13 records to stay in ve portrait A4
        'Max 62 records for detailed grades
        '     77 for simple grades

        'LIST 1 portrait with extensive grading is min 8 max 42
        '     1 landscape with simple grading is min 18 max 46
        ' LIST 2 LANDSCAPE MIN 12 MAX 37

        Dim top As Single = e.MarginBounds.Top, left As Single = e.MarginBounds.Left            'The top and left margin
        Dim x As Integer = 0                    'Rows per page counter
        Dim r As RectangleF                     'Temp. rectangle
        Dim FontSize As Integer = 12            'Initial font size
        Dim DataFont As String = "Arial"

        'EN 'Fonts to be used 
        Dim TextFont10 As New Font(DataFont, 10, FontStyle.Regular)     'Text in table
        Dim HeaderFont12 As New Font(DataFont, 12, FontStyle.Regular)   'Header font
        Dim TitleFont12 As New Font(DataFont, 12, FontStyle.Bold)       'Title font 
        Dim TitleFont14 As New Font(DataFont, 14, FontStyle.Bold)       'Title font 
        Dim TitleFontUlBo14 As New Font(DataFont, 14,
                                     FontStyle.Underline Or FontStyle.Bold)    'Title font bold + underline
        Dim SmallFontUl As New Font(DataFont, FontSize, FontStyle.Underline Or FontStyle.Bold) 'The font used for displaying the title


        'set Paragraph Centered
        Dim sf As New StringFormat(StringFormatFlags.LineLimit)
        ' Text that does not fit a cell is cut at a word boundary with an ellipsis, and LineLimit
        ' hides a partly fitting last line.
        sf.Trimming = StringTrimming.EllipsisWord
        'Page layout variable 
        Dim b As Brush = Brushes.Black   ' Τα γράμματα να εμφανίζονται στον εκτυπωτή μαυρα και όχι γκρι (σκιά)- οδηγιες internet


        ' FUNCTIONS
        'Εύρεση του ονόματος του σχολείου από το Settings και έλεγχος αν είναι Dbnull
        Dim SchoolInfo = (From Settings In Settings_
                         Select SchoolName = Settings.Item("SchoolName"), SchoolYear = Settings.Item("SchoolYear"))

        ' Settings_ rows are copied into a small table only to test whether any row exists and to
        ' read the first one.
        Dim dtSchool As New DataTable
        dtSchool.Columns.Add("SchoolName", Type.GetType("System.String"))
        dtSchool.Columns.Add("SchoolYear", Type.GetType("System.String"))

        For Each school In SchoolInfo
            Dim drSchool As DataRow = dtSchool.NewRow
            drSchool.Item("SchoolName") = school.SchoolName
            drSchool.Item("SchoolYear") = school.SchoolYear
            dtSchool.Rows.Add(drSchool)
        Next

        ' Εύρεση ονοματος Σχολείου και Σχολικής χρονιας
        If dtSchool.Rows.Count = 0 Then
            ' Without a school row nothing is drawn and HasMorePages stays false, so the print job
            ' ends after this call.
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις " &
                   "διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information _
                   , "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(TextFont10, HeaderFont12, TitleFont12, TitleFont14, TitleFontUlBo14, SmallFontUl, sf)
            Exit Sub
        Else
            'Εκτύπωση header στο πάνω μέρος της σελίδας
            left = e.MarginBounds.Left
            sf.Alignment = StringAlignment.Near
            r = New RectangleF(left, top, e.MarginBounds.Width / 2, 22)
            ' Header line: the school name sits in the left half of the margin width, and the
            ' school year is right-aligned in the right half, 22 units high.
            e.Graphics.DrawString(dtSchool.Rows(0)("SchoolName"), TextFont10, b, r, sf)
            left += r.Width
            sf.Alignment = StringAlignment.Far
            r = New RectangleF(left, top, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dtSchool.Rows(0)("SchoolYear"), TextFont10, b, r, sf)
            left += r.Width
            top += r.Height

            ' Όταν το print legend είναι false εκτυπώνω τις επιδόσεις
            If Not PrintLegend Then
                'Εκτύπωση του τίτλου 
                left = e.MarginBounds.Left
                sf.Alignment = StringAlignment.Center
                r = New RectangleF(left, top, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("ΧΑΡΑΚΤΗΡΙΣΜΟΣ ΕΠΙΔΟΣΗΣ ΚΑΙ ΠΑΡΑΤΗΡΗΣΕΙΣ", TitleFontUlBo14, b, r, sf)
                left += r.Width
                top += r.Height

                ' Κατασκευή τυχόν παραλλαγής ονόματος Τμήματος ή Συνδιδασκαλίας.
                If IsNothing(dgvTmSynd.CurrentRow) Then
                    MsgBox("Δεν υπάρχουν αρκετά δεδομένα για να προχωρήσει η εκτύπωση", MsgBoxStyle.Information, "Αδύνατη εκτύπωση")
                    DisposeAll(TextFont10, HeaderFont12, TitleFont12, TitleFont14, TitleFontUlBo14, SmallFontUl, sf)
                    Exit Sub
                Else
                    ' The selection is read at print time; it is the same current row dgvOverview
                    ' was built from.
                    Dim Selection As String = dgvTmSynd.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value
                    left = e.MarginBounds.Left
                    sf.Alignment = StringAlignment.Near
                    ' Το σημερινό τμήμα ή Συνδιδασκαλια
                    r = New RectangleF(left, top, 190, 22)
                    e.Graphics.DrawString("Τμήμα / Συνδιδασκαλία: ", HeaderFont12, b, r, sf)
                    left += r.Width
                    sf.Alignment = StringAlignment.Near
                    r = New RectangleF(left, top, 600, 22)
                    e.Graphics.DrawString(Selection, HeaderFont12, b, r, sf)
                    left += r.Width
                    ' Την σημερινή ημερομηνία

                    sf.Alignment = StringAlignment.Far
                    ' A 600-wide box ending at the right margin holds the right-aligned print
                    ' date, taken from the database server's clock.
                    r = New RectangleF(e.MarginBounds.Width + e.MarginBounds.Left - 600, top, 600, 22)
                    e.Graphics.DrawString("Ημερομηνία εκτύπωσης: " & GetDateTimeFromSQLServer.ToString("dddd, dd MMMM yyyy"), HeaderFont12, b, r, sf)
                    top += r.Height

                    ' Εμφάνιση ονομάτων στηλών
                    Dim k As Integer = top
                    ' j keeps ColCount as it stood at the start of this page, so each data row can
                    ' replay the header's column selection.
                    Dim j As Integer = ColCount
                    left = e.MarginBounds.Left
                    sf.Alignment = StringAlignment.Near
                    sf.LineAlignment = StringAlignment.Center

                    ' Center and rotate the coordinate system 270 degrees.
                    e.Graphics.TranslateTransform(-left - 8, 174 + top)
                    ' The offsets make the rotated header boxes line up with the data cells below.
                    ' A drawing point (x, y) lands at (y - left - 8, 174 + top - x). Example with
                    ' MarginBounds Left 54 and Top 50: the three 22-high lines bring top to 116,
                    ' so the first box starts across at 116 - 54 - 8 = 54 (the left margin) and
                    ' spans down from 116 to 236, a band 120 high.
                    e.Graphics.RotateTransform(270.0F)

                    ' p stays fixed for the whole page, while PrevIndx is overwritten as columns
                    ' are drawn and carries the last index on to the next page.
                    Dim p As Integer = PrevIndx
                    For Each col As DataGridViewColumn In dgvOverview.Columns
                        ' ASSUMNPTION, WE WILL NEVER HAVE MORE THAN ONE PAGE, ALL COLUMNS ON ONE LANDSCAPE PAGE
                        ' SEE LIST 2 above this is the legend page
                        If (col.Visible And ColCount <= PageNo * 13 And col.Index > p) Or (col.Visible And col.Index >= 1 And col.Index <= 4) Then
                            ' In rotated space a box's height becomes its printed width, so 45,
                            ' 150, 150 and 40 match the data cell widths of columns 1 to 4, and 75
                            ' matches every other column.
                            r = New RectangleF(left, top, 120, 75)
                            If col.Index = 1 Then
                                r = New RectangleF(left, top, 120, 45)
                            End If
                            If col.Index = 2 Then
                                r = New RectangleF(left, top, 120, 150)
                            End If
                            If col.Index = 3 Then
                                r = New RectangleF(left, top, 120, 150)
                            End If
                            If col.Index = 4 Then
                                r = New RectangleF(left, top, 120, 40)
                            End If
                            e.Graphics.DrawRectangle(Pens.Black, r.Left, r.Top, r.Width, r.Height)
                            e.Graphics.DrawString(col.HeaderText, HeaderFont12, b, r, sf)
                            top += r.Height
                            ' The leading columns 1 to 4 count toward ColCount too, so each page
                            ' spends 4 of its 13 slots on them. Example: on page 1, ColCount
                            ' reaches 5 after them, and columns are added while it is 5 to 13,
                            ' which is 9 more. Page 2 starts at 14, the leading four take it to
                            ' 18, and 9 more fit up to 26.
                            ColCount += 1
                            PrevIndx = col.Index
                        End If
                    Next

                    e.Graphics.ResetTransform()

                    ' Rows start below the header band: k is where the band starts, and r.Width
                    ' (120 for every header box) is its height on paper.
                    top = k + r.Width

                    ' εμφάνιση Τιμών κελιών.
                    For Each gdvRw As DataGridViewRow In dgvOverview.Rows
                        left = e.MarginBounds.Left
                        ' Restoring ColCount for each row makes that row pick exactly the columns
                        ' the header picked.
                        ColCount = j

                        For Each col As DataGridViewColumn In dgvOverview.Columns
                            ' The same test as in the header loop keeps cells and headers in step.
                            If (col.Visible And ColCount <= PageNo * 13 And col.Index > p) Or (col.Visible And col.Index >= 1 And col.Index <= 4) Then
                                sf.Alignment = StringAlignment.Near
                                r = New RectangleF(left, top, 75, 20)
                                If col.Index = 1 Then
                                    r = New RectangleF(left, top, 45, 20)
                                End If
                                If col.Index = 2 Then
                                    r = New RectangleF(left, top, 150, 20)
                                End If
                                If col.Index = 3 Then
                                    r = New RectangleF(left, top, 150, 20)
                                End If
                                If col.Index = 4 Then
                                    r = New RectangleF(left, top, 40, 20)
                                End If
                                e.Graphics.DrawRectangle(Pens.Black, r.Left, r.Top, r.Width, r.Height)
                                ' DBNull cells print as empty text.
                                e.Graphics.DrawString(If(IsDBNull(gdvRw.Cells(col.Name).Value), "", gdvRw.Cells(col.Name).Value), HeaderFont12, b, r, sf)
                                left += r.Width
                                ColCount += 1
                            End If
                        Next
                        ' Each row is 20 high; every grid row is drawn on every page, because
                        ' paging splits only columns.
                        top += r.Height
                    Next
                    ' The page number goes in a 30-wide box at the bottom right, just below the
                    ' margin area.
                    r = New RectangleF(e.MarginBounds.Right - 30, e.MarginBounds.Bottom, 30, 20)
                    e.Graphics.DrawString(PageNo, HeaderFont12, b, r, sf)
                    left += r.Width
                    ' More pages follow only while the last drawn column is not the grid's last
                    ' one and this page used its full quota. Example: with 20 columns, page 1
                    ' stops at index 13 with ColCount 14, and 14 >= 13, so page 2 follows.
                    If PrevIndx < dgvOverview.Columns.Count - 1 Then
                        If ColCount >= PageNo * 13 Then
                            e.HasMorePages = True
                            PageNo += 1
                        End If
                    End If
                End If
            Else
                'Εκτύπωση του τίτλου 
                sf.LineAlignment = StringAlignment.Center
                left = e.MarginBounds.Left
                sf.Alignment = StringAlignment.Center
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.DrawString("ΧΑΡΑΚΤΗΡΙΣΜΟΣ ΕΠΙΔΟΣΗΣ ΚΑΙ ΠΑΡΑΤΗΡΗΣΕΙΣ - ΥΠΟΜΝΗΜΑ", TitleFontUlBo14, b, r, sf)
                left += r.Width
                top += r.Height

                ' Εντοπίζει ποιές από τις πεντε παραμέτρους του κεφαλαίου Επίδοσης είναι ενεργοποιημένες
                ' και τις εμφανίζει στο υπόμνημα.
                Dim GradeChoicesKey As Integer = 2
                ' The legend reads the grade-set key from Settings again, defaulting to 2 on NULL,
                ' the same rule LoadData uses for the on-screen labels.
                Dim sql_key As String = "SELECT PO_GradeChoices_Key FROM Settings"
                Dim dt_key As DataTable
                dt_key = RunSqlAccessR(sql_key, -10, 0)
                If Not IsDBNull(dt_key.Rows(0).Item("PO_GradeChoices_Key")) Then
                    GradeChoicesKey = dt_key.Rows(0).Item("PO_GradeChoices_Key")
                End If
                top += r.Height
                left = e.MarginBounds.Left
                ' A 90-high frame encloses the 30-high title and up to two 30-high rows of three
                ' grade entries.
                r = New RectangleF(left, top, e.MarginBounds.Width, 90)
                e.Graphics.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)

                sf.Alignment = StringAlignment.Center
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.DrawString("ΕΠΙΔΟΣΗ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                For Each kvp In PO_GradeChoices
                    If kvp.Key = GradeChoicesKey Then
                        ' x numbers the non-empty entries from 1; entries 1 to 3 form the first
                        ' row and 4 to 6 the second. Each entry takes a third of the width (2/9
                        ' for the key, 1/9 for the value), and odd-numbered entries get a light
                        ' grey background. A seventh or later entry matches no Case and is not
                        ' drawn.
                        x = 1
                        For Each kvp1 In kvp.Value
                            If kvp1.Value <> "" Then
                                Select Case x
                                    Case 1
                                        ' Εισαγωγή Τίτλων Αποτίμησης
                                        left = e.MarginBounds.Left
                                        sf.Alignment = StringAlignment.Near
                                        r = New RectangleF(left, top, e.MarginBounds.Width / 3, 30)
                                        e.Graphics.FillRectangle(Brushes.LightGray, r)
                                        r = New RectangleF(left, top, 2 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Key, TitleFont12, b, r, sf)
                                        left += r.Width
                                        r = New RectangleF(left, top, 1 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Value, TitleFont12, b, r, sf)
                                        left += r.Width
                                    Case 2
                                        ' Εισαγωγή Περιγραφών Αποτίμησης
                                        r = New RectangleF(left, top, 2 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Key, TitleFont12, b, r, sf)
                                        left += r.Width
                                        r = New RectangleF(left, top, 1 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Value, TitleFont12, b, r, sf)
                                        left += r.Width
                                    Case 3
                                        ' Εισαγωγή Τίτλων Αποτίμησης
                                        r = New RectangleF(left, top, e.MarginBounds.Width / 3, 30)
                                        e.Graphics.FillRectangle(Brushes.LightGray, r)
                                        r = New RectangleF(left, top, 2 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Key, TitleFont12, b, r, sf)
                                        left += r.Width
                                        r = New RectangleF(left, top, 1 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Value, TitleFont12, b, r, sf)
                                        left += r.Width
                                        ' Entries 3 and 6 end a row, so top moves down 30 after
                                        ' them.
                                        top += r.Height
                                    Case 4
                                        ' Εισαγωγή Τίτλων Αποτίμησης
                                        left = e.MarginBounds.Left
                                        sf.Alignment = StringAlignment.Near
                                        r = New RectangleF(left, top, 2 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Key, TitleFont12, b, r, sf)
                                        left += r.Width
                                        r = New RectangleF(left, top, 1 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Value, TitleFont12, b, r, sf)
                                        left += r.Width
                                    Case 5
                                        ' Εισαγωγή Τίτλων Αποτίμησης
                                        r = New RectangleF(left, top, e.MarginBounds.Width / 3, 30)
                                        e.Graphics.FillRectangle(Brushes.LightGray, r)
                                        r = New RectangleF(left, top, 2 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Key, TitleFont12, b, r, sf)
                                        left += r.Width
                                        r = New RectangleF(left, top, 1 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Value, TitleFont12, b, r, sf)
                                        left += r.Width
                                    Case 6
                                        ' Εισαγωγή Περιγραφών Αποτίμησης
                                        r = New RectangleF(left, top, 2 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Key, TitleFont12, b, r, sf)
                                        left += r.Width
                                        r = New RectangleF(left, top, 1 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Value, TitleFont12, b, r, sf)
                                        left += r.Width
                                        top += r.Height
                                End Select
                                x += 1
                            End If
                        Next
                    End If
                Next

                ' Παρατηρήσεις
                top += r.Height
                left = e.MarginBounds.Left
                ' The 330 height fits the 30-high title plus ten 30-high remark rows, Π01 to Π10;
                ' odd-numbered rows are shaded.
                r = New RectangleF(left, top, e.MarginBounds.Width, 330)
                e.Graphics.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)

                sf.Alignment = StringAlignment.Center
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.DrawString("ΠΑΡΑΤΗΡΗΣΕΙΣ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                sf.Alignment = StringAlignment.Near
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.FillRectangle(Brushes.LightGray, r)
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π01:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΚΑΤΑΒΑΛΛΕΙ ΠΟΛΛΗ ΠΡΟΣΠΑΘΕΙΑ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π02:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΚΑΤΑΒΑΛΛΕΙ ΙΚΑΝΟΠΟΙΗΤΙΚΗ ΠΡΟΣΠΑΘΕΙΑ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.FillRectangle(Brushes.LightGray, r)
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π03:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΧΡΕΙΑΖΕΤΑΙ ΜΕΓΑΛΥΤΕΡΗ ΠΡΟΣΠΑΘΕΙΑ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π04:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΔΕΙΧΝΕΙ ΒΕΛΤΙΩΣΗ ΣΤΗΝ ΕΠΙΔΟΣΗ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.FillRectangle(Brushes.LightGray, r)
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π05:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΔΕΙΧΝΕΙ ΚΑΜΨΗ ΣΤΗΝ ΕΠΙΔΟΣΗ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height


                left = e.MarginBounds.Left
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π06:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΧΡΕΙΑΖΕΤΑΙ ΜΕΓΑΛΥΤΕΡΟ ΕΝΔΙΑΦΕΡΟΝ ΚΑΙ ΣΥΜΜΕΤΟΧΗ ΣΤΟ ΜΑΘΗΜΑ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.FillRectangle(Brushes.LightGray, r)
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π07:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΑΠΑΙΤΕΙΤΑΙ ΚΑΛΥΤΕΡΗ ΠΡΟΕΤΟΙΜΑΣΙΑ ΣΤΟ ΣΠΙΤΙ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π08:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΣΕ ΣΥΓΚΡΙΣΗ ΜΕ ΤΗΝ ΠΡΟΦΟΡΙΚΗ Η ΕΠΙΔΟΣΗ ΤΟΥ ΣΤΗ ΓΡΑΠΤΗ ΕΞΕΤΑΣΗ ΣΥΝΗΘΩΣ ΕΙΝΑΙ " &
                                      "ΜΕΙΩΜΕΝΗ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.FillRectangle(Brushes.LightGray, r)
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π09:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΧΡΕΙΑΖΕΤΑΙ ΒΕΛΤΙΩΣΗ ΣΤΗ ΣΥΜΠΕΡΙΦΟΡΑ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π10:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΔΕ ΦΕΡΝΕΙ ΣΤΟΛΗ ΓΥΜΝΑΣΤΙΚΗΣ, ΑΠΑΡΑΙΤΗΤΑ ΟΡΓΑΝΑ Κ.Τ.Λ.", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

            End If

            ' Runs after either branch. When no further data page was requested and the legend is
            ' wanted, one extra page is requested, and PrintLegend switches that next call to the
            ' legend branch. Once PrintLegend is true this test fails, so the legend prints once.
            If Not e.HasMorePages And Not PrintLegend Then
                If chkIncludeLegend.Checked = True Then
                    PrintLegend = True
                    e.HasMorePages = True
                End If
            End If


        End If 'ΕΛΕΓΧΟΣ ΟΤΙ ΕΧΟΥΝ ΚΑΤΑΧΩΡΗΘΕΙ SchoolName και SchoolYear
        ' Fonts and the string format are created on every page call and handed to DisposeAll on
        ' each exit path.
        DisposeAll(TextFont10, HeaderFont12, TitleFont12, TitleFont14, TitleFontUlBo14, SmallFontUl, sf)

    End Sub 'sub printdocument_paint

    ''' <summary>
    ''' Same set-up as PrintPOOverview, but with PrintDocument3_PrintPage and without forcing
    ''' landscape, so the printer's default orientation applies.
    ''' </summary>
    Sub PrintPOOverviewCompact()
        Dim pd As New Printing.PrintDocument
        AddHandler pd.PrintPage, AddressOf PrintDocument3_PrintPage
        Dim ppd As New PrintDialog
        Dim DialogResult As DialogResult

        For i As Integer = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pd.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        pd.DefaultPageSettings.Margins.Left = 54
        pd.DefaultPageSettings.Margins.Right = 54
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 50
        'Set the document property of PageSetupDialog1 to pd.
        ppd.Document = pd
        'Show PrintDialog1 as a dialog with printDialog1's ShowDialog() method.
        DialogResult = ppd.ShowDialog()
        If DialogResult = Windows.Forms.DialogResult.OK Then
            For i As Integer = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If pd.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                    pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                    Exit For
                End If
            Next
            pd.Print()
        Else
            Dim prvw As New PrintPreviewDialog
            prvw.Document = pd
            prvw.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Compact variant of PrintDocument2_PrintPage. It drops the AM, Όνομα and Τμήμα columns and
    ''' prints the surname with the first-name initial. It uses 10-point text, 31-wide subject cells
    ''' and 33-high rows, with a per-page limit of 22, so with the surname visible each page holds
    ''' the surname plus 21 subject columns.
    ''' </summary>
    Sub PrintDocument3_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'Range
        'Min 13 records to stay in ve portrait A4
        'Max 62 records for detailed grades
        '     77 for simple grades

        'LIST 1 portrait with extensive grading is min 8 max 42
        '     1 landscape with simple grading is min 18 max 46
        ' LIST 2 LANDSCAPE MIN 12 MAX 37

        Dim top As Single = e.MarginBounds.Top, left As Single = e.MarginBounds.Left            'The top and left margin
        Dim x As Integer = 0                    'Rows per page counter
        Dim r As RectangleF                     'Temp. rectangle
        Dim FontSize As Integer = 12            'Initial font size
        Dim DataFont As String = "Arial"

        'EN 'Fonts to be used 
        Dim TextFont10 As New Font(DataFont, 10, FontStyle.Regular)     'Text in table
        Dim HeaderFont12 As New Font(DataFont, 12, FontStyle.Regular)   'Header font
        Dim TitleFont12 As New Font(DataFont, 12, FontStyle.Bold)       'Title font 
        Dim TitleFont14 As New Font(DataFont, 14, FontStyle.Bold)       'Title font 
        Dim TitleFontUlBo14 As New Font(DataFont, 14,
                                     FontStyle.Underline Or FontStyle.Bold)    'Title font bold + underline
        Dim SmallFontUl As New Font(DataFont, FontSize, FontStyle.Underline Or FontStyle.Bold) 'The font used for displaying the title


        'set Paragraph Centered
        Dim sf As New StringFormat(StringFormatFlags.LineLimit)
        sf.Trimming = StringTrimming.EllipsisWord
        'Page layout variable 
        Dim b As Brush = Brushes.Black   ' Τα γράμματα να εμφανίζονται στον εκτυπωτή μαυρα και όχι γκρι (σκιά)- οδηγιες internet


        ' FUNCTIONS
        'Εύρεση του ονόματος του σχολείου από το Settings και έλεγχος αν είναι Dbnull
        Dim SchoolInfo = (From Settings In Settings_
                         Select SchoolName = Settings.Item("SchoolName"), SchoolYear = Settings.Item("SchoolYear"))

        Dim dtSchool As New DataTable
        dtSchool.Columns.Add("SchoolName", Type.GetType("System.String"))
        dtSchool.Columns.Add("SchoolYear", Type.GetType("System.String"))

        For Each school In SchoolInfo
            Dim drSchool As DataRow = dtSchool.NewRow
            drSchool.Item("SchoolName") = school.SchoolName
            drSchool.Item("SchoolYear") = school.SchoolYear
            dtSchool.Rows.Add(drSchool)
        Next

        ' Εύρεση ονοματος Σχολείου και Σχολικής χρονιας
        If dtSchool.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις " &
                   "διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information _
                   , "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(TextFont10, HeaderFont12, TitleFont12, TitleFont14, TitleFontUlBo14, SmallFontUl, sf)
            Exit Sub
        Else
            'Εκτύπωση header στο πάνω μέρος της σελίδας
            left = e.MarginBounds.Left
            sf.Alignment = StringAlignment.Near
            r = New RectangleF(left, top, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString(dtSchool.Rows(0)("SchoolName"), TextFont10, b, r, sf)
            left += r.Width
            sf.Alignment = StringAlignment.Far
            r = New RectangleF(left, top, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dtSchool.Rows(0)("SchoolYear"), TextFont10, b, r, sf)
            left += r.Width
            top += r.Height

            ' Όταν το print legend είναι false εκτυπώνω τις επιδόσεις
            If Not PrintLegend Then
                'Εκτύπωση του τίτλου 
                left = e.MarginBounds.Left
                sf.Alignment = StringAlignment.Center
                r = New RectangleF(left, top, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("ΧΑΡΑΚΤΗΡΙΣΜΟΣ ΕΠΙΔΟΣΗΣ ΚΑΙ ΠΑΡΑΤΗΡΗΣΕΙΣ", TitleFontUlBo14, b, r, sf)
                left += r.Width
                top += r.Height

                ' Κατασκευή τυχόν παραλλαγής ονόματος Τμήματος ή Συνδιδασκαλίας.
                If IsNothing(dgvTmSynd.CurrentRow) Then
                    MsgBox("Δεν υπάρχουν αρκετά δεδομένα για να προχωρήσει η εκτύπωση", MsgBoxStyle.Information, "Αδύνατη εκτύπωση")
                    DisposeAll(TextFont10, HeaderFont12, TitleFont12, TitleFont14, TitleFontUlBo14, SmallFontUl, sf)
                    Exit Sub
                Else
                    Dim Selection As String = dgvTmSynd.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value
                    left = e.MarginBounds.Left
                    sf.Alignment = StringAlignment.Near
                    ' Το σημερινό τμήμα ή Συνδιδασκαλια
                    r = New RectangleF(left, top, 190, 22)
                    e.Graphics.DrawString("Τμήμα / Συνδιδασκαλία: ", HeaderFont12, b, r, sf)
                    left += r.Width
                    sf.Alignment = StringAlignment.Near
                    r = New RectangleF(left, top, 600, 22)
                    e.Graphics.DrawString(Selection, HeaderFont12, b, r, sf)
                    left += r.Width
                    ' Την σημερινή ημερομηνία
                    sf.Alignment = StringAlignment.Far
                    r = New RectangleF(e.MarginBounds.Width + e.MarginBounds.Left - 600, top, 600, 22)
                    e.Graphics.DrawString("Ημερομηνία εκτύπωσης: " & GetDateTimeFromSQLServer.ToString("dddd, dd MMMM yyyy"), HeaderFont12, b, r, sf)
                    top += r.Height

                    ' Εμφάνιση ονομάτων στηλών
                    Dim k As Integer = top
                    Dim j As Integer = ColCount
                    left = e.MarginBounds.Left
                    sf.Alignment = StringAlignment.Near
                    sf.LineAlignment = StringAlignment.Center

                    ' Center and rotate the coordinate system 270 degrees.
                    e.Graphics.TranslateTransform(-left - 8, 174 + top)
                    e.Graphics.RotateTransform(270.0F)

                    Dim p As Integer = PrevIndx
                    For Each col As DataGridViewColumn In dgvOverview.Columns
                        ' ASSUMNPTION, WE WILL NEVER HAVE MORE THAN ONE PAGE, ALL COLUMNS ON ONE LANDSCAPE PAGE
                        ' SEE LIST 2 above this is the legend page
                        If col.Name <> "AM" And col.Name <> "Όνομα" And col.Name <> "Τμήμα" Then
                            ' The name filter runs before the page test, so the excluded columns
                            ' neither draw nor use ColCount slots.
                            If (col.Visible And ColCount <= PageNo * 22 And col.Index > p) Or (col.Visible And col.Index >= 1 And col.Index <= 4) Then

                                r = New RectangleF(left, top, 120, 31)
                                If col.Index = 1 Then
                                    r = New RectangleF(left, top, 120, 45)
                                End If
                                If col.Index = 2 Then
                                    r = New RectangleF(left, top, 120, 100)
                                End If
                                If col.Index = 3 Then
                                    ' The index 1, 3 and 4 boxes belong to AM, Όνομα and Τμήμα,
                                    ' which the name test above already excludes.
                                    r = New RectangleF(left, top, 120, 0)
                                End If
                                If col.Index = 4 Then
                                    r = New RectangleF(left, top, 120, 40)
                                End If
                                e.Graphics.DrawRectangle(Pens.Black, r.Left, r.Top, r.Width, r.Height)
                                e.Graphics.DrawString(col.HeaderText, TextFont10, b, r, sf)
                                top += r.Height
                                ColCount += 1
                                PrevIndx = col.Index
                            End If

                        End If
                    Next

                    e.Graphics.ResetTransform()

                    ' As in the full layout, r.Width is 120 for every header box and gives the
                    ' header band height.
                    top = k + r.Width

                    ' εμφάνιση Τιμών κελιών.
                    For Each gdvRw As DataGridViewRow In dgvOverview.Rows
                        left = e.MarginBounds.Left
                        ColCount = j
                        For Each col As DataGridViewColumn In dgvOverview.Columns
                            If col.Name <> "AM" And col.Name <> "Όνομα" And col.Name <> "Τμήμα" Then
                                If (col.Visible And ColCount <= PageNo * 22 And col.Index > p) Or (col.Visible And col.Index >= 1 And col.Index <= 4) Then
                                    sf.Alignment = StringAlignment.Near
                                    r = New RectangleF(left, top, 31, 33)
                                    If col.Index = 1 Then
                                        r = New RectangleF(left, top, 45, 33)
                                    End If
                                    If col.Index = 2 Then
                                        r = New RectangleF(left, top, 100, 33)
                                    End If
                                    If col.Index = 3 Then
                                        r = New RectangleF(left, top, 0, 33)
                                    End If
                                    If col.Index = 4 Then
                                        r = New RectangleF(left, top, 40, 33)
                                    End If
                                    Dim CellValue As String = If(IsDBNull(gdvRw.Cells(col.Name).Value), "", gdvRw.Cells(col.Name).Value)
                                    ' Appends a space, the first letter of the first name and a
                                    ' period; for example, 'Surname' becomes 'Surname N.'.
                                    If col.Name = "Επίθετο" Then
                                        CellValue += " " & Strings.Left(gdvRw.Cells("Όνομα").Value, 1) & "."
                                    End If
                                    e.Graphics.DrawRectangle(Pens.Black, r.Left, r.Top, r.Width, r.Height)
                                    e.Graphics.DrawString(CellValue, TextFont10, b, r, sf)
                                    left += r.Width
                                    ColCount += 1
                                End If
                            End If
                        Next
                        ' Rows are 33 high in the compact layout.
                        top += r.Height
                    Next

                    r = New RectangleF(e.MarginBounds.Right - 30, e.MarginBounds.Bottom, 30, 20)
                    e.Graphics.DrawString(PageNo, HeaderFont12, b, r, sf)
                    left += r.Width
                    ' Same continuation rule as the full layout, with 22 per page. Example:
                    ' surname plus 30 subjects (indexes 5 to 34). Page 1 ends at index 25 with
                    ' ColCount 23 >= 22, so page 2 follows and prints the remaining 9 subjects,
                    ' ending at ColCount 33, below 44, so no third page.
                    If PrevIndx < dgvOverview.Columns.Count - 1 Then
                        If ColCount >= PageNo * 22 Then
                            e.HasMorePages = True
                            PageNo += 1
                        End If
                    End If
                End If
            Else
                'Εκτύπωση του τίτλου 
                sf.LineAlignment = StringAlignment.Center
                left = e.MarginBounds.Left
                sf.Alignment = StringAlignment.Center
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.DrawString("ΧΑΡΑΚΤΗΡΙΣΜΟΣ ΕΠΙΔΟΣΗΣ ΚΑΙ ΠΑΡΑΤΗΡΗΣΕΙΣ - ΥΠΟΜΝΗΜΑ", TitleFontUlBo14, b, r, sf)
                left += r.Width
                top += r.Height

                ' Εντοπίζει ποιές από τις πεντε παραμέτρους του κεφαλαίου Επίδοσης είναι ενεργοποιημένες
                ' και τις εμφανίζει στο υπόμνημα.
                Dim GradeChoicesKey As Integer = 2
                Dim sql_key As String = "SELECT PO_GradeChoices_Key FROM Settings"
                Dim dt_key As DataTable
                ' Same key lookup and NULL default as the full layout's legend.
                dt_key = RunSqlAccessR(sql_key, -10, 0)
                If Not IsDBNull(dt_key.Rows(0).Item("PO_GradeChoices_Key")) Then
                    GradeChoicesKey = dt_key.Rows(0).Item("PO_GradeChoices_Key")
                End If
                top += r.Height
                left = e.MarginBounds.Left
                r = New RectangleF(left, top, e.MarginBounds.Width, 90)
                e.Graphics.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)

                sf.Alignment = StringAlignment.Center
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.DrawString("ΕΠΙΔΟΣΗ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                ' Same six-slot grid of grade entries as in PrintDocument2_PrintPage.
                For Each kvp In PO_GradeChoices
                    If kvp.Key = GradeChoicesKey Then
                        x = 1
                        For Each kvp1 In kvp.Value
                            If kvp1.Value <> "" Then
                                Select Case x
                                    Case 1
                                        ' Εισαγωγή Τίτλων Αποτίμησης
                                        left = e.MarginBounds.Left
                                        sf.Alignment = StringAlignment.Near
                                        r = New RectangleF(left, top, e.MarginBounds.Width / 3, 30)
                                        e.Graphics.FillRectangle(Brushes.LightGray, r)
                                        r = New RectangleF(left, top, 2 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Key, TitleFont12, b, r, sf)
                                        left += r.Width
                                        r = New RectangleF(left, top, 1 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Value, TitleFont12, b, r, sf)
                                        left += r.Width
                                    Case 2
                                        ' Εισαγωγή Περιγραφών Αποτίμησης
                                        r = New RectangleF(left, top, 2 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Key, TitleFont12, b, r, sf)
                                        left += r.Width
                                        r = New RectangleF(left, top, 1 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Value, TitleFont12, b, r, sf)
                                        left += r.Width
                                    Case 3
                                        ' Εισαγωγή Τίτλων Αποτίμησης
                                        r = New RectangleF(left, top, e.MarginBounds.Width / 3, 30)
                                        e.Graphics.FillRectangle(Brushes.LightGray, r)
                                        r = New RectangleF(left, top, 2 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Key, TitleFont12, b, r, sf)
                                        left += r.Width
                                        r = New RectangleF(left, top, 1 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Value, TitleFont12, b, r, sf)
                                        left += r.Width
                                        top += r.Height
                                    Case 4
                                        ' Εισαγωγή Τίτλων Αποτίμησης
                                        left = e.MarginBounds.Left
                                        sf.Alignment = StringAlignment.Near
                                        r = New RectangleF(left, top, 2 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Key, TitleFont12, b, r, sf)
                                        left += r.Width
                                        r = New RectangleF(left, top, 1 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Value, TitleFont12, b, r, sf)
                                        left += r.Width
                                    Case 5
                                        ' Εισαγωγή Τίτλων Αποτίμησης
                                        r = New RectangleF(left, top, e.MarginBounds.Width / 3, 30)
                                        e.Graphics.FillRectangle(Brushes.LightGray, r)
                                        r = New RectangleF(left, top, 2 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Key, TitleFont12, b, r, sf)
                                        left += r.Width
                                        r = New RectangleF(left, top, 1 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Value, TitleFont12, b, r, sf)
                                        left += r.Width
                                    Case 6
                                        ' Εισαγωγή Περιγραφών Αποτίμησης
                                        r = New RectangleF(left, top, 2 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Key, TitleFont12, b, r, sf)
                                        left += r.Width
                                        r = New RectangleF(left, top, 1 * e.MarginBounds.Width / 9, 30)
                                        e.Graphics.DrawString(kvp1.Value, TitleFont12, b, r, sf)
                                        left += r.Width
                                        top += r.Height
                                End Select
                                x += 1
                            End If
                        Next
                    End If
                Next

                ' Παρατηρήσεις
                top += r.Height
                left = e.MarginBounds.Left
                ' 360 instead of 330 because the Π08 row below is 60 high, letting its longer text
                ' wrap.
                r = New RectangleF(left, top, e.MarginBounds.Width, 360)
                e.Graphics.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)

                sf.Alignment = StringAlignment.Center
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.DrawString("ΠΑΡΑΤΗΡΗΣΕΙΣ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                sf.Alignment = StringAlignment.Near
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.FillRectangle(Brushes.LightGray, r)
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π01:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΚΑΤΑΒΑΛΛΕΙ ΠΟΛΛΗ ΠΡΟΣΠΑΘΕΙΑ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π02:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΚΑΤΑΒΑΛΛΕΙ ΙΚΑΝΟΠΟΙΗΤΙΚΗ ΠΡΟΣΠΑΘΕΙΑ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.FillRectangle(Brushes.LightGray, r)
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π03:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΧΡΕΙΑΖΕΤΑΙ ΜΕΓΑΛΥΤΕΡΗ ΠΡΟΣΠΑΘΕΙΑ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π04:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΔΕΙΧΝΕΙ ΒΕΛΤΙΩΣΗ ΣΤΗΝ ΕΠΙΔΟΣΗ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.FillRectangle(Brushes.LightGray, r)
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π05:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΔΕΙΧΝΕΙ ΚΑΜΨΗ ΣΤΗΝ ΕΠΙΔΟΣΗ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π06:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΧΡΕΙΑΖΕΤΑΙ ΜΕΓΑΛΥΤΕΡΟ ΕΝΔΙΑΦΕΡΟΝ ΚΑΙ ΣΥΜΜΕΤΟΧΗ ΣΤΟ ΜΑΘΗΜΑ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.FillRectangle(Brushes.LightGray, r)
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π07:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΑΠΑΙΤΕΙΤΑΙ ΚΑΛΥΤΕΡΗ ΠΡΟΕΤΟΙΜΑΣΙΑ ΣΤΟ ΣΠΙΤΙ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π08:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 60)
                e.Graphics.DrawString("ΣΕ ΣΥΓΚΡΙΣΗ ΜΕ ΤΗΝ ΠΡΟΦΟΡΙΚΗ Η ΕΠΙΔΟΣΗ ΤΟΥ ΣΤΗ ΓΡΑΠΤΗ ΕΞΕΤΑΣΗ ΣΥΝΗΘΩΣ ΕΙΝΑΙ " &
                                      "ΜΕΙΩΜΕΝΗ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, e.MarginBounds.Width, 30)
                e.Graphics.FillRectangle(Brushes.LightGray, r)
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π09:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΧΡΕΙΑΖΕΤΑΙ ΒΕΛΤΙΩΣΗ ΣΤΗ ΣΥΜΠΕΡΙΦΟΡΑ", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

                left = e.MarginBounds.Left
                r = New RectangleF(left, top, 45, 30)
                e.Graphics.DrawString("Π10:", TitleFont12, b, r, sf)
                left += r.Width
                r = New RectangleF(left, top, e.MarginBounds.Width - r.Width, 30)
                e.Graphics.DrawString("ΔΕ ΦΕΡΝΕΙ ΣΤΟΛΗ ΓΥΜΝΑΣΤΙΚΗΣ, ΑΠΑΡΑΙΤΗΤΑ ΟΡΓΑΝΑ Κ.Τ.Λ.", TitleFont12, b, r, sf)
                left += r.Width
                top += r.Height

            End If

            ' Same legend hand-off as in PrintDocument2_PrintPage.
            If Not e.HasMorePages And Not PrintLegend Then
                If chkIncludeLegend.Checked = True Then
                    PrintLegend = True
                    e.HasMorePages = True
                End If
            End If


        End If 'ΕΛΕΓΧΟΣ ΟΤΙ ΕΧΟΥΝ ΚΑΤΑΧΩΡΗΘΕΙ SchoolName και SchoolYear
        DisposeAll(TextFont10, HeaderFont12, TitleFont12, TitleFont14, TitleFontUlBo14, SmallFontUl, sf)

    End Sub 'sub printdocument_paint

    ''' <summary>
    ''' Reloading re-queries the TmSynd list, which in turn rebuilds dgvOverview through
    ''' SelectionChanged.
    ''' </summary>
    Private Sub ChkShowAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAll.CheckedChanged
        LoadData()
    End Sub

    ''' <summary>
    ''' Builds the column-visibility popup once at load: the list box is wrapped in a
    ''' ToolStripControlHost so that the ToolStripDropDown can show it.
    ''' </summary>
    Private Sub DataGridViewColumnSelector()
        ' A single click toggles an item instead of first selecting it.
        mCheckedListBox.CheckOnClick = True

        ' Handle the ItemCheck event to show/hide columns as they are checked/unchecked
        AddHandler mCheckedListBox.ItemCheck, AddressOf MCheckedListBox_ItemCheck

        ' Hacking required hereafter to make the CheckedListBox look like a drop down and no focus rectangle on the Checkboxes
        Dim mToolStripControlHost = New ToolStripControlHost(mCheckedListBox)

        ' Add margin and padding to give the CheckedListBox the look of the ToolStripDropDown
        mToolStripControlHost.Padding = Padding.Empty
        ' Zero padding and margin on the host and the popup let the list fill the drop-down edge
        ' to edge.
        mToolStripControlHost.Margin = Padding.Empty
        mToolStripControlHost.AutoSize = False
        mPopup.Padding = Padding.Empty

        ' Now add the control to the dropdown
        mPopup.Items.Add(mToolStripControlHost)
    End Sub

    ''' <summary>
    ''' Only a right-click on the top-left corner cell, where the row and column indexes are both
    ''' -1, opens the popup.
    ''' </summary>
    Private Sub DgvOverview_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvOverview.CellMouseClick
        If e.Button = MouseButtons.Right And e.RowIndex = -1 And e.ColumnIndex = -1 Then
            ' Clear the Checked list each time we show the items
            mCheckedListBox.Items.Clear()
            ' The list is rebuilt each time from the current columns, hidden StudentID included,
            ' each item checked when its column is visible; item i corresponds to column i.
            For Each col As DataGridViewColumn In dgvOverview.Columns
                mCheckedListBox.Items.Add(col.HeaderText, col.Visible)
            Next
            ' Set the size of the control
            Dim Height As Integer = (mCheckedListBox.Items.Count * 16) + 7
            ' 16 units per item plus 7; for example, 8 columns give 135.
            mCheckedListBox.Height = Height
            mCheckedListBox.Width = 200
            ' The popup opens at the click point, converted from grid to screen coordinates.
            mPopup.Show(dgvOverview.PointToScreen(New Point(e.X, e.Y)))
        End If
    End Sub

    Private Sub MCheckedListBox_ItemCheck(sender As Object, e As ItemCheckEventArgs)
        ' ItemCheck fires before the check state changes, so e.NewValue is the state to apply;
        ' e.Index maps straight to a column index because items were added in column order.
        dgvOverview.Columns(e.Index).Visible = e.NewValue = CheckState.Checked
    End Sub
End Class
