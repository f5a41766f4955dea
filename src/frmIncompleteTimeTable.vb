''' <summary>
''' Lists timetable periods that have a subject, and for the selected period lists teachers who are
''' free at that day and period, so a period can be given a teacher or have its teacher removed.
''' Double-clicking a listed teacher assigns them to the selected period. Double-clicking a period,
''' after a Yes/No confirmation, clears its teacher. Every change ends in LoadIncompletePeriods,
''' which rebinds the period list, restores the selection by the row index kept in
''' CurrentSelectedRow, and then refreshes the teacher list.
''' </summary>
Public Class frmIncompleteTimeTable
    ''' <summary>
    ''' Holds the index of the last selected period row, or -1 when there is none, so a reload can
    ''' put the cursor back at the same position.
    ''' </summary>
    Dim CurrentSelectedRow As Integer = -1 'Keep track of the current selected row

#Region "Items Handlers"
    Private Sub frmIncompleteTimeTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadIncompletePeriods()
    End Sub

#End Region
#Region "Functions"
    Private Sub LoadIncompletePeriods()
        Dim SqlSt As String
        ' When unchecked, only periods with a subject but no teacher are shown; when checked,
        ' every period with a subject is shown, sorted by teacher.
        If chkShowAll.Checked Then
            SqlSt = "SELECT TimeTableID, TeacherName AS Καθηγητής, Day AS Μέρα, Period AS Περίοδος, Subject AS Μάθημα, Room AS Αίθουσα, TmSynd AS [Τμ/Συνδ] FROM TimeTable WHERE Subject<>'' ORDER BY Καθηγητής"
        Else
            SqlSt = "SELECT TimeTableID, TeacherName AS Καθηγητής, Day AS Μέρα, Period AS Περίοδος, Subject AS Μάθημα, Room AS Αίθουσα, TmSynd AS [Τμ/Συνδ] FROM TimeTable WHERE TeacherName='' AND Subject<>''"
        End If
        Dim dt As DataTable = RunSqlAccessR(SqlSt, -10, 0)
        ' Detaching the handler keeps the rebinding and the CurrentCell change from running the
        ' teacher query mid-load; it is run once explicitly below instead.
        RemoveHandler dgvIncompletePeriods.SelectionChanged, AddressOf dgvIncompletePeriods_SelectionChanged
        With dgvIncompletePeriods
            .DataSource = dt
            .Columns("TimeTableID").Visible = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            If .RowCount > 0 Then
                'MarkCurrentCell
                If CurrentSelectedRow = -1 Then
                    .CurrentCell = .Item("Μέρα", 0)
                Else
                    ' The index is clamped to the last row. For example, if row 5 of 6 was
                    ' selected and the assignment removed that row from the list, 5 rows remain
                    ' and row 4 is selected.
                    If .RowCount > CurrentSelectedRow Then
                        .CurrentCell = .Item("Μέρα", CurrentSelectedRow)
                    Else
                        .CurrentCell = .Item("Μέρα", .RowCount - 1)
                    End If
                End If
                CurrentSelectedRow = .CurrentRow.Index
                dgvIncompletePeriods_SelectionChanged(Nothing, Nothing)
            Else
                ' With no periods left, the selection is reset and the teacher list is emptied so
                ' it cannot refer to a period that is gone.
                CurrentSelectedRow = -1
                dgvAvailableTeavhers.DataSource = Nothing
            End If
            AddHandler dgvIncompletePeriods.SelectionChanged, AddressOf dgvIncompletePeriods_SelectionChanged
        End With
    End Sub
#End Region

    Private Sub dgvIncompletePeriods_SelectionChanged(sender As Object, e As EventArgs) Handles dgvIncompletePeriods.SelectionChanged
        dgvAvailableTeavhers.DataSource = Nothing
        If Not IsNothing(dgvIncompletePeriods.CurrentRow) Then
            If dgvIncompletePeriods.CurrentRow.IsNewRow Then Exit Sub
            Dim TimeTableID As Integer = dgvIncompletePeriods.CurrentRow.Cells("TimeTableID").Value
            Dim Meres As String = dgvIncompletePeriods.CurrentRow.Cells("Μέρα").Value
            Dim Period As Integer = dgvIncompletePeriods.CurrentRow.Cells("Περίοδος").Value
            ' A teacher counts as free when they have a TimeTable row for the same Day and Period
            ' with an empty Subject. The LEFT JOIN adds a specialty when one matches, and quotes
            ' in the day are doubled.
            Dim SqlSt As String = "SELECT TeacherName AS [Καθηγητής/τρια], userSpecialty AS Ειδικότητα FROM TimeTable JOIN Teachers ON TeacherName = FullName LEFT JOIN tblUsers ON PMP=userPMP WHERE Day='" & Replace(Meres, "'", "''") & "' AND Period=" & Period & " AND Subject='' ORDER BY [Καθηγητής/τρια]"
            Dim dt As DataTable = RunSqlAccessR(SqlSt, -10, 0)
            dgvAvailableTeavhers.DataSource = dt
            dgvAvailableTeavhers.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ' Records the new position so the next reload can restore it.
            CurrentSelectedRow = dgvIncompletePeriods.CurrentRow.Index
        End If
    End Sub

    Private Sub dgvAvailableTeavhers_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvAvailableTeavhers.CellDoubleClick
        If Not IsNothing(dgvAvailableTeavhers.CurrentRow) AndAlso Not dgvAvailableTeavhers.CurrentRow.IsNewRow Then
            Dim TimeTableID As Integer = dgvIncompletePeriods.CurrentRow.Cells("TimeTableID").Value
            Dim TeacherName As String = dgvAvailableTeavhers.CurrentRow.Cells("Καθηγητής/τρια").Value
            ' The TeacherName='' condition means the update changes only a period that still has
            ' no teacher, so a period that already has one is left as it is.
            Dim SqlSt As String = "UPDATE TimeTable SET TeacherName = '" & Replace(TeacherName, "'", "''") & "' WHERE TimeTableID =" & TimeTableID & " AND TeacherName=''"
            Dim dt As DataTable = RunSqlAccessR(SqlSt, -10, 0)
            LoadIncompletePeriods()
        End If
    End Sub

    Private Sub dgvIncompletePeriods_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvIncompletePeriods.CellDoubleClick
        If Not IsNothing(dgvIncompletePeriods.CurrentRow) AndAlso Not dgvIncompletePeriods.CurrentRow.IsNewRow Then
            If MessageBox.Show("Σίγουρα θέλετε να αφαιρέσετε την ώρα από τον καθηγητή;.", "Επιβεβαίωση", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False) = System.Windows.Forms.DialogResult.Yes Then
                Dim TimeTableID As Integer = dgvIncompletePeriods.CurrentRow.Cells("TimeTableID").Value
                ' Blanks the teacher only if one is set, which returns the period to the
                ' unassigned list.
                Dim SqlSt As String = "UPDATE TimeTable SET TeacherName = '' WHERE TimeTableID =" & TimeTableID & " AND TeacherName<>''"
                Dim dt As DataTable = RunSqlAccessR(SqlSt, -10, 0)
                LoadIncompletePeriods()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggling the checkbox switches the query between unassigned periods and all periods.
    ''' </summary>
    Private Sub chkShowAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAll.CheckedChanged
        LoadIncompletePeriods()
    End Sub
End Class
