''' <summary>
''' Shows the students linked to one activity, lets the user mark who was absent on one of the
''' activity's dates, and writes those marks back to Activities_ActAM. On load, LoadActivityStudents
''' reads the activity's semicolon-separated ActDate list and picks a date: it is fixed when there
''' is only one, otherwise SetdtAbDate snaps it to a listed date. It then loads the roster into
''' sqlResult_LoadedValues and binds it to the grid, after which UpdateCounters fills the three
''' counts. Grid clicks toggle flags and keep the AM_Kanenas row in step with the students.
''' SaveChanges writes rows modified since load and closes the form; closing the form, or entering
''' the date picker with pending edits, also goes through SaveChanges.
''' </summary>
Public Class FrmActivities_Absence
    ''' <summary>
    ''' Stays -1 until the caller sets ActivityID, and every query filters by it, so it has to be
    ''' set before the form is shown.
    ''' </summary>
    Public _ActivityID As Integer = -1
    Public Property ActivityID As Integer
        Get
            Return _ActivityID
        End Get
        Set(value As Integer)
            _ActivityID = value
        End Set
    End Property
    ''' <summary>
    ''' The grid is bound to this table, so edits mark its rows Modified, and GetChanges on it
    ''' drives saving and the unsaved-changes prompts; each reload replaces it and drops that
    ''' tracking.
    ''' </summary>
    Dim sqlResult_LoadedValues As DataTable
    ''' <summary>
    ''' The order matters because UpdateCounters reads the grid's DataSource, which
    ''' LoadActivityStudents sets.
    ''' </summary>
    Private Sub FrmActivities_Absence_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadActivityStudents()
        UpdateCounters()
    End Sub
    Private Sub UpdateCounters()
        cmdSave.Focus()
        Dim strFilter As String
        ' DataTable.Select returns the matching rows, so Length is a count; every filter excludes
        ' the AM_Kanenas row, e.g. 26 rows including it gives a total of 25.
        strFilter = "ΑΜ<>" & AM_Kanenas & ""
        lblTotal.Text = dgvActivity_Absence.DataSource.select(strFilter).length
        ' Present and absent split the same students by the flag, so the two counts add up to the
        ' total.
        strFilter = "[ΑΠΩΝ/ΑΠΟΥΣΑ] = False AND ΑΜ<>" & AM_Kanenas & ""
        lblPresent.Text = dgvActivity_Absence.DataSource.select(strFilter).length
        strFilter = "[ΑΠΩΝ/ΑΠΟΥΣΑ] = True AND ΑΜ<>" & AM_Kanenas & ""
        lblAbscent.Text = dgvActivity_Absence.DataSource.select(strFilter).length
    End Sub
    Private Sub SetdtAbDate()
        ' Assigning dtAbDate.Value below would otherwise re-enter DtAbDate_ValueChanged, which
        ' calls this method and reloads the grid.
        RemoveHandler dtAbDate.ValueChanged, AddressOf DtAbDate_ValueChanged
        Dim sqlText As String = "SELECT ActDate FROM Activities WHERE ActivityID =" & ActivityID
        Dim dtDates As DataTable = RunSqlAccessR(sqlText, -10, 0)
        ' The first entry of the list serves as the lower bound in both walks below.
        Dim strDates() As String = Split(dtDates.Rows(0)("ActDate"), ";")
        Dim DateFound As Boolean = False
        ' Walks back one day at a time until a listed date is hit or the first date is passed,
        ' e.g. with days 1 and 5 listed, day 7 steps to 6 and then 5.
        Do While dtAbDate.Value >= CDate(strDates(0)) And Not strDates.Contains(dtAbDate.Value.ToString("yyyy/MM/dd"))
            dtAbDate.Value = dtAbDate.Value.AddDays(-1)
        Loop
        If strDates.Contains(dtAbDate.Value.ToString("yyyy/MM/dd")) Then DateFound = True
        If Not DateFound Then
            ' Runs only if the backward walk failed, and walks forward no further than the first
            ' date, so a picker set before the list reaches the first date.
            Do While dtAbDate.Value <= CDate(strDates(0)) And Not strDates.Contains(dtAbDate.Value.ToString("yyyy/MM/dd"))
                dtAbDate.Value = dtAbDate.Value.AddDays(1)
            Loop
        End If
        If strDates.Contains(dtAbDate.Value.ToString("yyyy/MM/dd")) Then DateFound = True
        ' Neither walk landed on a listed date, so the picker falls back to the server's current
        ' date.
        If Not DateFound Then dtAbDate.Value = GetDateTimeFromSQLServer()
        AddHandler dtAbDate.ValueChanged, AddressOf DtAbDate_ValueChanged
    End Sub
    Private Sub LoadActivityStudents()
        'read activity info
        Dim sqlText As String = "SELECT ActName, ActDesc, ActDate FROM Activities WHERE ActivityID =" & ActivityID
        Dim dt As DataTable = RunSqlAccessR(sqlText, -10, 0)
        lblActName.Text = dt.Rows(0)("ActName")
        txtActDesc.Text = dt.Rows(0)("ActDesc")
        Dim strDates() As String = Split(dt.Rows(0)("ActDate"), ";")
        ' A single date leaves nothing to choose, so the picker is locked to it.
        If strDates.Length = 1 Then
            dtAbDate.Value = strDates(0)
            dtAbDate.Enabled = False
        Else
            SetdtAbDate()
            dtAbDate.Enabled = True
        End If
        Dim strDate As String = dtAbDate.Value.ToString("yyyy/MM/dd")
        ' The query lists the activity's students for strDate. An empty AbActDate matches every
        ' date, and students whose list matches keep their stored actAbscent, while all others
        ' show False. The AM_Kanenas row is added with 'False' if any matching student is absent,
        ' else 'True', so it is checked only when nobody is absent.
        sqlText = "if exists(SELECT * From Activities_ActAM  Where ActivityID = " & ActivityID & " AND actAbscent=1 And (AbActDate='' or CHARINDEX('" & strDate & "', AbActDate)>0)) SELECT 'False' AS   [ΑΠΩΝ/ΑΠΟΥΣΑ], AM AS ΑΜ, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα FROM Students WHERE AM=" & AM_Kanenas & " UNION SELECT actAbscent AS [ΑΠΩΝ/ΑΠΟΥΣΑ], ActAM AS ΑΜ, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα From Activities_ActAM Join Students On Students.AM=Activities_ActAM.ActAM Where ActivityID = " & ActivityID & "  And (AbActDate='' or CHARINDEX('" & strDate & "', AbActDate)>0)UNION SELECT 'False' AS [ΑΠΩΝ/ΑΠΟΥΣΑ], ActAM AS ΑΜ, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα From Activities_ActAM Join Students On Students.AM=Activities_ActAM.ActAM Where ActivityID = " & ActivityID & "  And Not (AbActDate='' or CHARINDEX('" & strDate & "', AbActDate)>0)Else  SELECT 'True' AS   [ΑΠΩΝ/ΑΠΟΥΣΑ], AM AS ΑΜ, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα FROM Students WHERE AM=" & AM_Kanenas & "  UNION Select actAbscent As [ΑΠΩΝ/ΑΠΟΥΣΑ], ActAM As ΑΜ, LastName As Επίθετο, FirstName As Όνομα, Class As Τμήμα From Activities_ActAM Join Students On Students.AM=Activities_ActAM.ActAM Where ActivityID = " & ActivityID & "  And (AbActDate='' or CHARINDEX('" & strDate & "', AbActDate)>0)UNION Select 'False' As [ΑΠΩΝ/ΑΠΟΥΣΑ], ActAM As ΑΜ, LastName As Επίθετο, FirstName As Όνομα, Class As Τμήμα From Activities_ActAM Join Students On Students.AM=Activities_ActAM.ActAM Where ActivityID = " & ActivityID & "  And Not (AbActDate='' or CHARINDEX('" & strDate & "', AbActDate)>0)ORDER BY Class, LastName, FirstName, AM"
        sqlResult_LoadedValues = RunSqlAccessR(sqlText, -10, 0)
        ' Reordered client-side so that the AM_Kanenas row ends up last.
        sqlResult_LoadedValues = SortDgv(sqlResult_LoadedValues)
        dgvActivity_Absence.DataSource = sqlResult_LoadedValues
        dgvActivity_Absence.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        For Each dgvc As DataGridViewColumn In dgvActivity_Absence.Columns
            ' With sorting disabled, header clicks cannot reorder rows away from the order set by
            ' SortDgv.
            dgvc.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
    End Sub
    Private Function SortDgv(dt As DataTable) As DataTable
        Dim sortedResult =
                (From r In dt
                 Order By
                    IIf(CLng(r("ΑΜ")) Like AM_Kanenas, 1, 0),
                    r.Field(Of String)("Τμήμα"),
                    r.Field(Of String)("Επίθετο"),
                    r.Field(Of String)("Όνομα"),
                    CLng(r("ΑΜ")))
        Return sortedResult.CopyToDataTable
    End Function
    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveChanges()
    End Sub
    Private Function CheckIfSaveMainNeeded()
        ' Returns True only when at least one row has state Modified; GetChanges returns Nothing
        ' when there are none.
        If IsNothing(sqlResult_LoadedValues) Then Return False
        Dim ChangesPresent As DataTable = sqlResult_LoadedValues.GetChanges(DataRowState.Modified)
        If IsNothing(ChangesPresent) Then Return False
        For Each row As DataRow In ChangesPresent.Rows
            Return True
        Next
        Return False
    End Function
    Private Sub SaveChanges()
        Dim sqlText As String
        Dim ChangesPresent = sqlResult_LoadedValues.GetChanges(DataRowState.Modified)
        If Not IsNothing(ChangesPresent) Then
            For Each rowChanged As DataRow In ChangesPresent.Rows
                ' The AM_Kanenas row only mirrors the students and is never written.
                If rowChanged("ΑΜ") <> AM_Kanenas Then
                    sqlText = "SELECT AbActDate FROM Activities_ActAM WHERE ActAM = '" & rowChanged("ΑΜ") & "' AND ActivityID = " & ActivityID & ""
                    Dim dtDates As DataTable = RunSqlAccessR(sqlText, -10, 0)
                    Dim strDates() As String = Split(dtDates.Rows(0)("AbActDate"), ";")
                    Dim strNewAbDates As String = ""
                    ' An empty stored list splits into one empty entry, which is replaced by the
                    ' current date.
                    If strDates(0) = "" Then strDates(0) = dtAbDate.Value.ToString("yyyy/MM/dd")
                    If Not strDates.Contains(dtAbDate.Value.ToString("yyyy/MM/dd")) Then
                        ReDim Preserve strDates(strDates.Length)
                        strDates(strDates.Length - 1) = dtAbDate.Value.ToString("yyyy/MM/dd")
                    End If
                    Dim NewstrDates As New List(Of String)
                    ' Rebuilds the list, keeping other dates as they are and the current date only
                    ' if the row is flagged absent; e.g. "A;B" with date B and the student present
                    ' becomes "A", while "" with the student absent becomes the current date.
                    For Each date1 As String In strDates
                        If CDate(dtAbDate.Value.ToString("yyyy/MM/dd")) <> CDate(date1) Then
                            NewstrDates.Add(date1)
                        Else
                            If rowChanged("ΑΠΩΝ/ΑΠΟΥΣΑ") Then
                                'date exists in record and student is absent
                                NewstrDates.Add(date1)
                            End If
                        End If
                    Next
                    ReDim strDates(NewstrDates.Count - 1)
                    Dim i As Integer = 0
                    For Each dat As String In NewstrDates
                        strDates(i) = dat
                        i += 1
                    Next
                    strNewAbDates = Join(strDates, ";")
                    ' actAbscent stays 1 while any absence date remains, so clearing one date
                    ' leaves the flag set if others are still listed.
                    sqlText = "UPDATE Activities_ActAM SET actAbscent=" & If(rowChanged("ΑΠΩΝ/ΑΠΟΥΣΑ") Or strNewAbDates <> "", 1, 0) & ", actAbscentTeacher='" & Replace(TeacherName, "'", "''") & "', AbActDate='" & strNewAbDates & "' WHERE ActAM = '" & rowChanged("ΑΜ") & "' AND ActivityID = " & ActivityID & ""
                    RunSqlAccessR(sqlText, -10, 0)
                End If
            Next
        End If
        ' Removing the handler stops Close from raising the unsaved-changes prompt again after a
        ' save.
        RemoveHandler FormClosing, AddressOf FrmActivities_Absence_FormClosing
        Me.Close()
    End Sub

    Private Sub FrmActivities_Absence_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        cmdSave.Focus()
        ' Answering No closes the form and the edits are lost; answering Yes saves and closes
        ' again without a second prompt.
        If CheckIfSaveMainNeeded() Then
            Dim Result As MsgBoxResult
            Result = MsgBox("Υπάρχουν αλλαγές που δεν έχουν αποθηκευτεί.Θέλετε να αποθηκεύσετε τις αλλαγές;", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, "Διαγραφή")
            If Result = MsgBoxResult.Yes Then
                SaveChanges()
            End If
        End If
    End Sub
    Private Sub DgvActivity_Absence_MouseUp(sender As Object, e As MouseEventArgs) Handles dgvActivity_Absence.MouseUp
        Dim ColIndex As Integer = 0
        ' EndEdit commits the clicked checkbox into the bound table before the flags are read.
        dgvActivity_Absence.EndEdit()
        If dgvActivity_Absence.CurrentRow.Cells("ΑΜ").Value <> AM_Kanenas Then
            ' Clicking a student row sets the AM_Kanenas row to True only when no student is
            ' flagged absent.
            Dim NotAllStudentsAreAbscent As Boolean = True
            For Each dgvr As DataGridViewRow In dgvActivity_Absence.Rows
                If dgvr.Cells("ΑΠΩΝ/ΑΠΟΥΣΑ").Value And dgvr.Cells("ΑΜ").Value <> AM_Kanenas Then
                    NotAllStudentsAreAbscent = False
                    Exit For
                End If
            Next
            For Each dgvr As DataGridViewRow In dgvActivity_Absence.Rows
                If dgvr.Cells("ΑΜ").Value = AM_Kanenas Then dgvr.Cells("ΑΠΩΝ/ΑΠΟΥΣΑ").Value = NotAllStudentsAreAbscent
            Next
        Else
            ' Clicking the AM_Kanenas row sets every student to the opposite of its new value, so
            ' unchecking it marks everyone absent.
            Dim AllStudentsAreAbscent As Boolean = dgvActivity_Absence.CurrentRow.Cells("ΑΠΩΝ/ΑΠΟΥΣΑ").Value
            For Each dgvr As DataGridViewRow In dgvActivity_Absence.Rows
                If dgvr.Cells("ΑΜ").Value <> AM_Kanenas Then dgvr.Cells("ΑΠΩΝ/ΑΠΟΥΣΑ").Value = Not AllStudentsAreAbscent
            Next
        End If
        UpdateCounters()
    End Sub
    Private Sub DgvActivity_Absence_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvActivity_Absence.CellClick
        Dim ColIndex As Integer = dgvActivity_Absence.Columns("ΑΠΩΝ/ΑΠΟΥΣΑ").Index
        If e.ColumnIndex = ColIndex Then
            ' Flips the value directly, then reuses the MouseUp logic to resync the AM_Kanenas row
            ' and the counters.
            dgvActivity_Absence.CurrentRow.Cells(ColIndex).Value = Not dgvActivity_Absence.CurrentRow.Cells(ColIndex).Value
            DgvActivity_Absence_MouseUp(Nothing, Nothing)
        End If
    End Sub
    Private Sub DtAbDate_ValueChanged(sender As Object, e As EventArgs) Handles dtAbDate.ValueChanged
        ' The reload replaces sqlResult_LoadedValues, which is why DtAbDate_Enter saves pending
        ' edits before the date can change.
        SetdtAbDate()
        LoadActivityStudents()
        UpdateCounters()
    End Sub

    Private Sub DtAbDate_Enter(sender As Object, e As EventArgs) Handles dtAbDate.Enter
        ' Pending edits are saved on entry, and SaveChanges also closes the form, so the date is
        ' never changed with unsaved marks.
        Dim ChangesPresent As DataTable = sqlResult_LoadedValues.GetChanges(DataRowState.Modified)
        If IsNothing(ChangesPresent) Then Exit Sub
        MsgBox("Υπάρχουν αλλαγές που δεν έχουν αποθηκευτεί." & vbNewLine & "Θα αποθηκευτούν οι αλλαγές και το παράθυρο θα κλείσει.", MsgBoxStyle.Information, "Αποθήκευση")
        SaveChanges()
    End Sub
End Class
