''' <summary>
''' Lets the user merge stray teacher names into registered ones. LoadDgvs fills the left grid with
''' names that other tables use but that are absent from Teachers.FullName, and fills the right grid
''' with names from Teachers. Selecting a row in either grid copies its value into lbllftTeacher or
''' lblrghtTeacher, and those two labels are the only state CmdReplace_Click reads. After the user
''' confirms, CmdReplace_Click rewrites every listed name column from the left name to the right
''' name and then calls LoadDgvs again. LoadDgvs also runs on load and whenever the checkbox
''' changes.
''' </summary>
Public Class FrmOrphanEntries
    Private Sub FrmOrphanEntries_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call LoadDgvs()
        Call SetSelect(Me)
    End Sub
    
    ''' <summary>
    ''' Rebuilds both grids from scratch. It is called on load, after a replacement and on every
    ''' checkbox toggle, so each grid always reflects the database as it is at that moment.
    ''' </summary>
    Private Sub LoadDgvs()
        ' Each branch picks the values of one name column that have no match in Teachers.FullName.
        ' UNION merges the branches and drops duplicates, so a name found in several tables
        ' appears once, under the first branch's column name FullName. The AbscentTeachers branch
        ' also skips values found in Students.Class. The Substitutes branch skips any name
        ' containing the text 'Αντί'.
        Dim Sql As String = "SELECT DISTINCT [FullName] FROM [AbscentTeachers] WHERE FullName NOT IN (SELECT DISTINCT([Class]) FROM [Students]) AND (FullName NOT IN (SELECT DISTINCT [FullName] FROM [Teachers]))" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT Teacher FROM [Absence] " & " WHERE Teacher NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT Teacher FROM [Absence_Delay] " & " WHERE Teacher NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [ActTeacherName] FROM [Activities] " & " WHERE [ActTeacherName] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [ActSupervisor] FROM [Activities] " & " WHERE [ActSupervisor] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [FullName] FROM [Substitutes] " & " WHERE [FullName] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers]) AND [FullName] NOT Like '%Αντί%'" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [Teacher] FROM [TaughtMaterial] " & " WHERE Teacher NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [FirstTeacher] FROM [tblAlternateWeeks] " & " WHERE [FirstTeacher] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [SecondTeacher] FROM [tblAlternateWeeks] " & " WHERE [SecondTeacher] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT ContactTeacher FROM [tblClubs] " & " WHERE ContactTeacher NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [TeacherName] FROM [tblClubsTeachers] " & " WHERE [TeacherName] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [tstTeacher] FROM [tblDeclareTest] " & " WHERE [tstTeacher] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [Supervisor] FROM [tblExams_ExtraRooms] " & " WHERE [Supervisor] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [Supervisor] FROM [tblExams_Students] " & " WHERE [Supervisor] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [TeacherName] FROM [tblExcusePermit] " & " WHERE [TeacherName] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [TeacherName] FROM [tblExcusePermit_In] " & " WHERE [TeacherName] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [dtTeacherName] FROM [tblExtraDuties] " & " WHERE [dtTeacherName] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [ResponsibleTeacherName] FROM [tblPCProblems] " & " WHERE [ResponsibleTeacherName] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [SeenByTeacherTeacherName] FROM [tblPCProblems] " & " WHERE [SeenByTeacherTeacherName] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])" & vbCrLf &
                            "UNION" & vbCrLf &
                            "SELECT DISTINCT [MarkedAsFinishedTeacherName] FROM [tblPCProblems] " & " WHERE [MarkedAsFinishedTeacherName] NOT IN (SELECT DISTINCT [FullName] FROM [Teachers])"

        ' The orphan list is bound straight to the left grid. Its single column is what the
        ' selection handler reads as the old name.
        Dim dt As DataTable = RunSqlAccessR(Sql)
        dgvEntryTeacher.DataSource = dt
        ' When the box is checked, the right grid lists every teacher. Otherwise it lists only
        ' rows whose pmp equals the empty string, and rows where pmp is NULL do not match = ''.
        If chkAllTeachers.Checked = True Then
            Sql = "SELECT FullName FROM Teachers"
        Else
            Sql = "SELECT FullName FROM Teachers WHERE pmp=''"
        End If
        ' The DataTable variable is reused for the second query. The first table stays alive
        ' through the left grid's DataSource.
        dt = RunSqlAccessR(Sql)
        dgvNotRegisteredTeachers.DataSource = dt
    End Sub

    ''' <summary>
    ''' A double-click on a registered teacher goes through the same click handler as the button, so
    ''' the empty-label check and the confirmation still apply.
    ''' </summary>
    Private Sub DgvNotRegisteredTeachers_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvNotRegisteredTeachers.CellDoubleClick
        Call cmdReplace.PerformClick()
    End Sub

    ''' <summary>
    ''' One handler serves both grids by setting the property through the late-bound sender. It
    ''' re-applies Fill each time a new DataTable is assigned.
    ''' </summary>
    Private Sub Dgv_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvEntryTeacher.DataSourceChanged, dgvNotRegisteredTeachers.DataSourceChanged
        sender.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub

    ''' <summary>
    ''' CurrentCell can be Nothing while a grid is being rebound or emptied, which is why the check
    ''' is needed. The cell value becomes the old name that the replacement will look for.
    ''' </summary>
    Private Sub DgvEntryTeacher_SelectionChanged(sender As Object, e As EventArgs) Handles dgvEntryTeacher.SelectionChanged
        If Not IsNothing(dgvEntryTeacher.CurrentCell) Then lbllftTeacher.Text = Me.dgvEntryTeacher.CurrentCell.Value
        
    End Sub

    ''' <summary>
    ''' The same pattern as the left grid, but the value here becomes the new name that gets written
    ''' into the other tables.
    ''' </summary>
    Private Sub DgvNotRegisteredTeachers_SelectionChanged(sender As Object, e As EventArgs) Handles dgvNotRegisteredTeachers.SelectionChanged
        If Not IsNothing(dgvNotRegisteredTeachers.CurrentCell) Then lblrghtTeacher.Text = Me.dgvNotRegisteredTeachers.CurrentCell.Value
        
    End Sub

    Private Sub CmdReplace_Click(sender As Object, e As EventArgs) Handles cmdReplace.Click
        ' Both a source name and a target name must be picked. Without this check an empty label
        ' would build UPDATEs matching or writing an empty string.
        If lbllftTeacher.Text = "" OrElse lblrghtTeacher.Text = "" Then Exit Sub
        ' The dialog shows the old name, then the new name, and any answer except Yes leaves the
        ' data untouched.
        If MsgBox("Αντικατάσταση: " & vbNewLine & _
                  "          " & lbllftTeacher.Text & vbNewLine & _
                  "με: " & vbNewLine & _
                  "          " & lblrghtTeacher.Text, MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Αντικατάσταση Καθηγητή") = MsgBoxResult.Yes Then

            ' Both names are spliced into SQL literals, so each single quote is doubled first. For
            ' example, a name with one apostrophe becomes a literal with two apostrophes in that
            ' spot, which Access reads back as one.
            Dim newName As String = Replace(lblrghtTeacher.Text, "'", "''")
            Dim oldName As String = Replace(lbllftTeacher.Text, "'", "''")
            ' One UPDATE runs per table column, in the same table order as the orphan query. Each
            ' statement only touches rows holding exactly the old name, so tables without that
            ' name are left unchanged.
            Dim Sql = "Update [AbscentTeachers] SET [FullName] ='" & newName & "' WHERE [FullName] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [Absence] " & " SET Teacher='" & newName & "' WHERE Teacher  ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [Absence_Delay] " & " SET Teacher='" & newName & "' WHERE Teacher  ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [Activities] " & " SET [ActTeacherName] ='" & newName & "' WHERE [ActTeacherName] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [Activities] " & " SET [ActSupervisor] ='" & newName & "' WHERE [ActSupervisor] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [Substitutes] " & " SET [FullName] ='" & newName & "' WHERE [FullName] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            ' Substitutes.SubToWho is also renamed here, although the orphan query does not scan
            ' that column. A name found only in SubToWho never appears in the left grid, but it is
            ' still rewritten when the same name is replaced.
            Sql = "Update [Substitutes] " & " SET [SubToWho] ='" & newName & "' WHERE [SubToWho] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [TaughtMaterial] " & " SET [Teacher] ='" & newName & "' WHERE [Teacher] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [tblAlternateWeeks] " & " SET [FirstTeacher] ='" & newName & "' WHERE [FirstTeacher] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [tblAlternateWeeks] " & " SET [SecondTeacher] ='" & newName & "' WHERE [SecondTeacher] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [tblClubs] " & " SET ContactTeacher ='" & newName & "' WHERE ContactTeacher ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [tblClubsTeachers] " & " SET [TeacherName] ='" & newName & "' WHERE [TeacherName] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [tblDeclareTest] " & " SET [tstTeacher] ='" & newName & "' WHERE [tstTeacher] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [tblExams_ExtraRooms] " & " SET [Supervisor] ='" & newName & "' WHERE [Supervisor] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [tblExams_Students] " & " SET [Supervisor] ='" & newName & "' WHERE [Supervisor] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [tblExcusePermit] " & " SET [TeacherName] ='" & newName & "' WHERE [TeacherName] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [tblExcusePermit_In] " & " SET [TeacherName] ='" & newName & "' WHERE [TeacherName] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [tblExtraDuties] " & " SET [dtTeacherName] ='" & newName & "' WHERE [dtTeacherName] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            ' tblPCProblems holds three separate name columns, and each one is updated on its own.
            ' A single row can have the old name in more than one of them.
            Sql = "Update [tblPCProblems] " & " SET [ResponsibleTeacherName] ='" & newName & "' WHERE [ResponsibleTeacherName] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [tblPCProblems] " & " SET [SeenByTeacherTeacherName] ='" & newName & "' WHERE [SeenByTeacherTeacherName] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            Sql = "Update [tblPCProblems] " & " SET [MarkedAsFinishedTeacherName] ='" & newName & "' WHERE [MarkedAsFinishedTeacherName] ='" & oldName & "';"
            Call RunSqlAccessR(Sql)
            ' Reloading removes the replaced name from the left grid, provided no column still
            ' holds it.
            Call LoadDgvs()
        End If
    End Sub


    ''' <summary>
    ''' The orphan query is not affected by the checkbox, but LoadDgvs re-runs it along with the
    ''' Teachers query.
    ''' </summary>
    Private Sub ChkAllTeachers_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllTeachers.CheckedChanged
        Call LoadDgvs()
    End Sub

    ''' <summary>
    ''' The form closes without touching the database. Replacements made earlier have already been
    ''' written by their own UPDATE calls.
    ''' </summary>
    Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Close()
    End Sub
End Class
