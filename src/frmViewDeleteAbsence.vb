''' <summary>
''' Lists absence records together with student details in a grid, shows totals and an average per
''' recorded day, and deletes the absences the user selects. On load, LoadDgv joins the shared
''' Absence_ table with Students_ on StudentID into a new DataTable bound to the grid. Deleting
''' issues a SQL DELETE for each selected grid row, removes the matching rows from Absence_ in
''' memory, and then calls LoadDgv again so the grid, totals and average reflect the updated table.
''' A selection handler keeps a label in step with how many rows are selected.
''' </summary>
Public Class frmViewDeleteAbsence

    Private Sub frmViewDeleteAbsence_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadDgv()
        SetSelect(Me)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid's table from scratch on every call. Group Join with DefaultIfEmpty makes
    ''' this a left join, so an absence whose StudentID has no student row is still shown, with AM
    ''' "0" and "N/A" for the name and class fields.
    ''' </summary>
    Private Sub LoadDgv()
        'line tha travaei tis allages me LINQ
        Dim studAbs = From Absence In Absence_
                      Group Join Student In Students_ On Absence("StudentID") Equals Student("StudentID") Into Group
                      From S In Group.DefaultIfEmpty
                      Select AbsenceID = Absence("AbsenceID"), StudentID = Absence("StudentID"), AbDate = Absence("AbDate"), TmSynd = Absence("TmSynd"), Subject = Absence("Subject"), Period = Absence("Period"), Teacher = Absence("Teacher"), Delay = Absence("Delay"),
                             AM = If(IsNothing(S), "0", S("AM")),
                             LastName = If(IsNothing(S), "N/A", S("LastName")), FirstName = If(IsNothing(S), "N/A", S("FirstName")), stClass = If(IsNothing(S), "N/A", S("Class"))

        ' A new table is created on each call and becomes the grid's data source, so the grid
        ' never edits Absence_ directly.
        Dim vpDataTable As New DataTable
        vpDataTable.Columns.Add("AbsenceID", Type.GetType("System.Int32"))
        vpDataTable.Columns.Add("StudentID", Type.GetType("System.Int32"))
        vpDataTable.Columns.Add("AM", Type.GetType("System.String"))
        vpDataTable.Columns.Add("LastName", Type.GetType("System.String"))
        vpDataTable.Columns.Add("FirstName", Type.GetType("System.String"))
        vpDataTable.Columns.Add("Class", Type.GetType("System.String"))
        vpDataTable.Columns.Add("AbDate", Type.GetType("System.DateTime"))
        vpDataTable.Columns.Add("TmSynd", Type.GetType("System.String"))
        vpDataTable.Columns.Add("Subject", Type.GetType("System.String"))
        vpDataTable.Columns.Add("Period", Type.GetType("System.Int32"))
        vpDataTable.Columns.Add("Teacher", Type.GetType("System.String"))
        vpDataTable.Columns.Add("Delay", Type.GetType("System.Int32"))

        Dim vnDataRow As DataRow
        ' Each joined result becomes one row. An absence matching several student rows yields one
        ' row per match, and one row if it matches none.
        For Each Absence In studAbs
            vnDataRow = vpDataTable.NewRow
            vnDataRow.Item("AbsenceID") = Absence.AbsenceID
            vnDataRow.Item("StudentID") = Absence.StudentID
            vnDataRow.Item("AbDate") = Absence.AbDate
            vnDataRow.Item("TmSynd") = Absence.TmSynd
            vnDataRow.Item("Subject") = Absence.Subject
            vnDataRow.Item("Period") = Absence.Period
            vnDataRow.Item("Teacher") = Absence.Teacher
            vnDataRow.Item("Delay") = Absence.Delay
            vnDataRow.Item("AM") = Absence.AM
            vnDataRow.Item("LastName") = Absence.LastName
            vnDataRow.Item("FirstName") = Absence.FirstName
            vnDataRow.Item("Class") = Absence.stClass
            vpDataTable.Rows.Add(vnDataRow)
        Next

        dgvViewDeleteAbsence.DataSource = vpDataTable
        dgvViewDeleteAbsence.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' This total counts grid rows, and the average further down reads it back from this label.
        lblTotalAbs.Text = vpDataTable.Rows.Count

        ' Binding can leave a row selected, so the selection is cleared and a delete always needs
        ' an explicit choice.
        dgvViewDeleteAbsence.ClearSelection()

        'Compute total Days that the Program records as School Days (the distinct Days on which records were inserted)
        Dim DaysAbsence = From Absence In Absence_
                          Group By AbDate = Absence("AbDate") Into Group
                          From g In Group
                          Select g("AbDate") Distinct

        lblTotDays.Text = DaysAbsence.Count
        ' With no absences both counts are 0, and the average is shown as 0.
        ' Example: 12 entries over 4 dates shows 3. The values are read back from the
        ' labels, so both must be set before this line.
        If CDbl(lblTotDays.Text) = 0 Then lblMO.Text = 0 Else lblMO.Text = CDbl(lblTotalAbs.Text) / CDbl(lblTotDays.Text)

    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        Cursor = Cursors.WaitCursor
        Dim Query As String

        Dim vpDGVRows = dgvViewDeleteAbsence.SelectedRows
        ' Nothing compared with an Integer means 0, so this branch runs when at least one row is
        ' selected.
        If (vpDGVRows.Count <> Nothing) Then
            If (MsgBox("Θέλετε σίγουρα να διαγράψετε " & vpDGVRows.Count & " επιλεγμένη(ες) απουσία(ες);", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Δεν έχετε επιλέξει απουσία")) = MsgBoxResult.Yes Then
                For Each vnDataRow In vpDGVRows
                    ' When the row has an AbsenceID, it deletes by that key. Otherwise it matches
                    ' on date, period and student, which can remove more than one record.
                    If Not IsDBNull(vnDataRow.cells("AbsenceID").value) Then
                        Query = "DELETE FROM Absence WHERE (((AbsenceID)=" & vnDataRow.cells("AbsenceID").value & "));"
                    Else
                        Query = "DELETE FROM Absence WHERE AbDate='" & vnDataRow.cells("AbDate").value & "' AND Period=" & vnDataRow.cells("Period").value & " AND StudentID=" & vnDataRow.cells("StudentID").value & ";"
                    End If
                    RunSqlAccessR(Query, -10, 0)

                    Dim vnFilter As String
                    ' The same key or match is rebuilt as a DataTable filter so the in-memory
                    ' Absence_ rows match what was deleted from the database.
                    If Not IsDBNull(vnDataRow.cells("AbsenceID").value) Then
                        vnFilter = "AbsenceID = " & vnDataRow.cells("AbsenceID").value & ""
                    Else
                        vnFilter = "AbDate='" & vnDataRow.cells("AbDate").value & "' AND Period=" & vnDataRow.cells("Period").value & " AND StudentID=" & vnDataRow.cells("StudentID").value & ""
                    End If
                    ' Select returns an array, so removing its rows from Absence_ inside the loop
                    ' does not disturb the loop.
                    Dim ldrRows = Absence_.Select(vnFilter)
                    For Each vnRow As DataRow In ldrRows
                        Absence_.Rows.Remove(vnRow)
                    Next

                Next
                ' Reloads only once, after every selected row has been handled, so the totals and
                ' average come from the reduced Absence_.
                LoadDgv()
            End If
        Else
            MsgBox("Δεν έχετε επιλέξει απουσία. Παρακαλώ επιλέξτε απουσία(ες) και δοκιμάστε ξανά", MsgBoxStyle.Information, "Δεν έχετε επιλέξει απουσία")
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub dgvViewDeleteAbsence_SelectionChanged(sender As Object, e As EventArgs) Handles dgvViewDeleteAbsence.SelectionChanged
        ' Runs whenever the user changes the selection, including after ClearSelection in LoadDgv,
        ' so the label shows the "nothing selected" message after each reload.
        Dim Sel As Integer = dgvViewDeleteAbsence.SelectedRows.Count
        If Sel = 0 Then
            lblSelected.Text = "Δεν έχετε επιλέξει καμία καταχώρηση."
        Else
            lblSelected.Text = "Έχετε επιλέξει " & Sel & " καταχωρήσεις."
        End If
    End Sub
End Class
