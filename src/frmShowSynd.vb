''' <summary>
''' Lists the distinct TmSynd values from the TimeTable table in a grid, optionally with each one's
''' subject, reloading on form load and whenever the checkbox changes. The export button sends
''' whatever the grid currently shows to Excel.
''' </summary>
Public Class frmShowSynd
    Private Sub frmShowSynd_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadDgv()
    End Sub
    Private Sub cmdExport2excel_Click(sender As Object, e As EventArgs) Handles cmdExport2excel.Click
        ExportExcel.ExportDGVtoExcel(dgvShowSynd)
    End Sub
    Private Sub LoadDgv()
        Me.Cursor = Cursors.WaitCursor

        Dim sqlSynd As String = ""
        ' With subjects included, DISTINCT applies to the pair, so one TmSynd value repeats once
        ' per distinct subject.
        If chkShowSubjects.Checked Then
            sqlSynd = "SELECT DISTINCT [TmSynd] AS Συνδιδασκαλία, Subject AS Μάθημα FROM [TimeTable] ORDER BY TmSynd"
        Else
            sqlSynd = "SELECT DISTINCT [TmSynd] AS Συνδιδασκαλία FROM [TimeTable] ORDER BY TmSynd"
        End If

        Dim varTeachIDx As Integer = -10
        Dim dtSynd As DataTable = RunSqlAccessR(sqlSynd, varTeachIDx, 0)

        ' Rebinding replaces the previous table, so toggling never accumulates rows.
        dgvShowSynd.DataSource = dtSynd
        dgvShowSynd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdShowSubjects_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowSubjects.CheckedChanged
        LoadDgv()
    End Sub
End Class
