' Fills a classes grid and, for the current class, a students grid. On load it reads this
' teacher's approved duties and privilege level to decide whether the show-all checkbox and the
' approve and search menus appear. It then lists distinct classes, limited to classes linked to
' the teacher unless show-all is checked. Moving the current cell in the classes grid rebuilds the
' students grid from the in-memory Students_ rows. SelectionChanged handlers are detached while a
' grid's data source is swapped and are then called directly.
Partial Public Class FrmDDK
    Inherits System.Windows.Forms.Form

    Private Sub FrmDDK_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Clearing the grid with its handler detached and then calling the handler once avoids
        ' running it for each event the reset raises.
        RemoveHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged

        dgvClasses.DataSource = Nothing

        Call DgvClasses_SelectionChanged(dgvClasses, Nothing)

        AddHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged

        Dim sql As String
        Dim dtClasses As DataTable
        Dim blnApprove As Boolean = False
        Dim dtApprove As DataTable

        ' Apostrophes in the name are doubled so the quoted SQL literal stays valid; any approved
        ' type 13 duty for this teacher grants the approval rights below.
        Dim sq As String = "SELECT * FROM tblExtraDuties WHERE dtApproved=1 AND dtTeacherName='" & Replace(TeacherName, "'", "''") &
            "' AND dtType=13"
        Dim FunctionReturnValue2 As Integer = -10
        dtApprove = RunSqlAccessR(sq, FunctionReturnValue2, 0)

        If dtApprove.Rows.Count > 0 Then
            blnApprove = True
        End If

        ' For example, privilege 3 shows the checkbox but not the menus, which need privilege 0 or
        ' 1 or an approval.
        Dim i As Integer = UserPrivilages()
        If i = 0 Or (i >= 2 And i <= 4) Or blnApprove Then chkShowAll.Visible = True

        If i <= 1 Or blnApprove Then

            mnuApprove.Visible = True
            mnuSearch.Visible = True

        End If

        ' Subquery keeping only classes where this teacher holds an approved duty of type 2, 3 or
        ' 5.
        Dim teacherClassesFilter As String = "IN (SELECT dtClass FROM tblExtraDuties WHERE dtApproved=1 and dtTeacherName='" & Replace(TeacherName, "'", "''") &
                            "' AND (dtType=2 or dtType=3 or dtType=5))"

        ' Blank classes and students whose AM is longer than AM_Length are excluded.
        sql = "SELECT DISTINCT Class AS Τμήμα FROM students WHERE class<>'' AND LEN(AM)<=" & AM_Length & " ORDER BY Class"

        If chkShowAll.Checked = False Then sql = "SELECT DISTINCT Class AS Τμήμα FROM students WHERE class<>'' AND LEN(AM)<=" & AM_Length & " AND Class " & teacherClassesFilter & " ORDER BY Class"


        Dim FunctionReturnValue As Integer = -10
        dtClasses = RunSqlAccessR(sql, FunctionReturnValue, 0)
        ' With no rows, the grid stays empty from the earlier reset.
        If dtClasses.Rows.Count > 0 Then

            RemoveHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged

            dgvClasses.DataSource = dtClasses
            ' This raises CurrentCellChanged, whose handler stays attached, so the first class's
            ' students load here.
            dgvClasses.CurrentCell = dgvClasses(0, 0)

            AddHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged
        Else

        End If

        Call DgvClasses_SelectionChanged(dgvClasses, Nothing)

    End Sub


    Private Sub DgvClasses_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvClasses.DataSourceChanged

        dgvClasses.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ' Fill is applied only when at least one column exists.
        If dgvClasses.Columns.Count - 1 >= 0 Then
            dgvClasses.Columns(dgvClasses.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If

        ' Printing is possible only when there are classes to print.
        If Me.dgvClasses.RowCount > 0 Then
            Me.cmdPrint.Enabled = True
            chkPrintAllClasses.Enabled = True
        Else
            Me.cmdPrint.Enabled = False
            chkPrintAllClasses.Enabled = False
        End If

    End Sub

    Private Sub dgvClasses_CurrentCellChanged(sender As Object, e As EventArgs) Handles dgvClasses.CurrentCellChanged

        Me.Cursor = Cursors.WaitCursor

        ' Late-bound access to the sender's current row; with no current row, the students grid is
        ' cleared instead.
        If Not IsNothing(sender.currentrow) Then

            Dim Class1 As String = CStr(dgvClasses.CurrentCell.Value)

            ' Selects the students of the current class ordered by surname, first name and AM.
            Dim q5 = From Students In Students_ Where Students.Field(Of Object)("Class") = Class1 Order By Students("LastName"), Students("FirstName"), Students("AM") Select AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName")

            Dim dtstudentsall As New DataTable
            dtstudentsall.Columns.Add("AM", Type.GetType("System.String"))
            dtstudentsall.Columns.Add("Επίθετο", Type.GetType("System.String"))
            dtstudentsall.Columns.Add("Όνομα", Type.GetType("System.String"))

            For Each m In q5

                Dim dtrow As DataRow = dtstudentsall.NewRow

                dtrow("AM") = m.AM
                dtrow("Επίθετο") = m.LastName
                dtrow("Όνομα") = m.FirstName
                dtstudentsall.Rows.Add(dtrow)

            Next

            ' The students grid is rebound only when the class has students.
            If dtstudentsall.Rows.Count > 0 Then

                RemoveHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged

                dgvStudents.DataSource = dtstudentsall

                AddHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged

                Call DgvStudents_SelectionChanged(Nothing, Nothing)

            End If

        Else

            RemoveHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged

            dgvStudents.DataSource = Nothing

            Call DgvStudents_SelectionChanged(dgvStudents, Nothing)

            AddHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged

        End If

        ' The wait cursor is restored on both branches.
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub DgvClasses_SelectionChanged(sender As Object, e As EventArgs) Handles dgvClasses.SelectionChanged

    End Sub

    Private Sub DgvStudents_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvStudents.DataSourceChanged

        dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ' Unlike the classes grid, Fill is applied here only when there are at least two columns.
        If dgvStudents.Columns.Count - 1 > 0 Then
            dgvStudents.Columns(dgvStudents.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If


    End Sub

End Class
