''' <summary>
''' Lets the user tick approved activity categories and lists the students whose approved activities
''' fall in those categories, ranked by their summed DDK grade. On load, a grid of distinct approved
''' activities is filled with a Boolean Selected column. Each click on that column rebuilds a
''' comma-separated list of ticked category IDs and re-queries the student grid. Double-clicking a
''' student opens FrmDDK with its search and approve menus hidden, then moves to that student's
''' class and row.
''' </summary>
Public Class frmDDK_Search
    Private Sub frmDDK_Search_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The activity grid must be filled before a click handler can read its Selected and
        ' Activities_CategoryID columns.
        loadActivities()
    End Sub

    Private Sub loadActivities()
        Dim sql As String, dgtmp As DataTable

        ' "0 as Selected" starts every row unticked. DISTINCT over the chosen columns collapses
        ' duplicates that the join with Activities_ddk_Approve would otherwise produce.
        sql = "SELECT DISTINCT 0 as Selected, Activities_CategoryID ,Activity_MainName ,Activity_SecondaryName,Activity_ThirdName,Activities.ddkGrade FROM Activities_Categories JOIN Activities ON Activities.ActCategoryID=Activities_CategoryID JOIN Activities_ddk_Approve ON Activities.ActivityID=Activities_ddk_Approve.ActivityID WHERE Activities_ddk_Approve.Approved=1 ORDER BY Activity_MainName, Activity_SecondaryName, Activity_ThirdName, Activities.ddkGrade"
        dgtmp = RunSqlAccessR(sql, -10, 0)

        dgvActivities.DataSource = Nothing
        If dgtmp.Rows.Count > 0 Then
            ' Clone copies only the schema. A column's DataType can be changed only while the
            ' table holds no data, so the retyping happens before any rows are imported.
            Dim dgSource As DataTable = dgtmp.Clone()
            dgSource.Columns("Selected").DataType = Type.GetType("System.Boolean")

            For Each row As DataRow In dgtmp.Rows
                dgSource.ImportRow(row)
            Next

            ' With Selected typed as Boolean, the grid renders that column as checkboxes.
            dgvActivities.DataSource = dgSource
            ' The category ID stays in the data so the student query can use it, but the user does
            ' not see it.
            dgvActivities.Columns("Activities_CategoryID").Visible = False
            dgvActivities.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            dgvActivities.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            dgvActivities.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
        End If
    End Sub


    Private Sub dgvActivities_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvActivities.CellContentClick
        Dim sql As String
        Dim dgtmp As DataTable
        Dim sql4 As String = Nothing

        Cursor = Cursors.WaitCursor
        ' Only clicks in the Selected column continue. The checkbox value is flipped by hand
        ' before the ticked rows are collected.
        If e.ColumnIndex = dgvActivities.Columns("Selected").Index Then
            'ActivitySelection
            dgvActivities(e.ColumnIndex, e.RowIndex).Value = Not dgvActivities(e.ColumnIndex, e.RowIndex).Value
        Else
            Cursor = Cursors.Default
            Exit Sub
        End If

        ' For example, ticking categories 3 and 7 builds "3, 7, ". The final ", " is then trimmed,
        ' leaving "3, 7" for the IN clause.
        For Each Dr As DataGridViewRow In dgvActivities.Rows
            If Dr.Cells("Selected").Value Then
                sql4 = sql4 & Dr.Cells("Activities_CategoryID").Value.ToString & ", "
            End If
        Next
        If Not IsNothing(sql4) Then
            If sql4.Length > 2 Then
                sql4 = Microsoft.VisualBasic.Left(sql4, sql4.Length - 2)
            End If
        End If
        dgvStudents.DataSource = Nothing
        ' When nothing is ticked, sql4 stays Nothing, so the student grid is left empty and no
        ' query runs.
        If IsNothing(sql4) Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        ' Rows are grouped per student AM, name and class. Σύνολο ΔΔΚ sums ddkGrade over every
        ' matching approved activity, and the list is sorted with the highest total first.
        sql = "SELECT Activities_ActAM.ActAM AS ΑΜ, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα, SUM(Activities.DDKGrade) AS [Σύνολο ΔΔΚ] FROM Activities_Categories
JOIN Activities ON Activities.ActCategoryID=Activities_Categories.Activities_CategoryID
JOIN Activities_ActAM ON Activities_ActAM.ActivityID=Activities.ActivityID
JOIN Students ON Students.AM=Activities_ActAM.ActAM
JOIN Activities_ddk_Approve ON Activities_ddk_Approve.ActivityID=Activities.ActivityID

WHERE Activities_ddk_Approve.Approved=1 AND Activities_CategoryID IN (" & sql4 & ")
GROUP BY Activities_ActAM.ActAM, LastName, FirstName, Class
ORDER BY [Σύνολο ΔΔΚ] DESC, LastName, FirstName, Class, Activities_ActAM.ActAM"
        dgtmp = RunSqlAccessR(sql, -10, 0)
        dgvStudents.DataSource = dgtmp

        Cursor = Cursors.Default
    End Sub

    Private Sub dgvStudents_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStudents.CellDoubleClick
        ' A double-click on the header row gives a RowIndex of -1 and is ignored.
        If e.RowIndex < 0 Then Exit Sub

        Dim clmAM As Integer = dgvStudents.Columns("ΑΜ").Index
        Dim clmClass As Integer = dgvStudents.Columns("Τμήμα").Index
        Dim am As String = dgvStudents(clmAM, e.RowIndex).Value
        Dim cls As String = dgvStudents(clmClass, e.RowIndex).Value
        Dim ddkForm As FrmDDK = New FrmDDK()

        ddkForm.Show()
        ddkForm.chkShowAll.Checked = True
        ddkForm.mnuSearch.Visible = False
        ddkForm.mnuApprove.Visible = False

        ' The first class row whose Τμήμα matches becomes selected and current. The student grid
        ' is then searched by AM, and that search also stops at the first match.
        For Each dgRow As DataGridViewRow In ddkForm.dgvClasses.Rows
            If dgRow.Cells("Τμήμα").Value = cls Then
                ddkForm.dgvClasses(dgRow.Cells("Τμήμα").ColumnIndex, dgRow.Cells("Τμήμα").RowIndex).Selected = True
                ddkForm.dgvClasses.CurrentCell = ddkForm.dgvClasses(dgRow.Cells("Τμήμα").ColumnIndex, dgRow.Cells("Τμήμα").RowIndex)
                Exit For
            End If
        Next

        For Each dgRow As DataGridViewRow In ddkForm.dgvStudents.Rows
            If dgRow.Cells("AM").Value = am Then
                ddkForm.dgvStudents.CurrentCell = ddkForm.dgvStudents(dgRow.Cells("AM").ColumnIndex, dgRow.Cells("AM").RowIndex)
                Exit For
            End If
        Next
    End Sub
End Class
