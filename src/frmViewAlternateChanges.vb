''' <summary>
''' Lists the locked alternate-week teacher pairs in a grid and deletes the selected one after a
''' Yes/No confirmation. The grid is loaded when the form opens and again after each delete. The
''' hidden AWId column supplies the key for the delete.
''' </summary>
Public Class frmViewAlternateChanges
    Private Sub frmViewAlternateChanges_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadDgv()
    End Sub

    Private Sub LoadDgv()
        Dim strSQL As String
        ' Only rows with AWLocked=1 appear, and the Greek aliases become the column headers.
        strSQL = "SELECT [AWId] ,[FirstTeacher] AS [Όνομα Πρώτου Καθηγητή] ,[FirstTmSynd] AS [Τμήμα Πρώτου Καθηγητή] ,[SecondTeacher] AS [Όνομα Δεύτερου Καθηγητή] ,[SecondTmSynd] AS [Τμήμα Δεύτερου Καθηγητή] FROM [tblAlternateWeeks] WHERE AWLocked=1"
        Dim dt As DataTable = RunSqlAccessR(strSQL, -10, 0)

        dgvAlternateChanges.DataSource = dt
        ' AWId stays bound so the delete handler can read it.
        dgvAlternateChanges.Columns("AWId").Visible = False
        dgvAlternateChanges.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        If Not IsNothing(dgvAlternateChanges.CurrentRow) Then
            If MsgBox("Σίγουρα θέλετε να διαγράψετε την επιλεγμένη κατασώρηση;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Διαγραφή") = MsgBoxResult.Yes Then
                Dim strSQL As String
                ' CLng turns the key into digits, so AWId 42 gives "WHERE AWId=42".
                strSQL = "DELETE FROM [tblAlternateWeeks] WHERE AWId=" & CLng(dgvAlternateChanges.CurrentRow.Cells("AWId").Value) & ""
                Dim dt As DataTable = RunSqlAccessR(strSQL, -10, 0)
                MsgBox("Η καταχώρηση διαγράφηκε με επιτυχία.", MsgBoxStyle.Information, "Διαγραφή")
                ' Reloading removes the deleted row from the grid.
                LoadDgv()
            Else
                MsgBox("Η διαγράφηκε ακυρώθηκε.", MsgBoxStyle.Information, "Διαγραφή")
            End If
        End If
    End Sub

End Class
