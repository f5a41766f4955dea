' On load, the form cleans tblClubsStudents before building its clubs menu. It deletes rows for
' students missing from Students, blanks choice and club codes missing from tblClubs, then deletes
' rows whose four columns all compare equal to zero.
Imports System.Data.OleDb
Imports System.Data

Partial Public Class frmClubs
    Inherits System.Windows.Forms.Form

    Private Sub FrmClubs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Cleanup finishes before AddClubsMenu runs.
        RemoveInvalidEntries()
        AddClubsMenu()

    End Sub
    Private Sub RemoveInvalidEntries()
        Dim sSQL As String
        Dim tbl As DataTable
        ' Orphaned student rows are removed first, so the later updates touch only current
        ' students.
        sSQL = "DELETE FROM [tblClubsStudents] where StudentID not in (SELECT [StudentID] FROM [Students])"
        RunSqlAccessR(sSQL, -10, 0)
        ' A stale code is blanked rather than its row deleted, so the row's other valid codes
        ' survive.
        sSQL = "UPDATE tblClubsStudents SET Choice1 ='' WHERE Choice1 NOT IN (SELECT ClubCode FROM tblClubs) "
        tbl = RunSqlAccessR(sSQL, -10, 0)
        sSQL = "UPDATE tblClubsStudents SET Choice2 ='' WHERE Choice2 NOT IN (SELECT ClubCode FROM tblClubs) "
        tbl = RunSqlAccessR(sSQL, -10, 0)
        sSQL = "UPDATE tblClubsStudents SET Choice3 ='' WHERE Choice3 NOT IN (SELECT ClubCode FROM tblClubs) "
        tbl = RunSqlAccessR(sSQL, -10, 0)
        sSQL = "UPDATE tblClubsStudents SET club ='' WHERE club NOT IN (SELECT ClubCode FROM tblClubs) "
        tbl = RunSqlAccessR(sSQL, -10, 0)
        sSQL = "DELETE FROM tblClubsStudents WHERE Choice1=0 and Choice2=0 and Choice3=0 and club=0"
        RunSqlAccessR(sSQL, -10, 0)
    End Sub

End Class
