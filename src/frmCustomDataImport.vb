' Edits two database tables through two grids on separate tabs: dgvTeachers over TimeTable and
' dgvTeacherNames over Teachers, and each grid reloads when its tab is shown. The timetable grid
' is filtered by six text boxes. Its DataTable is kept in dgvTeachers_DataSource, so
' savedgvTeachers can turn pending deleted, modified and added rows into DELETE, UPDATE and INSERT
' statements, and needsSaving checks the same three row states before a reload discards them. Both
' grids share copy and paste through a context menu and Ctrl+C/Ctrl+V. PasteFromExcel writes
' semicolon-separated clipboard lines into the bound table, starting at the current cell. Saving
' teachers deletes teachers missing from the grid, gives each new teacher a blank week of
' timetable slots and renames timetable rows when a name changes; another button creates login
' users for teachers whose PMP is empty.
Imports System.Text
Imports System.IO

Public Class frmCustomDataImport


    ''' <summary>
    ''' VisibleChanged also fires when the tab is hidden, so the Visible test limits the reload to
    ''' the moment the tab appears.
    ''' </summary>
    Private Sub TabPage2_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage2.VisibleChanged
        If TabPage2.Visible = True Then
            Call Load_dgvTeachers()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the timetable grid. It first offers to save pending edits, then runs the filtered
    ''' query. When new entries are not allowed, it swaps the visible columns for combo-box columns
    ''' whose items come from every TimeTable row, not only the filtered ones.
    ''' </summary>
    Private Sub Load_dgvTeachers()
        If needsSaving() Then
            ' Only a Yes result saves first, and only Cancel keeps the current edits. Any other
            ' answer falls through to the reload, which replaces the table and drops the pending
            ' changes.
            Dim result = MsgBox("Υπάρχουν αλλαγές που δεν έχουν αποθηκευτεί και θα χαθούν.Θέλετε να αποθηκεύσετε τις αλλαγές;", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, "Αποθήκευση")

            If result = MsgBoxResult.Yes Then
                savedgvTeachers()
            ElseIf result = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        ' The grid is detached before the table is replaced, so it never shows the old table while
        ' the new one is built.
        dgvTeachers.DataSource = Nothing
        dgvTeachers_DataSource = New DataTable


        Dim a As String

        ' Quotes are stripped because each filter is pasted inside a quoted LIKE pattern. Typing
        ' O'Neil filters on ONeil. An empty box gives the pattern '%%', so that column does not
        ' narrow the result.
        Dim filterName = txtTeacherName.Text.Replace("'", "").Replace("""", "")
        Dim filterDay = txtDay.Text.Replace("'", "").Replace("""", "")
        Dim filterPeriod = txtPeriod.Text.Replace("'", "").Replace("""", "")
        Dim filterSubject = txtSubject.Text.Replace("'", "").Replace("""", "")
        Dim filterRoom = txtRoom.Text.Replace("'", "").Replace("""", "")
        Dim filterTmSynd = txtTmSynd.Text.Replace("'", "").Replace("""", "")


        ' The Greek aliases become the grid and DataTable column names, and savedgvTeachers and
        ' the combo-box code below look columns up by exactly these names. Rows sort by teacher,
        ' then by the CASE rank of the five weekdays (1 to 5), then by Period. A day outside the
        ' five gets no rank from the CASE.
        a = "Select TimeTableID, TeacherName AS Ονοματεπώνυμο
     
	  ,[Day] AS [Μέρα]
      ,[Period] AS [Περίοδος]
      ,[Subject] AS [Μάθημα]
      ,[Room] AS [Αίθουσα]
      ,[TmSynd] AS [Τμήμα/Συνδιδασκαλία-Ομάδα]
  FROM TimeTable WHERE TeacherName like '%" & filterName & "%' AND Day like '%" & filterDay & "%' AND Period like '%" & filterPeriod & "%' AND Subject like '%" & filterSubject & "%' AND Room like '%" & filterRoom & "%' AND TmSynd like '%" & filterTmSynd & "%'
  ORDER BY TeacherName, CASE
          WHEN Day = 'Δευτέρα' THEN 1
          WHEN Day = 'Τρίτη' THEN 2
          WHEN Day = 'Τετάρτη' THEN 3
          WHEN Day = 'Πέμπτη' THEN 4
          WHEN Day = 'Παρασκευή' THEN 5

     END ASC, Period"

        ' The table is kept in the field so that savedgvTeachers and needsSaving can read its row
        ' states later.
        dgvTeachers_DataSource = RunSqlAccessR(a, -10, 0)
        dgvTeachers.DataSource = dgvTeachers_DataSource

        ' The ID column is hidden but stays in the table, because deletes and updates are keyed on
        ' it.
        dgvTeachers.Columns("TimeTableID").Visible = False
        dgvTeachers.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill



        If chkAllowNewEntries.Checked = False Then
            Dim dtTimeTable As DataTable

            ' This query has no WHERE, so the item lists cover the whole table. Its aliases match
            ' the grid's column names, which the lookup by columnName below relies on.
            a = "Select TimeTableID, TeacherName AS Ονοματεπώνυμο
     
	  ,[Day] AS [Μέρα]
      ,[Period] AS [Περίοδος]
      ,[Subject] AS [Μάθημα]
      ,[Room] AS [Αίθουσα]
      ,[TmSynd] AS [Τμήμα/Συνδιδασκαλία-Ομάδα]
  FROM TimeTable"
            dtTimeTable = RunSqlAccessR(a, -10, 0)

            ' Gives the day combo its weekday order. A value not in this list has IndexOf -1 and
            ' sorts ahead of all listed days.
            Dim DaysOrder As List(Of String) = New List(Of String) From {"Δευτέρα", "Τρίτη", "Τετάρτη", "Πέμπτη", "Παρασκευή", "Σάββατο", "Κυριακή"}

            ' Columns named here take the integer combo path. TimeTableID is hidden at this point,
            ' so the Visible test skips it and in practice only Περίοδος becomes an integer combo.
            Dim NoComboBoxColumns = New String() {"TimeTableID", "Περίοδος"}

            For Each column As DataColumn In dtTimeTable.Columns
                Dim columnName As String = column.ColumnName
                ' Grid columns were generated from the same aliases as dtTimeTable, so each table
                ' column name also finds its grid column.
                If dgvTeachers.Columns(columnName).Visible Then
                    'Create Colum with combo box if  is not No Combobox Coulmn
                    If NoComboBoxColumns.Contains(columnName) = False Then

                        'Get Times the data appears and valua
                        Dim dictionary As New Dictionary(Of String, String)
                        Dim count As Integer = 0

                        'Create the combobox dictionary of the coulmn
                        For Each row As DataRow In dtTimeTable.Rows
                            ' Each cell value is used as both key and value, and the ContainsValue
                            ' test keeps one entry per distinct value. Three rows with room A1, A1
                            ' and B2 give the two items A1 and B2.
                            If dictionary.ContainsValue(row(columnName)) = False Then
                                dictionary.Add(row(columnName), row(columnName))
                                count += 1
                            End If
                        Next

                        ' Items are sorted alphabetically by default, and the day column overrides
                        ' this below.
                        Dim sortedVals = From pair In dictionary Order By pair.Value
                        'if column is "Μέρα" sort it by the order on a list
                        If columnName = "Μέρα" Then
                            ' Sorts days by their position in DaysOrder instead of alphabetically,
                            ' so the week reads Monday first.
                            sortedVals = From pair In dictionary Order By DaysOrder.IndexOf(pair.Value)
                        End If

                        'Conver the sorted Dictionary to a usable dictionary for the combobox
                        Dim sortedDictionary = sortedVals.ToDictionary(Function(p) p.Key, Function(p) p.Value)

                        'Change the created dataGridView Text column to combobox colum using dictionary
                        ChangeDataGridViewColumnToStringStringComboBoxColumn(dgvTeachers, columnName, sortedDictionary)
                    End If

                    'Create Colum with integer combo box if is No Combobox Coulmn
                    If NoComboBoxColumns.Contains(columnName) Then
                        'Get Times the data appears and valua
                        Dim dictionary As New Dictionary(Of Integer, Integer)
                        Dim count As Integer = 0

                        'Create the combobox dictionary of the coulmn
                        For Each row As DataRow In dtTimeTable.Rows
                            ' Same de-duplication as above, but the cell values are converted to
                            ' Integer keys.
                            If dictionary.ContainsValue(row(columnName)) = False Then
                                dictionary.Add(row(columnName), row(columnName))
                                count += 1
                            End If
                        Next

                        Dim sortedVals = From pair In dictionary Order By pair.Value

                        'Conver the sorted Dictionary to a usable dictionary for the combobox
                        Dim sortedDictionary = sortedVals.ToDictionary(Function(p) p.Key, Function(p) p.Value)

                        'Change the created dataGridView Integer column to combobox colum using dictionary
                        ChangeDataGridViewColumnToIntegerIntegerComboBoxColumn(dgvTeachers, columnName, sortedDictionary)
                    End If
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Reloads the teacher grid only when its tab becomes visible, as for the timetable tab.
    ''' </summary>
    Private Sub TabPage3_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage3.VisibleChanged
        If TabPage3.Visible = True Then
            Call Load_dgvTeacherNames()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the teacher list with no unsaved-change check. FullName is aliased to Ονοματεπώνυμο,
    ''' the column name that cmdSaveTeacherNames and cmdAutoGenarateUsers read.
    ''' </summary>
    Private Sub Load_dgvTeacherNames()
        dgvTeacherNames.DataSource = Nothing
        Dim a As String

        a = "SELECT TeacherID,PMP,FullName AS Ονοματεπώνυμο,TotSub,TPforSub,NoSubs,TPforSub2 FROM [Teachers]  ORDER BY FullName"

        Dim dt As DataTable
        dt = RunSqlAccessR(a, -10, 0)
        dgvTeacherNames.DataSource = dt

        ' TeacherID stays read-only because the save matches rows to the database by this ID.
        dgvTeacherNames.Columns("TeacherID").ReadOnly = True
    End Sub

    ''' <summary>
    ''' Reads the clipboard's CSV data into a temporary table, one column per field. It then writes
    ''' that table into the grid's bound DataTable starting at the current cell, adding rows when
    ''' the paste runs past the end. The changed rows then carry Modified or Added state for the
    ''' save code to pick up.
    ''' </summary>
    Private Sub PasteFromExcel(ByVal dgv As DataGridView)
        Dim dt As DataTable = dgv.DataSource

        Try
            Dim Str As StreamReader
            Dim S1 As String
            Dim rowCopy As Integer
            Dim iColCopy As Integer

            ' Every line is split on this character, so a field that itself contains a semicolon
            ' spreads over two columns.
            Const colDeliminater As String = ";" 'this has to change to tab for Excel
            Dim dataObj As IDataObject = Clipboard.GetDataObject()
            If Not dataObj Is Nothing Then
                If dataObj.GetDataPresent(DataFormats.CommaSeparatedValue) Then
                    Str = New StreamReader(DirectCast(dataObj.GetData(DataFormats.CommaSeparatedValue), Stream), Encoding.Default)
                    S1 = ""
                    Dim dtExcel As DataTable = New DataTable
                    dtExcel.TableName = "ExcelData"
                    Dim aryString As Array
                    Dim dr As DataRow

                    Dim i As Integer
                    ' Peek returns -1 at the end of the stream and 0 for a NUL character, so
                    ' reading stops at either one.
                    While Str.Peek > 0 'loop through all rows
                        i = 0
                        S1 = Str.ReadLine
                        aryString = S1.Split(colDeliminater.ToCharArray)

                        'find out how many columns there are by looking at the first data row
                        If dtExcel.Columns.Count <= 0 Then
                            'create number of columns
                            For i = 0 To aryString.GetUpperBound(0)
                                ' Only the first line sets the column count. A shorter later line
                                ' leaves its trailing cells empty, and a longer one raises an
                                ' index error that the Catch below reports.
                                dtExcel.Columns.Add()
                            Next
                            i = 0
                        End If
                        'add row to Table
                        dr = dtExcel.NewRow
                        For i = 0 To aryString.GetUpperBound(0)
                            dr(i) = aryString.GetValue(i)
                        Next
                        i = 0
                        dtExcel.Rows.Add(dr)
                        dr = Nothing
                    End While
                    Str.Close()

                    ' -1 marks that no start position has been taken from the grid yet.
                    rowCopy = -1 'find start of Copy
                    iColCopy = -1
                    Dim iColCopyDataTable As Integer = dt.Columns.Count
                    ' Grid rows follow the table's default view, which skips deleted rows and
                    ' applies any column sort.
                    Dim viewRows As List(Of DataRow) = dt.DefaultView.Cast(Of DataRowView)().Select(Function(v) v.Row).ToList()
                    ' New rows are appended to viewRows as they are created, so grid row indexes
                    ' keep mapping to the right DataRow.
                    Dim iRowCopyDataTable As Integer = viewRows.Count

                    ' Without a current cell there is no start position, and nothing is written.
                    If IsNothing(dgv.CurrentCell) = False Then
                        rowCopy = dgv.CurrentCell.RowIndex
                        iColCopy = dgv.CurrentCell.ColumnIndex


                        ' Grid column 0 is the ID in both grids, since it is the first column of
                        ' each query, so a paste starting there is refused.
                        Dim canPasteTo_dgvTeacherTimeTable As Boolean = False


                        'the DataGridView Column Header of Datagrirdview 1st column should be null

                        If iColCopy = 0 And (dgv.Name = "dgvTeacherNames" Or dgv.Name = "dgvTeachers") Then
                            canPasteTo_dgvTeacherTimeTable = True
                        End If

                        ' The pasted width must fit inside the table. For the 7-column timetable,
                        ' starting at column 4 with 3 fields covers columns 4 to 6; starting at
                        ' column 5 gives 5 + 3 = 8 > 7 and is rejected.
                        If iColCopy + dtExcel.Columns.Count > iColCopyDataTable Or canPasteTo_dgvTeacherTimeTable Then
                            If canPasteTo_dgvTeacherTimeTable Then
                                MessageBox.Show("Δεν μπορείτε να αλλάξετε τα IDs")
                            Else
                                MessageBox.Show("The copy values doesn't mach with the columns headers")
                            End If
                        Else
                            For Each excelRow As DataRow In dtExcel.Rows

                                ' When the paste runs past the last row, a blank DataRow is added
                                ' to the table and to viewRows, so the row index below stays
                                ' valid.
                                If rowCopy >= iRowCopyDataTable Then
                                    viewRows.Add(dt.Rows.Add())
                                    iRowCopyDataTable += 1
                                End If
                                Dim iColPaste As Integer = iColCopy
                                For Each excelColumn As DataColumn In dtExcel.Columns
                                    ' The grid column index is used directly as the DataTable
                                    ' column index, which relies on the grid columns following the
                                    ' table's column order.
                                    viewRows(rowCopy)(iColPaste) = excelRow(excelColumn)
                                    iColPaste += 1
                                Next
                                ' After the loop, rowCopy points one past the last pasted row.
                                ' Pasting 3 lines from row 2 leaves it at 5.
                                rowCopy += 1
                            Next
                        End If
                    End If
                    ' Rebinding refreshes the grid with the written values. The current cell is
                    ' then placed at the starting column on the row after the paste.
                    dgv.DataSource = Nothing
                    dgv.DataSource = dt
                    dgv.CurrentCell = dgv(iColCopy, rowCopy)
                Else
                    MessageBox.Show("Clipboard data does not seem to be copied from Excel!")
                End If
            Else
                MessageBox.Show("Clipboard is empty!")
            End If
        Catch ex As Exception
            ' Any failure, such as text that cannot go into an integer column, is shown as a
            ' message. Rows already written stay in the table.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Serves both grids, so sender is used late-bound as the grid. A right-click on a cell first
    ''' makes that cell current, so a paste from the menu starts where the user clicked. The menu
    ''' items are rebuilt on each right-click.
    ''' </summary>
    Private Sub dgvTeacherNames_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvTeacherNames.MouseDown, dgvTeachers.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.Cursor = Cursors.WaitCursor
            ContextMenuStrip1.Items.Clear()
            ' RowIndex and ColumnIndex are -1 when the click lands on a header or an empty area,
            ' and then no menu items are added.
            Dim hti As DataGridView.HitTestInfo = sender.HitTest(e.X, e.Y)
            If hti.RowIndex <> -1 Then
                If hti.ColumnIndex <> -1 Then
                    sender.CurrentCell = sender.Item(hti.ColumnIndex, hti.RowIndex)
                    If hti.Type = DataGridViewHitTestType.Cell Then
                        sender.ContextMenuStrip = ContextMenuStrip1
                        ContextMenuStrip1.Items.Add("Αντιγραφή")
                        ContextMenuStrip1.Items.Add("Επικόλληση από EXCEL")
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Items are matched by their text, which must equal the strings added in the MouseDown
    ''' handler. The target grid is picked by which tab is visible.
    ''' </summary>
    Private Sub ContextMenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        If e.ClickedItem.Text = "Επικόλληση από EXCEL" Then
            If TabPage3.Visible = True Then
                Call PasteFromExcel(dgvTeacherNames)
            End If

            If TabPage2.Visible = True Then
                Call PasteFromExcel(dgvTeachers)
            End If
        End If
        If e.ClickedItem.Text = "Αντιγραφή" Then
            If TabPage3.Visible = True Then
                Clipboard.SetDataObject(dgvTeacherNames.GetClipboardContent())
            End If

            If TabPage2.Visible = True Then
                Clipboard.SetDataObject(dgvTeachers.GetClipboardContent())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by both grids. Ctrl+V always goes through PasteFromExcel on the focused grid, and
    ''' Ctrl+C puts the grid's selected cells on the clipboard.
    ''' </summary>
    Private Sub dgvTeacherNames_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvTeacherNames.KeyDown, dgvTeachers.KeyDown
        If e.Control AndAlso e.KeyCode = Keys.V Then
            Call PasteFromExcel(sender)
        End If
        If e.Control AndAlso e.KeyCode = Keys.C Then
            Clipboard.SetDataObject(sender.GetClipboardContent())
        End If
    End Sub
    ''' <summary>
    ''' Holds the table bound to dgvTeachers. It is Nothing until the first load, which needsSaving
    ''' allows for.
    ''' </summary>
    Dim dgvTeachers_DataSource As DataTable

    ''' <summary>
    ''' Returns text for use inside a single-quoted SQL literal. Nothing and DBNull become an empty
    ''' string, and each quote is doubled, so O'Neil becomes O''Neil. Callers add the surrounding
    ''' quotes.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return value.ToString().Replace("'", "''")
    End Function

    ''' <summary>
    ''' Writes deleted, then modified, then added rows, then accepts the changes, so the reload
    ''' that follows finds nothing left to save.
    ''' </summary>
    Private Sub savedgvTeachers()
        Dim a As String

        Dim dt As DataTable


        'Deleted Rows
        Dim changeTableDeleted As DataTable
        ' GetChanges returns a copy holding only rows in that state, or Nothing when there are
        ' none.
        changeTableDeleted = dgvTeachers_DataSource.GetChanges(DataRowState.Deleted)
        If IsNothing(changeTableDeleted) = False Then
            Dim RowIDsToDelete As New List(Of Integer)

            For Each rowID As DataRow In changeTableDeleted.Rows
                ' A deleted row only exposes its Original version, so reading the current version
                ' would throw.
                RowIDsToDelete.Add(rowID("TimeTableID", DataRowVersion.Original))
            Next

            ' IDs 4 and 9 join to 4', '9, and the outer quotes below make IN ('4', '9').
            Dim query As String = String.Join("', '", RowIDsToDelete.Select(Function(x) x.ToString()).ToArray())

            a = "DELETE FROM TimeTable WHERE TimeTableID IN ('" & query & "')"
            RunSqlAccessR(a, -10, 0)
        End If

        'Modified Rows
        Dim changeTableModifies As DataTable
        ' Each modified row rewrites all six fields of the record with its TimeTableID, not only
        ' the changed cells.
        changeTableModifies = dgvTeachers_DataSource.GetChanges(DataRowState.Modified)
        If IsNothing(changeTableModifies) = False Then
            For Each row As DataRow In changeTableModifies.Rows
                ' A row with no ID keeps 0, so its UPDATE targets TimeTableID 0.
                Dim TimetablID As Integer = 0
                If IsDBNull(row("TimeTableID")) = False Then
                    TimetablID = CInt(row("TimeTableID"))
                End If
                Dim TeacherName As String = ""
                ' A DBNull cell is not Nothing, and its ToString gives an empty string, so empty
                ' cells are saved as ''.
                If IsNothing(row("Ονοματεπώνυμο")) = False Then
                    TeacherName = row("Ονοματεπώνυμο").ToString()
                End If
                Dim Day As String = ""
                If IsNothing(row("Μέρα")) = False Then
                    Day = row("Μέρα").ToString()
                End If
                Dim Period As Integer = 0
                ' A blank period stays 0. Text such as 3 converts to the number 3, while text that
                ' is not a number throws here and stops the save after the statements already run.
                If IsNothing(row("Περίοδος")) = False AndAlso row("Περίοδος").ToString() <> "" Then
                    ' Non-empty period text must convert to Integer.
                    Period = row("Περίοδος").ToString()
                End If
                Dim Subject As String = ""
                If IsNothing(row("Μάθημα")) = False Then
                    Subject = row("Μάθημα").ToString()
                End If
                Dim Room As String = ""
                If IsNothing(row("Αίθουσα")) = False Then
                    Room = row("Αίθουσα").ToString()
                End If
                Dim TmSynd As String = ""
                If IsNothing(row("Τμήμα/Συνδιδασκαλία-Ομάδα")) = False Then
                    TmSynd = row("Τμήμα/Συνδιδασκαλία-Ομάδα").ToString()
                End If

                ' Period and ID go in unquoted as numbers, and text fields pass through SqlText
                ' inside quotes.
                a = "UPDATE TimeTable SET TeacherName = '" & SqlText(TeacherName) & "', Day = '" & SqlText(Day) & "', Period = " & Period & ", Subject = '" & SqlText(Subject) & "' ,Room = '" & SqlText(Room) & "', TmSynd = '" & SqlText(TmSynd) & "' WHERE  TimeTableID=" & TimetablID
                RunSqlAccessR(a, -10, 0)

            Next
        End If


        'Added Rows
        Dim changeTableAdded As DataTable
        ' Added rows are inserted without their TimeTableID, so the database assigns the key.
        changeTableAdded = dgvTeachers_DataSource.GetChanges(DataRowState.Added)
        If IsNothing(changeTableAdded) = False Then
            For Each row As DataRow In changeTableAdded.Rows
                Dim TimetablID As Integer = 0
                If IsDBNull(row("TimeTableID")) = False Then
                    TimetablID = CInt(row("TimeTableID"))
                End If
                Dim TeacherName As String = ""
                If IsNothing(row("Ονοματεπώνυμο")) = False Then
                    TeacherName = row("Ονοματεπώνυμο").ToString()
                End If
                Dim Day As String = ""
                If IsNothing(row("Μέρα")) = False Then
                    Day = row("Μέρα").ToString()
                End If
                Dim Period As Integer = 0
                If IsNothing(row("Περίοδος")) = False AndAlso row("Περίοδος").ToString() <> "" Then
                    Period = row("Περίοδος").ToString()
                End If
                Dim Subject As String = ""
                If IsNothing(row("Μάθημα")) = False Then
                    Subject = row("Μάθημα").ToString()
                End If
                Dim Room As String = ""
                If IsNothing(row("Αίθουσα")) = False Then
                    Room = row("Αίθουσα").ToString()
                End If
                Dim TmSynd As String = ""
                If IsNothing(row("Τμήμα/Συνδιδασκαλία-Ομάδα")) = False Then
                    TmSynd = row("Τμήμα/Συνδιδασκαλία-Ομάδα").ToString()
                End If

                ' An added row needs a teacher name, a day and a non-zero period. A row without a
                ' period, for example, is skipped without a message.
                If TeacherName <> "" And Day <> "" And Period <> 0 Then
                    ' The teacher name must exactly match a FullName in Teachers, or the row is
                    ' not inserted.
                    a = "SELECT FullName FROM Teachers WHERE FullName='" & SqlText(TeacherName) & "'"
                    dt = RunSqlAccessR(a, -10, 0)
                    If dt.Rows.Count <> 0 Then

                        a = "INSERT INTO TimeTable (TeacherName,Day,Period,Subject,Room,TmSynd) VALUES ('" & SqlText(TeacherName) & "', '" & SqlText(Day) & "', " & Period & ", '" & SqlText(Subject) & "', '" & SqlText(Room) & "', '" & SqlText(TmSynd) & "')"
                        RunSqlAccessR(a, -10, 0)
                    End If
                End If

            Next
        End If
        ' Skipped added rows are accepted too, so they no longer count as pending. The following
        ' reload replaces the table anyway.
        dgvTeachers_DataSource.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Runs in two passes. The first collects the grid's IDs and deletes every teacher not among
    ''' them, plus any timetable rows whose teacher no longer exists. The second inserts or updates
    ''' each named row, then reloads the grid.
    ''' </summary>
    Private Sub cmdSaveTeacherNames_Click(sender As Object, e As EventArgs) Handles cmdSaveTeacherNames.Click


        Dim a As String

        Dim dt As DataTable

        Dim arrTeacherIDs() As Integer
        ' A TeacherID cell holding DBNull contributes 0 to the list of kept IDs.
        For Each row As DataGridViewRow In dgvTeacherNames.Rows
            Dim TeacherID As Integer = 0
            If IsDBNull(row.Cells("TeacherID").Value) = False Then
                TeacherID = row.Cells("TeacherID").Value
            End If

            Dim i As Integer = 0

            ' The array grows by one per row. It starts at one element, and after 3 rows Length is
            ' 3, so ReDim Preserve to index 3 makes room for the fourth.
            If IsNothing(arrTeacherIDs) Then
                ReDim arrTeacherIDs(i)
            Else
                ' Use the Preserve keyword to increase the size of the array by 
                ' 1, without discarding the existing entries in the array.
                i = arrTeacherIDs.Length
                ReDim Preserve arrTeacherIDs(i)
            End If
            arrTeacherIDs(i) = TeacherID
        Next

        Dim teacherIDList As String = String.Join("', '", arrTeacherIDs.Select(Function(x) x.ToString()).ToArray())

        ' Teachers removed from the grid are deleted here. The timetable cleanup must run after
        ' this, because it relies on the shrunken Teachers table.
        a = "DELETE FROM Teachers WHERE TeacherID NOT IN ('" & teacherIDList & "')"
        RunSqlAccessR(a, -10, 0)
        a = "DELETE FROM TimeTable WHERE TeacherName NOT IN (SELECT FullName FROM Teachers)"
        RunSqlAccessR(a, -10, 0)

        For Each row As DataGridViewRow In dgvTeacherNames.Rows
            Dim TeacherID As Integer = 0
            If IsDBNull(row.Cells("TeacherID").Value) = False Then
                TeacherID = row.Cells("TeacherID").Value
            End If

            Dim PMP As String = ""
            If IsNothing(row.Cells("PMP").Value) = False Then
                PMP = row.Cells("PMP").Value.ToString()
            End If

            ' An empty TotSub is saved as 7, and the other numeric fields default to 0 and NoSubs
            ' to False.
            Dim TotSub As Integer = 7
            If IsNothing(row.Cells("TotSub").Value) = False Then
                If IsDBNull(row.Cells("TotSub").Value) = False Then
                    TotSub = row.Cells("TotSub").Value
                End If
            End If
            Dim TPforSub As Integer = 0
            If IsNothing(row.Cells("TPforSub").Value) = False Then
                If IsDBNull(row.Cells("TPforSub").Value) = False Then
                    TPforSub = row.Cells("TPforSub").Value
                End If
            End If
            Dim NoSubs As Boolean = False
            If IsNothing(row.Cells("NoSubs").Value) = False Then
                If IsDBNull(row.Cells("NoSubs").Value) = False Then
                    NoSubs = row.Cells("NoSubs").Value
                End If
            End If

            Dim TPforSub2 As Integer = 0
            If IsNothing(row.Cells("TPforSub2").Value) = False Then
                If IsDBNull(row.Cells("TPforSub2").Value) = False Then
                    TPforSub2 = row.Cells("TPforSub2").Value
                End If
            End If

            Dim TeacherName As String = ""
            If IsNothing(row.Cells("Ονοματεπώνυμο").Value) = False Then
                TeacherName = row.Cells("Ονοματεπώνυμο").Value.ToString()
            End If

            ' A row with a blank name is neither inserted nor updated. If it has an ID, that ID
            ' was still kept by the delete above.
            If TeacherName <> "" Then

                ' The ID decides insert or update. A new row with no ID (0) finds no teacher and
                ' is inserted.
                a = "SELECT FullName FROM Teachers WHERE TeacherID=" & TeacherID
                dt = RunSqlAccessR(a, -10, 0)

                If dt.Rows.Count = 0 Then

                    ' NoSubs is written as 1 or 0.
                    a = "INSERT INTO Teachers (PMP,FullName,TotSub,TPforSub,NoSubs,TPforSub2) VALUES ('" & SqlText(PMP) & "', '" & SqlText(TeacherName) & "', " & TotSub & ", " & TPforSub & ", " & If(NoSubs, 1, 0) & ", " & TPforSub2 & ")"
                    RunSqlAccessR(a, -10, 0)


                    ' Each new teacher gets 40 empty timetable rows: 5 days times periods 1 to 8.
                    Dim days() As String = New String() {"Δευτέρα", "Τρίτη", "Τετάρτη", "Πέμπτη", "Παρασκευή"}
                    Dim ii As Integer
                    Dim iii As Integer

                    For ii = 0 To 4 'Days Monday to Friday
                        For iii = 1 To 8 'Perios from 1 to 8

                            a = "INSERT INTO TimeTable (TeacherName,Day,Period,Subject,Room,TmSynd) VALUES ('" & SqlText(TeacherName) & "', '" & days(ii) & "', " & iii & ", '', '', '')"
                            RunSqlAccessR(a, -10, 0)
                        Next
                    Next


                Else

                    ' dt was read before this update, so it still holds the old FullName. The next
                    ' statement uses it to move that teacher's timetable rows to the new name.
                    a = "UPDATE Teachers SET PMP ='" & SqlText(PMP) & "', FullName ='" & SqlText(TeacherName) & "', TotSub =" & TotSub & ", TPforSub=" & TPforSub & ", NoSubs=" & If(NoSubs, 1, 0) & ", TPforSub2=" & TPforSub2 & " WHERE TeacherID=" & TeacherID
                    RunSqlAccessR(a, -10, 0)
                    a = "UPDATE TimeTable SET TeacherName ='" & SqlText(TeacherName) & "' WHERE TeacherName='" & SqlText(dt.Rows(0)("FullName")) & "'"

                    RunSqlAccessR(a, -10, 0)

                End If
            End If
        Next

        Call Load_dgvTeacherNames()

        CopyTableTimeTable_()
    End Sub

    ''' <summary>
    ''' After the save, AcceptChanges has cleared the pending state, so the reload does not prompt
    ''' again.
    ''' </summary>
    Private Sub cmdSavedgvTeachers_Click(sender As Object, e As EventArgs) Handles cmdSavedgvTeachers.Click
        Me.Cursor = Cursors.WaitCursor
        Call savedgvTeachers()
        Call Load_dgvTeachers()
        CopyTableTimeTable_()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdAutoGenarateUsers_Click(sender As Object, e As EventArgs) Handles cmdAutoGenarateUsers.Click

        Dim dt As DataTable
        Dim a As String

        ' A single counter serves every row, so each new user takes the first free number at or
        ' above the last one used.
        Dim PMPPassword As Integer = 4000

        For Each row As DataGridViewRow In dgvTeacherNames.Rows
            ' Only rows whose PMP is empty are handled. A DBNull PMP gives an empty ToString and
            ' is included.
            If IsNothing(row.Cells("PMP").Value) = False Then

                If row.Cells("PMP").Value.ToString.Length = 0 Then
                    Dim FullName As String
                    FullName = row.Cells("Ονοματεπώνυμο").Value
                    Dim tmp As String

                    tmp = FullName
                    ' Turns hyphens into spaces and collapses repeated spaces until none remain,
                    ' so X-Y  Z becomes X Y Z.
                    Do
                        tmp = Replace(tmp, "-", " ")
                        tmp = Replace(tmp, "  ", " ")
                    Loop While InStr(tmp, "  ") <> 0

                    ' Only the first two words are used. With a single word the second part is a
                    ' dot, and a third word is ignored.
                    Dim FirstName As String = tmp
                    Dim LastName As String = "."

                    If tmp.Contains(" ") Then
                        FirstName = Split(tmp, " ")(0)
                        LastName = Split(tmp, " ")(1)
                    End If


                    Dim LName As String
                    Dim FName As String

                    ' Both words pass through GreekToRoman. The user name is the romanized first
                    ' word plus the first letter of the romanized second word, so abc and def give
                    ' abcd.
                    LName = frmRegistration_RegisterStudent.GreekToRoman(FirstName)
                    FName = frmRegistration_RegisterStudent.GreekToRoman(LastName)

                    Dim userName As String
                    userName = LName
                    If FName.Length > 0 Then
                        userName = userName & Strings.Left(FName, 1)
                    End If


                    ' While the name is taken, the counter is appended to the name built so far.
                    ' If abcd is taken it tries abcd1, then abcd12, then abcd123.
                    Dim UserNameTemp As String = userName
                    Dim i As Integer = 1
                    Do
                        a = "SELECT UserName FROM tblUsers WHERE UserName='" & SqlText(UserNameTemp) & "'"
                        dt = RunSqlAccessR(a, -10, 0)
                        If dt.Rows.Count > 0 Then
                            UserNameTemp = UserNameTemp & i.ToString
                            i += 1
                        End If
                    Loop While dt.Rows.Count <> 0

                    userName = UserNameTemp


                    ' Raises the counter until no user has this userPMP. Each insert below happens
                    ' before the next row, so the next teacher cannot get the same number.
                    Dim PMP As String = PMPPassword.ToString
                    Do
                        a = "SELECT [userPMP] FROM tblUsers WHERE [userPMP]='" & PMP & "'"
                        dt = RunSqlAccessR(a, -10, 0)
                        If dt.Rows.Count > 0 Then
                            PMPPassword += 1
                            PMP = PMPPassword.ToString
                        End If
                    Loop While dt.Rows.Count <> 0

                    Dim userSpecialty As String
                    Dim userPassword As String
                    Dim userPrivilages As Integer
                    Dim userApproved As Integer

                    userSpecialty = "Ειδικότητα"
                    ' A fixed built-in password is used unless the password box has text without
                    ' quotes. Encrypt gets that text as both of its arguments.
                    userPassword = Encrypt("1234", "1234")
                    If txtPassword.Text <> "" And Not txtPassword.Text.Contains("'") And Not txtPassword.Text.Contains("""") Then userPassword = Encrypt(txtPassword.Text, txtPassword.Text)
                    userPrivilages = 5
                    userApproved = 1

                    Dim xGUID As String

                    xGUID = ""
                    Dim Ver As Integer = 2
                    Dim TeMobile As String = ""
                    Dim userEmail As String = ""
                    Dim YPPANemail As String = ""


                    ' The second word is stored in userFirstName and the first word in
                    ' userLastName.
                    a = ("INSERT INTO tblUsers ([UserName],[userFirstName],[userLastName],[userPMP],[userSpecialty],[userPassword],[userPrivilages],[userApproved],[xGUID],[Ver],[TeMobile], userEmail, YPPANemail)" &
                             " VALUES ('" & SqlText(userName) & "', '" & SqlText(LastName) & "', '" & SqlText(FirstName) & "', '" & PMP & "', '" & userSpecialty & "', '" & userPassword & "', " &
                             userPrivilages & ", " & userApproved & ", '" & xGUID & "', " & Ver & ", '" & TeMobile & "', '" & userEmail & "', '" & YPPANemail & "')")
                    RunSqlAccessR(a, -10, 0)

                    ' The PMP is matched by FullName, so every teacher row with the same name gets
                    ' this PMP.
                    a = ("UPDATE Teachers SET PMP = '" & PMP & "' WHERE FullName = '" & SqlText(FullName) & "'")
                    RunSqlAccessR(a, -10, 0)

                End If
            End If
        Next
        ' The reload shows the new PMPs, so a second click skips these teachers.
        Call Load_dgvTeacherNames()

    End Sub
    ''' <summary>
    ''' Every keystroke in any filter box reruns Load_dgvTeachers, including its unsaved-changes
    ''' prompt.
    ''' </summary>
    Private Sub txtTeacherName_TextChanged(sender As Object, e As EventArgs) Handles _
        txtTeacherName.TextChanged,
        txtDay.TextChanged,
        txtPeriod.TextChanged,
        txtSubject.TextChanged,
        txtRoom.TextChanged,
        txtTmSynd.TextChanged

        Load_dgvTeachers()

    End Sub

    ''' <summary>
    ''' Returns True when the timetable table has any deleted, modified or added row. It returns
    ''' False before the first load.
    ''' </summary>
    Function needsSaving() As Boolean
        Dim result As Boolean = False
        If IsNothing(dgvTeachers_DataSource) = False Then
            Dim changeTableDeleted As DataTable
            changeTableDeleted = dgvTeachers_DataSource.GetChanges(DataRowState.Deleted)
            If IsNothing(changeTableDeleted) = False Then
                result = True
            End If

            Dim changeTableModifies As DataTable
            changeTableModifies = dgvTeachers_DataSource.GetChanges(DataRowState.Modified)
            If IsNothing(changeTableModifies) = False Then
                result = True
            End If

            Dim changeTableAdded As DataTable
            changeTableAdded = dgvTeachers_DataSource.GetChanges(DataRowState.Added)
            If IsNothing(changeTableAdded) = False Then
                result = True
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Rebuilds the grid so it switches between combo-box columns and plain columns.
    ''' </summary>
    Private Sub chkAllowNewEntries_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllowNewEntries.CheckedChanged
        Call Load_dgvTeachers()
    End Sub
End Class
