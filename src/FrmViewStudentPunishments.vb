' Shows a browser of classes, their students and each student's recorded offences and punishments,
' and prints a per-student conduct report. LoadData fills the class grid according to the user's
' privilege level and preselects the class of the student given to the constructor.
' DgvClasses_SelectionChanged then fills the student grid, and DgvStudents_SelectionChanged fills
' the punishment grid. Each handler is detached while its grid is rebound and then called once by
' hand. Rows with offences saved with ofPun_SavedTemp=0 are painted red, and printing runs through
' PrintDSM and PrintDocument2_PrintPage, which share CurrPage and LastRecord to split a student's
' rows over pages.
Imports System.Drawing.Printing
Public Class FrmViewStudentPunishments
    ''' <summary>
    ''' Picks which class and student are preselected. A value of -1 matches nothing, so the first
    ''' class is used, and 0 makes DgvClasses_SelectionChanged adopt the first student of the loaded
    ''' class. Only that handler changes it; picking a student does not.
    ''' </summary>
    Private StudentID As Integer = -1
    ''' <summary>
    ''' When True the class grid lists every class. It is set by the caller, and LoadData forces it
    ''' to True for any non-zero privilege value up to 3.
    ''' </summary>
    Private AllowViewAll As Boolean = False
    Private ViewAll As Boolean = False
    ''' <summary>
    ''' Makes the administrator question in LoadData appear only once per form, even though LoadData
    ''' runs again after each offence edit; ViewAll keeps the answer.
    ''' </summary>
    Private ViewAll_Answered As Boolean = False
    Sub New(OffID As String, AllVA As Boolean)
        InitializeComponent()
        StudentID = CInt(OffID)
        AllowViewAll = AllVA
    End Sub

    Private Sub FrmViewStudentPunishments_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' LoadData can close the form during Load when the user has no classes.
        LoadData()
        MyModule.SetSelect(Me)
    End Sub

    Private Sub LoadData()
        Dim strSql As String
        Dim dtTable As DataTable
        Me.Cursor = Cursors.WaitCursor
        Dim P As Integer = MyModule.UserPrivilages()
        ' Privilege 0 gets a one-time choice, and answering No widens the list to every class
        ' through ViewAll. Any other value up to 3 gets every class without being asked.
        If P = 0 Then
            If Not ViewAll And Not ViewAll_Answered Then
                If MsgBox("Ως διαχειριστής μπορείτε να δείτε όλα τα τμήματα ή μόνο τα τμήματα για τα οποία έχετε την υπευθυνότητα." + vbCrLf + "Θέλετε να δείτε μόνο τα τμήματα για τα οποία έχετε την υπευθυνότητα;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαχειριστής") = MsgBoxResult.No Then ViewAll = True
                ViewAll_Answered = True
            End If
        Else
            If P <= 3 Then AllowViewAll = True
        End If

        ' The full list holds every distinct non-empty class of students that have StudentChoices
        ' rows. The restricted list holds classes from approved tblExtraDuties rows of types 2, 3
        ' or 5 for the current teacher, with single quotes doubled inside the SQL literal.
        If AllowViewAll Or ViewAll Then
            strSql = "SELECT DISTINCT([Class]) AS Τμήμα FROM [Students] Join StudentChoices ON Students.StudentID=StudentChoices.StudentID WHERE Class<>'' ORDER BY Class"
        Else
            strSql = "Select DISTINCT([dtClass]) AS Τμήμα FROM tblExtraDuties WHERE dtApproved=1 and dtTeacherName='" & Replace(TeacherName, "'", "''") & "' and (dtType=2 or dtType=3 or dtType=5) ORDER BY dtClass"
        End If
        dtTable = RunSqlAccessR(strSql, -10, 0)
        ' The handler is detached while binding and clearing the selection, so students are not
        ' loaded for a passing selection. It is then called once by hand for the chosen class.
        RemoveHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged
        dgvClasses.DataSource = dtTable
        ' With no classes the form closes and the rest of the load is skipped.
        If dgvClasses.Rows.Count = 0 Then
            MsgBox("Δεν έχετε υπευθυνότητα για κανένα τμήμα." + vbCrLf + "Δεν μπορείτε να δείτε το ιστορικό καταγγελιών", MsgBoxStyle.Information, "Δεν έχετε υπευθυνότητα")
            Me.Close()
            Exit Sub
        End If
        dgvClasses.ClearSelection()
        AddHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged
        dgvClasses.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' Looks up the class of the constructor's student to preselect it. When no student row is
        ' found, as with ID -1 or 0, the first class row is used instead.
        strSql = "SELECT Class FROM Students WHERE StudentID = " & StudentID
        dtTable = RunSqlAccessR(strSql, -10, 0)
        If dtTable.Rows.Count > 0 Then
            For Each Row As DataGridViewRow In dgvClasses.Rows
                If Row.Cells("Τμήμα").Value = dtTable.Rows(0)("Class") Then
                    RemoveHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged
                    dgvClasses.CurrentCell = dgvClasses.Rows(Row.Index.ToString).Cells("Τμήμα")
                    AddHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged
                    DgvClasses_SelectionChanged(dgvClasses, Nothing)
                    Exit For
                End If
            Next
        Else
            RemoveHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged
            dgvClasses.CurrentCell = dgvClasses.Rows(0).Cells("Τμήμα")
            AddHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged
            DgvClasses_SelectionChanged(dgvClasses, Nothing)
        End If
        ' Makes the current cell show as selected again after the ClearSelection above.
        dgvClasses.Rows(dgvClasses.CurrentCell.RowIndex).Cells(dgvClasses.CurrentCell.ColumnIndex).Selected = True
        ' Paints red every class with at least one offence saved with ofPun_SavedTemp=0. The inner
        ' Exit For stops scanning query rows at the first match, and the outer loop moves on to
        ' the next grid row.
        strSql = "SELECT DISTINCT Class FROM tblOffences_Students Join Students on ofStudentID=StudentID Join tblOffences ON of_st_OffenceID=OffenceID WHERE ofPun_SavedTemp=0 order by Class"
        dtTable = RunSqlAccessR(strSql, -10, 0)
        For Each DGVRow As DataGridViewRow In dgvClasses.Rows
            For Each DRow As DataRow In dtTable.Rows
                If DRow("Class") = DGVRow.Cells("Τμήμα").Value Then
                    For Each CELL As DataGridViewCell In DGVRow.Cells
                        CELL.Style.BackColor = Color.Red
                    Next
                    Exit For
                End If
            Next
        Next
        ' Sorting is turned off so the rows keep the ORDER BY order of the query.
        For Each Column As DataGridViewColumn In dgvClasses.Columns
            Column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DgvClasses_SelectionChanged(sender As Object, e As EventArgs) Handles dgvClasses.SelectionChanged
        Me.Cursor = Cursors.WaitCursor
        If Not IsNothing(dgvClasses.CurrentRow) Then
            ' The class is read from the current row, so the handler also works when called by
            ' hand with Nothing arguments; sender is not used.
            Dim ClassName As String = dgvClasses.CurrentRow.Cells("Τμήμα").Value
            Dim strSql As String = "SELECT StudentID, AM, LastName AS Επίθετο, FirstName AS Όνομα FROM Students WHERE Class='" & Replace(ClassName, "'", "''") & "' ORDER BY LastName, FirstName, AM"
            Dim dtTable As DataTable = RunSqlAccessR(strSql, -10, 0)
            RemoveHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
            dgvStudents.DataSource = dtTable
            dgvStudents.ClearSelection()
            AddHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
            dgvStudents.Columns("StudentID").Visible = False
            ' AllCells first sizes the columns to their content, then Fill stretches them over the
            ' grid width.
            dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ' A field value of 0 adopts the first student of this class so the loop below selects
            ' it. The field then keeps that ID for later class changes.
            If StudentID = 0 Then StudentID = CInt(dgvStudents.Rows(0).Cells("StudentID").Value)
            ' Only the row whose StudentID equals the field becomes current and has its
            ' punishments loaded. In other classes the field matches no row, so this loop loads no
            ' student.
            For Each Row As DataGridViewRow In dgvStudents.Rows
                If Row.Cells("StudentID").Value = StudentID Then
                    RemoveHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
                    dgvStudents.CurrentCell = dgvStudents.Rows(Row.Index.ToString).Cells("AM")
                    AddHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
                    DgvStudents_SelectionChanged(dgvStudents, Nothing)
                    Exit For
                End If
            Next
            dgvStudents.Rows(dgvStudents.CurrentCell.RowIndex).Cells(dgvStudents.CurrentCell.ColumnIndex).Selected = True
            ' Paints red each student of this class with at least one offence saved with
            ' ofPun_SavedTemp=0, matched by StudentID as in the class grid.
            strSql = "SELECT DISTINCT StudentID FROM tblOffences_Students Join Students on ofStudentID=StudentID Join tblOffences ON of_st_OffenceID=OffenceID WHERE Class='" & Replace(ClassName, "'", "''") & "' AND ofPun_SavedTemp=0"
            dtTable = RunSqlAccessR(strSql, -10, 0)
            For Each DGVRow As DataGridViewRow In dgvStudents.Rows
                For Each DRow As DataRow In dtTable.Rows
                    If DRow("StudentID") = DGVRow.Cells("StudentID").Value Then
                        For Each CELL As DataGridViewCell In DGVRow.Cells
                            CELL.Style.BackColor = Color.Red
                        Next
                        Exit For
                    End If
                Next
            Next
            For Each Column As DataGridViewColumn In dgvStudents.Columns
                Column.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DgvStudents_SelectionChanged(sender As Object, e As EventArgs) Handles dgvStudents.SelectionChanged
        Dim strSql As String
        Dim dtTable As DataTable
        ' This local StudentID shadows the field, so selecting a student never changes the
        ' preselection that the field drives.
        Dim StudentID As Integer
        Me.Cursor = Cursors.WaitCursor
        ' Clearing first leaves the grid empty when there is no current student row.
        dgvPunishments.DataSource = Nothing
        If Not IsNothing(dgvStudents.CurrentRow) Then
            StudentID = CInt(dgvStudents.CurrentRow.Cells("StudentID").Value)
            lblStudentsName.Text = dgvStudents.CurrentRow.Cells("AM").Value & " " & dgvStudents.CurrentRow.Cells("Επίθετο").Value & " " & dgvStudents.CurrentRow.Cells("Όνομα").Value
            ' Loads this student's offences saved with ofPun_SavedTemp=0, oldest offence date
            ' first. OffenceID stays hidden in the grid for the double-click editor.
            strSql = "SELECT OffenceID, ofPun_ContactParents, ofTeacherName AS Καταγγέλλων, ofFiledDate AS [Ημ. Καταχώρησης], OffenceName AS Παράπτωμα, ofDate AS [Ημ. Παραπτώματος], ofLocation AS Τοποθεσία, ofTime AS Ώρα, ofPun_TeacherBD AS [Καθηγητής που επέβαλε ποινή], ofPun_Punishment AS Ποινή, ofPun_ContactMeans [Μέσο επικοινωνίας], ofPun_ContactDate AS [Ημ. Επικοινωνίας], ofPun_ContactTime AS [Ώρα Επικοινωνίας], ofPunDate AS [Ημ. Τιμωρίας] FROM tblOffences_Students Join tblOffences ON OffenceID=of_st_OffenceID WHERE ofStudentID=" & StudentID & " and ofPun_SavedTemp=0 ORDER BY ofDate"
            dtTable = RunSqlAccessR(strSql, -10, 0)
            dgvPunishments.DataSource = dtTable
            dgvPunishments.Columns("OffenceID").Visible = False
            dgvPunishments.Columns("ofPun_ContactParents").Visible = False
            ' Each ';' in the Ποινή text becomes ', ', so 'a;b' shows as 'a, b'. The printout
            ' reads these edited grid values.
            For Each Row As DataGridViewRow In dgvPunishments.Rows
                Row.Cells("Ποινή").Value = Replace(Row.Cells("Ποινή").Value, ";", ", ")
            Next
            dgvPunishments.Columns("Ημ. Καταχώρησης").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
            dgvPunishments.Columns("Ημ. Παραπτώματος").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
            dgvPunishments.Columns("Ημ. Επικοινωνίας").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
            dgvPunishments.Columns("Ημ. Τιμωρίας").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
            ' Παράπτωμα and Ποινή are taken out of auto-sizing, given fixed widths of 300 and 200,
            ' and set to wrap, so long texts grow the row height instead of the column width.
            ' AutoResizeRows then fits the rows to the wrapped text.
            dgvPunishments.Columns("Παράπτωμα").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            dgvPunishments.Columns("Παράπτωμα").Width = 300
            dgvPunishments.Columns("Ποινή").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            dgvPunishments.Columns("Ποινή").Width = 200
            dgvPunishments.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            dgvPunishments.Columns("Παράπτωμα").DefaultCellStyle.WrapMode = DataGridViewTriState.True
            dgvPunishments.Columns("Ποινή").DefaultCellStyle.WrapMode = DataGridViewTriState.True
            dgvPunishments.AutoResizeColumnHeadersHeight()
            dgvPunishments.AutoResizeRows()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DgvPunishments_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvPunishments.CellDoubleClick
        Dim dgvClassesIndex As Integer
        Dim dgvStudentsIndex As Integer
        Dim dgvPunishmentsIndex As Integer
        Dim ClassName As String
        Dim StudentsAM As String
        ' RowIndex -1 is the header row.
        If e.RowIndex = -1 Then Exit Sub
        ' Class and student are remembered by name and AM as well as by index, because LoadData
        ' rebuilds both grids and row positions may differ afterward.
        dgvClassesIndex = dgvClasses.CurrentRow.Index
        dgvStudentsIndex = dgvStudents.CurrentRow.Index
        dgvPunishmentsIndex = dgvPunishments.CurrentRow.Index
        ClassName = dgvClasses.CurrentCell.Value
        StudentsAM = dgvStudents.CurrentRow.Cells("AM").Value
        Me.Cursor = Cursors.WaitCursor
        ' The editor is shown modally for the hidden OffenceID, and everything is reloaded after
        ' it closes.
        Dim OffenceForm As New Frmoffense(dgvPunishments.CurrentRow.Cells("OffenceID").Value)
        OffenceForm.ShowDialog()
        OffenceForm.Dispose()
        ' LoadData does not ask the administrator again because ViewAll_Answered is set. It
        ' preselects the constructor's class, and the code below moves back to the remembered one.
        LoadData()
        Dim ExistingRow As Boolean
        RemoveHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged
        ExistingRow = False
        ' The scan has no early exit, so the last row with the remembered name wins. Row 0 is used
        ' when the class is no longer listed.
        For Each Row As DataGridViewRow In dgvClasses.Rows
            If Row.Cells("Τμήμα").Value = ClassName Then
                dgvClassesIndex = Row.Index
                ExistingRow = True
            End If
        Next
        If Not ExistingRow Then dgvClassesIndex = 0
        dgvClasses.CurrentCell = dgvClasses.Rows(dgvClassesIndex).Cells("Τμήμα")
        AddHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged
        ' The handler is reattached before the manual call so later clicks work, and the call
        ' reloads the student grid for the restored class.
        DgvClasses_SelectionChanged(Nothing, Nothing)
        RemoveHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
        ExistingRow = False
        ' The student is matched by AM in the reloaded list, falling back to the first row.
        For Each Row As DataGridViewRow In dgvStudents.Rows
            If Row.Cells("AM").Value = StudentsAM Then
                dgvStudentsIndex = Row.Index
                ExistingRow = True
            End If
        Next
        If Not ExistingRow Then dgvStudentsIndex = 0
        dgvStudents.CurrentCell = dgvStudents.Rows(dgvStudentsIndex).Cells("AM")
        AddHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
        DgvStudents_SelectionChanged(Nothing, Nothing)
        ' Restores the punishment row by its old index. When the list is now shorter the index is
        ' out of range, and the exception is ignored, leaving the default row.
        Try
            dgvPunishments.CurrentCell = dgvPunishments.Rows(dgvPunishmentsIndex).Cells("Καταγγέλλων")
        Catch ex As Exception

        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DgvPunishments_Sorted(sender As Object, e As EventArgs) Handles dgvPunishments.Sorted
        ' Sorting reorders rows, so the fixed widths, wrapping and row heights from
        ' DgvStudents_SelectionChanged are applied again. Keep both copies in step when changing
        ' the layout.
        dgvPunishments.Columns("Παράπτωμα").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgvPunishments.Columns("Παράπτωμα").Width = 300
        dgvPunishments.Columns("Ποινή").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgvPunishments.Columns("Ποινή").Width = 200
        dgvPunishments.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        dgvPunishments.Columns("Παράπτωμα").DefaultCellStyle.WrapMode = DataGridViewTriState.True
        dgvPunishments.Columns("Ποινή").DefaultCellStyle.WrapMode = DataGridViewTriState.True
        dgvPunishments.AutoResizeColumnHeadersHeight()
        dgvPunishments.AutoResizeRows()
    End Sub


    ''' <summary>
    ''' These carry print progress between calls of PrintDocument2_PrintPage: the page number to
    ''' print and the count of punishment rows already drawn. Both are reset before each new
    ''' document.
    ''' </summary>
    Private CurrPage As Integer = 1
    Private LastRecord As Integer = 0
    Private Sub CmdPrintDSM_Click(sender As Object, e As EventArgs) Handles cmdPrintDSM.Click
        Me.Cursor = Cursors.WaitCursor
        CurrPage = 1
        LastRecord = 0
        PrintDSM()
        Me.Cursor = Cursors.Default
    End Sub

    Sub PrintDSM()
        Dim pd2 As New Printing.PrintDocument
        AddHandler pd2.PrintPage, AddressOf Me.PrintDocument2_PrintPage
        Dim PrintDialog1 As New PrintDialog()
        ' Landscape A4 with margins of 54 and 50 hundredths of an inch gives a printable width of
        ' 1169 - 108 = 1061. That just holds the 1060 units of the six report columns.
        pd2.DefaultPageSettings.Landscape = True
        ' Uses the printer's A4 entry when it lists one; otherwise the default paper size stays.
        For i As Integer = 0 To pd2.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pd2.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                pd2.DefaultPageSettings.PaperSize = pd2.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If

        Next
        pd2.DefaultPageSettings.Margins.Left = 54
        pd2.DefaultPageSettings.Margins.Right = 54
        pd2.DefaultPageSettings.Margins.Top = 50
        pd2.DefaultPageSettings.Margins.Bottom = 50
        PrintDialog1.Document = pd2
        ' OK prints the document. Cancel opens a preview of the current student instead.
        If PrintDialog1.ShowDialog() = DialogResult.OK Then
            ' With neither box checked, one report is printed for the current student as the grids
            ' show it.
            If Not chkAllClasses.Checked And Not chkAllStudents.Checked Then
                pd2.Print()
            End If
            ' With both boxes checked, every class is visited, and the manual call makes sure
            ' dgvStudents holds that class before matching. One separate document is printed for
            ' each student with at least one offence saved with ofPun_SavedTemp=0, with the
            ' counters reset before each. The grids end up on the last class visited.
            If chkAllClasses.Checked And chkAllStudents.Checked Then
                For Each DGVRow1 As DataGridViewRow In dgvClasses.Rows
                    Dim ClassName As String = DGVRow1.Cells("Τμήμα").Value
                    dgvClasses.CurrentCell = DGVRow1.Cells("Τμήμα")
                    DgvClasses_SelectionChanged(Nothing, Nothing)
                    Dim strSql As String = "SELECT DISTINCT StudentID FROM tblOffences_Students Join Students on ofStudentID=StudentID Join tblOffences ON of_st_OffenceID=OffenceID WHERE Class='" & Replace(ClassName, "'", "''") & "' AND ofPun_SavedTemp=0"
                    Dim dtTable As DataTable = RunSqlAccessR(strSql, -10, 0)
                    For Each DGVRow As DataGridViewRow In dgvStudents.Rows
                        For Each DRow As DataRow In dtTable.Rows
                            If DRow("StudentID") = DGVRow.Cells("StudentID").Value Then
                                dgvStudents.CurrentCell = DGVRow.Cells("AM")
                                DgvStudents_SelectionChanged(Nothing, Nothing)
                                CurrPage = 1
                                LastRecord = 0
                                pd2.Print()
                                Exit For
                            End If
                        Next
                    Next
                Next
            End If
            ' With only the students box checked, the same per-student printing runs for the
            ' current class only. Classes checked with students unchecked does not arise, because
            ' the checkbox handlers keep that pair out.
            If Not chkAllClasses.Checked And chkAllStudents.Checked Then
                Dim ClassName As String = dgvClasses.CurrentRow.Cells("Τμήμα").Value
                Dim strSql As String = "SELECT DISTINCT StudentID FROM tblOffences_Students Join Students on ofStudentID=StudentID Join tblOffences ON of_st_OffenceID=OffenceID WHERE Class='" & Replace(ClassName, "'", "''") & "' AND ofPun_SavedTemp=0"
                Dim dtTable As DataTable = RunSqlAccessR(strSql, -10, 0)
                For Each DGVRow As DataGridViewRow In dgvStudents.Rows
                    For Each DRow As DataRow In dtTable.Rows
                        If DRow("StudentID") = DGVRow.Cells("StudentID").Value Then
                            dgvStudents.CurrentCell = DGVRow.Cells("AM")
                            DgvStudents_SelectionChanged(Nothing, Nothing)
                            CurrPage = 1
                            LastRecord = 0
                            pd2.Print()
                            Exit For
                        End If
                    Next
                Next
            End If
        Else
            ' preview the document
            AddHandler pd2.BeginPrint, Sub(s As Object, ev As PrintEventArgs)
                                           ' BeginPrint is raised at the start of each rendering,
                                           ' so the preview, and any print started from the
                                           ' preview window, begins at page 1 with no rows
                                           ' skipped.
                                           CurrPage = 1
                                           LastRecord = 0
                                       End Sub
            Dim printPreviewDialog1 As New Windows.Forms.PrintPreviewDialog()
            printPreviewDialog1.Document = pd2
            printPreviewDialog1.ShowDialog()
            printPreviewDialog1.Dispose()
        End If
        PrintDialog1.Dispose()
        pd2.Dispose()

    End Sub

    ''' <summary>
    ''' Draws one page of the current student's report from dgvPunishments, lblStudentsName and the
    ''' current class. It skips the first LastRecord rows, then either ends the page with
    ''' HasMorePages set when the next row might not fit, or prints the final page number. Fonts are
    ''' created on each call and disposed before returning.
    ''' </summary>
    Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim yPos As Single
        Dim LeftMargin As Single
        Dim GridCellFontSize As Integer = 12
        Const GridCellHeight As Integer = 66
        Dim GridCellFont As String = "Arial"
        Dim pfont As New Font(GridCellFont, 10, FontStyle.Regular)
        Dim pfont12 As New Font(GridCellFont, 12, FontStyle.Regular)
        Dim pfont12Bold As New Font(GridCellFont, 12, FontStyle.Bold)
        Dim pfont14Bold As New Font(GridCellFont, 14, FontStyle.Bold)
        Dim pfont14UnderBold As New Font(GridCellFont, 14, FontStyle.Bold Or FontStyle.Underline)
        Dim pfontUnderBold As New Font(GridCellFont, GridCellFontSize, FontStyle.Bold Or FontStyle.Underline)
        Dim ptext As StringFormat
        Dim totwidth As Single
        Dim sb As Brush
        sb = Brushes.Black
        LeftMargin = e.MarginBounds.Left
        yPos = e.MarginBounds.Top
        Dim r As RectangleF
        Dim curPage As Single = 0
        ' School name and year come from the first row of Settings_. Without a row, a message is
        ' shown and the page ends with HasMorePages still False, so printing stops.
        Dim SettingsQuery = From Settings In Settings_.AsEnumerable() Select Settings!SchoolName, Settings!SchoolYear
        Dim dtSettings As New DataTable
        dtSettings.Columns.Add("SchoolName", Type.GetType("System.String"))
        dtSettings.Columns.Add("SchoolYear", Type.GetType("System.String"))
        For Each SettingsRow In SettingsQuery
            Dim NewSettingsRow As DataRow = dtSettings.NewRow()
            NewSettingsRow("SchoolName") = SettingsRow.SchoolName
            NewSettingsRow("SchoolYear") = SettingsRow.SchoolYear
            dtSettings.Rows.Add(NewSettingsRow)
        Next
        If dtSettings.Rows.Count = 0 Then DisposeAll(pfont, pfont12, pfont12Bold, pfont14Bold, pfont14UnderBold, pfontUnderBold)
        If dtSettings.Rows.Count = 0 Then MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά") : Exit Sub

        LeftMargin = e.MarginBounds.Left
        ptext = New StringFormat(StringFormatFlags.LineLimit)
        ptext.Trimming = StringTrimming.EllipsisWord
        ptext.Alignment = StringAlignment.Near
        ' Every page starts with the school name in the left half and the school year in the right
        ' half, each 22 units high.
        r = New RectangleF(LeftMargin, yPos, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString(dtSettings.Rows(0)("SchoolName"), pfont, sb, r, ptext)
        LeftMargin += r.Width
        ptext.Alignment = StringAlignment.Far
        r = New RectangleF(LeftMargin, yPos, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dtSettings.Rows(0)("SchoolYear"), pfont, sb, r, ptext)
        LeftMargin += r.Width
        yPos += r.Height
        ' Only page 1 carries the title, the student's name and class, and the blank lines for
        ' conduct in each term.
        If CurrPage = 1 Then
            LeftMargin = e.MarginBounds.Left
            ptext.Alignment = StringAlignment.Center
            r = New RectangleF(LeftMargin, yPos, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("ΔΕΛΤΙΟ ΣΥΜΠΕΡΙΦΟΡΑΣ ΜΑΘΗΤΗ", pfont14UnderBold, sb, r, ptext)
            LeftMargin += r.Width
            yPos += r.Height
            yPos += 22

            LeftMargin = e.MarginBounds.Left
            ptext.Alignment = StringAlignment.Near
            r = New RectangleF(LeftMargin, yPos, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("Ονοματεπώνυμο: " + lblStudentsName.Text, pfont12, sb, r, ptext)
            LeftMargin += r.Width
            r = New RectangleF(LeftMargin, yPos, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("Τμήμα: " & dgvClasses.CurrentRow.Cells("Τμήμα").Value, pfont12, sb, r, ptext)
            yPos += r.Height


            LeftMargin = e.MarginBounds.Left
            ptext.Alignment = StringAlignment.Near
            r = New RectangleF(LeftMargin, yPos, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("Διαγωγή: Α Τετράμηνο:______________________________ ", pfont12, sb, r, ptext)
            LeftMargin += r.Width
            r = New RectangleF(LeftMargin, yPos, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("Β Τετράμηνο:______________________________ ", pfont12, sb, r, ptext)
            yPos += r.Height

        End If
        'Print column headers
        LeftMargin = e.MarginBounds.Left
        ' Header cells of 140, 250, 140, 140, 250 and 140 sum to 1060. Data rows below use the
        ' same widths and order, and the centered alignment set here also applies to the first
        ' data cell.
        ptext.Alignment = StringAlignment.Center
        ptext.LineAlignment = StringAlignment.Center
        r = New RectangleF(LeftMargin, yPos, 140, 44)
        e.Graphics.FillRectangle(Brushes.LightGray, LeftMargin, yPos, r.Width, r.Height)
        e.Graphics.DrawRectangle(Pens.Black, LeftMargin, yPos, r.Width, r.Height)
        e.Graphics.DrawString("Ημερομηνία Παραπτώματος", pfont12, sb, r, ptext)
        LeftMargin += r.Width
        r = New RectangleF(LeftMargin, yPos, 250, 44)
        e.Graphics.FillRectangle(Brushes.LightGray, LeftMargin, yPos, r.Width, r.Height)
        e.Graphics.DrawRectangle(Pens.Black, LeftMargin, yPos, r.Width, r.Height)
        e.Graphics.DrawString("Παράπτωμα", pfont12, sb, r, ptext)
        LeftMargin += r.Width
        r = New RectangleF(LeftMargin, yPos, 140, 44)
        e.Graphics.FillRectangle(Brushes.LightGray, LeftMargin, yPos, r.Width, r.Height)
        e.Graphics.DrawRectangle(Pens.Black, LeftMargin, yPos, r.Width, r.Height)
        e.Graphics.DrawString("Καταγγέλλων", pfont12, sb, r, ptext)
        LeftMargin += r.Width
        r = New RectangleF(LeftMargin, yPos, 140, 44)
        e.Graphics.FillRectangle(Brushes.LightGray, LeftMargin, yPos, r.Width, r.Height)
        e.Graphics.DrawRectangle(Pens.Black, LeftMargin, yPos, r.Width, r.Height)
        e.Graphics.DrawString("Ημερομηνία Επ. Ποινής", pfont12, sb, r, ptext)
        LeftMargin += r.Width
        r = New RectangleF(LeftMargin, yPos, 250, 44)
        e.Graphics.FillRectangle(Brushes.LightGray, LeftMargin, yPos, r.Width, r.Height)
        e.Graphics.DrawRectangle(Pens.Black, LeftMargin, yPos, r.Width, r.Height)
        e.Graphics.DrawString("Ποινή", pfont12, sb, r, ptext)
        LeftMargin += r.Width
        r = New RectangleF(LeftMargin, yPos, 140, 44)
        e.Graphics.FillRectangle(Brushes.LightGray, LeftMargin, yPos, r.Width, r.Height)
        e.Graphics.DrawRectangle(Pens.Black, LeftMargin, yPos, r.Width, r.Height)
        e.Graphics.DrawString("Καθηγητής που επέβαλε ποινή", pfont12, sb, r, ptext)
        LeftMargin += r.Width

        yPos += r.Height
        'Draw line
        LeftMargin = e.MarginBounds.Left
        ' A rectangle 2 units high serves as a rule under the header. Its width minus 1 keeps the
        ' right edge inside the margin.
        r = New RectangleF(LeftMargin, yPos, e.MarginBounds.Width - 1, 2)
        e.Graphics.DrawRectangle(Pens.Black, LeftMargin, yPos, r.Width, r.Height)
        yPos += r.Height

        'Load rows
        Dim counter As Integer = 0
        For Each DGVROW As DataGridViewRow In dgvPunishments.Rows
            counter += 1
            Dim RowHeight = GridCellHeight
            ' counter is 1-based. With LastRecord = 4, rows 1 to 4, already printed on earlier
            ' pages, are skipped and this page starts at row 5.
            If counter <= LastRecord Then
                Continue For
            End If
            Dim CellText As String = DGVROW.Cells("Ποινή").Value.ToString
            Dim pfontheight As Single
            Dim chars As Integer
            ' Raises a trial layout height by one unit at a time, from RowHeight up to the space
            ' left on the page, until MeasureString reports that all of the Ποινή text fits in
            ' width 250. The row gets 22 units per filled line, at least 66: 4 lines give 88, and
            ' 2 lines stay 66. If the text never fits, the last measured line count is kept.
            For pfontheight = RowHeight To e.MarginBounds.Bottom - yPos
                r = New RectangleF(LeftMargin, yPos, 250, RowHeight)
                Dim LinesPrinted As Integer = 0
                chars = GetTextThatFitsLength(e, CellText, 250, pfontheight, pfont12, LinesFilled:=LinesPrinted)
                RowHeight = Math.Max(GridCellHeight, LinesPrinted * 22)
                If chars >= CellText.Length Then Exit For
            Next

            CellText = DGVROW.Cells("Παράπτωμα").Value.ToString
            ' The same search for Παράπτωμα starts from the height already found and only ever
            ' raises it, so the row fits the taller of the two texts.
            For pfontheight = RowHeight To e.MarginBounds.Bottom - yPos
                r = New RectangleF(LeftMargin, yPos, 250, RowHeight)
                Dim LinesPrinted As Integer = 0
                chars = GetTextThatFitsLength(e, CellText, 250, pfontheight, pfont12, LinesFilled:=LinesPrinted)
                RowHeight = Math.Max(Math.Max(GridCellHeight, LinesPrinted * 22), RowHeight)
                If chars >= CellText.Length Then Exit For
            Next

            ' Cells are drawn left to right in the header's order and widths, all with the shared
            ' RowHeight. Alignment switches to Near for the two long texts and to Center for the
            ' rest.
            LeftMargin = e.MarginBounds.Left
            r = New RectangleF(LeftMargin, yPos, 140, RowHeight)
            e.Graphics.DrawRectangle(Pens.Black, LeftMargin, yPos, r.Width, r.Height)
            e.Graphics.DrawString(CDate(DGVROW.Cells("Ημ. Παραπτώματος").Value).ToString("ddd, dd/MM/yyyy"), pfont12, sb, r, ptext)
            LeftMargin += r.Width


            ptext.Alignment = StringAlignment.Near
            r = New RectangleF(LeftMargin, yPos, 250, RowHeight)
            e.Graphics.DrawRectangle(Pens.Black, LeftMargin, yPos, r.Width, r.Height)
            e.Graphics.DrawString(DGVROW.Cells("Παράπτωμα").Value.ToString, pfont12, sb, r, ptext)
            LeftMargin += r.Width
            ptext.Alignment = StringAlignment.Center
            r = New RectangleF(LeftMargin, yPos, 140, RowHeight)
            e.Graphics.DrawRectangle(Pens.Black, LeftMargin, yPos, r.Width, r.Height)
            e.Graphics.DrawString(DGVROW.Cells("Καταγγέλλων").Value.ToString, pfont12, sb, r, ptext)
            LeftMargin += r.Width
            r = New RectangleF(LeftMargin, yPos, 140, RowHeight)
            e.Graphics.DrawRectangle(Pens.Black, LeftMargin, yPos, r.Width, r.Height)
            e.Graphics.DrawString(CDate(DGVROW.Cells("Ημ. Τιμωρίας").Value).ToString("ddd, dd/MM/yyyy"), pfont12, sb, r, ptext)
            LeftMargin += r.Width
            ptext.Alignment = StringAlignment.Near
            r = New RectangleF(LeftMargin, yPos, 250, RowHeight)
            e.Graphics.DrawRectangle(Pens.Black, LeftMargin, yPos, r.Width, r.Height)
            e.Graphics.DrawString(DGVROW.Cells("Ποινή").Value.ToString, pfont12, sb, r, ptext)
            LeftMargin += r.Width
            ptext.Alignment = StringAlignment.Center
            r = New RectangleF(LeftMargin, yPos, 140, RowHeight)
            e.Graphics.DrawRectangle(Pens.Black, LeftMargin, yPos, r.Width, r.Height)
            e.Graphics.DrawString(DGVROW.Cells("Καθηγητής που επέβαλε ποινή").Value.ToString, pfont12, sb, r, ptext)
            LeftMargin += r.Width
            yPos += r.Height
            ' Ends the page when rows remain and another row of the same height would pass the bottom margin.
            ' LastRecord is increased here too, because the row just drawn is done. HasMorePages
            ' makes PrintDocument call this method again for the next page.
            If (yPos + r.Height) > e.MarginBounds.Bottom AndAlso counter < dgvPunishments.Rows.Count Then
                LeftMargin = e.MarginBounds.Left
                ptext.Alignment = StringAlignment.Far
                r = New RectangleF(LeftMargin, e.MarginBounds.Bottom, e.MarginBounds.Width, 22)
                ' The total page count is not known while printing, so pages before the last show
                ' a number such as '1/...', right-aligned at the bottom margin.
                e.Graphics.DrawString(CurrPage & "/...", pfont, sb, r, ptext)
                LastRecord += 1
                CurrPage += 1
                e.HasMorePages = True
                DisposeAll(pfont, pfont12, pfont12Bold, pfont14Bold, pfont14UnderBold, pfontUnderBold, ptext)
                Return
            End If
            ' The row counts as printed once it is drawn on this page.
            LastRecord += 1
        Next
        ' The last page shows just its number, such as '3'.
        LeftMargin = e.MarginBounds.Left
        ptext.Alignment = StringAlignment.Far
        r = New RectangleF(LeftMargin, e.MarginBounds.Bottom, e.MarginBounds.Width, 22)
        e.Graphics.DrawString(CurrPage, pfont, sb, r, ptext)
        DisposeAll(pfont, pfont12, pfont12Bold, pfont14Bold, pfont14UnderBold, pfontUnderBold, ptext)

    End Sub

    ''' <summary>
    ''' Returns how many characters of Text fit in a Width by Height box with the given font, and
    ''' passes back the number of lines used through LinesFilled. Both values come from
    ''' Graphics.MeasureString with word-ellipsis trimming.
    ''' </summary>
    Private Function GetTextThatFitsLength(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal Text As String, ByVal Width As Integer, ByVal Height As Integer, ByVal Font As Font, Optional ByRef LinesFilled As Integer = Nothing) As Integer
        Dim LayoutSize As New SizeF
        LayoutSize.Width = Width
        LayoutSize.Height = Height
        Dim SF As New StringFormat(StringFormat.GenericDefault)

        With SF
            .Alignment = StringAlignment.Near
            .Trimming = StringTrimming.EllipsisWord
        End With

        Dim CharsFitted As Integer
        e.Graphics.MeasureString(Text, Font, LayoutSize, SF, CharsFitted, LinesFilled)
        SF.Dispose()

        Return CharsFitted
    End Function

    'End Formating and Printing
    Private Sub ChkAllClasses_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllClasses.CheckedChanged
        ' Keeps the rule that all classes implies all students by checking the other box. The
        ' event this raises changes nothing further, so no loop arises.
        If chkAllClasses.Checked Then chkAllStudents.Checked = True
    End Sub

    Private Sub ChkAllStudents_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllStudents.CheckedChanged
        ' Unchecking all students also unchecks all classes, the other half of the same rule.
        If Not chkAllStudents.Checked Then chkAllClasses.Checked = False
    End Sub
    Private Sub msMainMenu_Print_PrintClassPunishmentOverview_Click(sender As Object, e As EventArgs) Handles msMainMenu_Print_PrintClassPunishmentOverview.Click
        Dim Classes As New List(Of String)
        ' Collects class names from the selected cells of the Τμήμα column and sorts them
        ' alphabetically, whatever order SelectedCells gives. It then passes them to
        ' PrintClassPunishmentOverview, and nothing happens without a current cell.
        If Not IsNothing(dgvClasses.CurrentCell) Then
            For Each CELL As DataGridViewCell In dgvClasses.SelectedCells
                If CELL.OwningColumn.Name = "Τμήμα" Then
                    Classes.Add(CELL.Value)
                End If
            Next
            Classes.Sort()
            PrintClassPunishmentOverview(Classes)
        End If
    End Sub
End Class
