''' <summary>
''' Lists the teachers whose TimeTable row count, counting only rows with an empty TmSynd, equals
''' five times the number of distinct Period values, and lets the user check names and delete them.
''' Loading fills the checked list, and the delete button removes each checked name from TimeTable
''' and Teachers.
''' </summary>
Public Class frmRemoveNonTeachers
    Private Sub frmRemoveNonTeachers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Cursor = Cursors.WaitCursor
        'get all distinct days of week time table
        Dim sqlstring As String = "SELECT DISTINCT Period FROM TimeTable ORDER BY Period"
        Dim rsDays As DataTable = RunSqlAccessR(sqlstring, -10, 0)
        ' For example, 7 distinct periods gives a required count of 35, so a teacher with 34 or 36
        ' such rows is not listed.
        sqlstring = "SELECT TeacherName FROM TimeTable WHERE TmSynd='' GROUP BY TeacherName HAVING Count([TeacherName])=" & (rsDays.Rows.Count * 5)
        Dim rsNonTeachers As DataTable = RunSqlAccessR(sqlstring, -10, 0)
        clbNonTeachers.DataSource = rsNonTeachers
        clbNonTeachers.DisplayMember = "TeacherName"
        clbNonTeachers.CheckOnClick = True
        Cursor = Cursors.Default
        SetSelect(Me)
    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        Cursor = Cursors.WaitCursor
        If MsgBox("Σίγουρα θέλετε να διαγράψετε τις επιλεγμένες καταχωρήσεις από τη βάση δεδομένων;", _
            MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή") = MsgBoxResult.Yes Then
            'delete from time table
            For Each crItem In clbNonTeachers.CheckedItems
                ' crItem(0) reads the TeacherName column of the bound row, and doubling single
                ' quotes keeps names with apostrophes inside the SQL literal.
                Dim sqlstring As String = "DELETE FROM TimeTable WHERE TeacherName='" & Replace(Convert.ToString(crItem(0)), "'", "''") & "'"
                RunSqlAccessR(sqlstring, -10, 0)
                'delete from teachers
                sqlstring = "DELETE FROM Teachers WHERE FullName='" & Replace(Convert.ToString(crItem(0)), "'", "''") & "'"
                ' The Teachers row goes only if its FullName exactly equals the TimeTable
                ' TeacherName.
                RunSqlAccessR(sqlstring, -10, 0)
            Next
            MsgBox("Η διαγραφή ολοκληρώθηκε με επιτυχία.", MsgBoxStyle.Information, "Διαγραφή")
            Me.Close()
        End If
        Cursor = Cursors.Default
    End Sub
End Class
