''' <summary>
''' Lets the user find class or co-teaching codes that are used in test declarations, absences,
''' taught material, extra duties, students or student choices but do not appear in TimeTable, and
''' rename them to a code that does. LoadDgvs fills the left grid with these orphan codes and the
''' right grid with TimeTable codes. Selecting a cell copies its value into the label on that side,
''' and the two labels are the only state that selection and replacement share. cmdReplace_Click
''' rewrites the left code as the right code in each related table, removes duplicates this creates
''' in Students and StudentChoices, and reloads both grids.
''' </summary>
Public Class frmOrphanTests

    Private Sub frmOrphanTests_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadDgvs()

        SetSelect(Me)
    End Sub

    Private Sub LoadDgvs()
        Dim str As String

        ' Each UNION branch collects the codes from one table that are not among the non-empty
        ' TimeTable codes. UNION drops repeats across branches, so a code orphaned in several
        ' tables is listed once. Empty codes are filtered in most branches but not in the
        ' tblDeclareTest and Absence branches.
        str = "SELECT DISTINCT(tstTmSynd) AS [Τμήμα/Συνδιδασκαλία] " &
                        "FROM tblDeclareTest " &
                        "WHERE tstTmSynd NOT IN " &
                            "(SELECT DISTINCT(TmSynd) AS TmSynd FROM TimeTable WHERE TmSynd<>'') " &
                        "GROUP BY tstTmSynd " &
                        "UNION " &
                        "SELECT DISTINCT(TmSynd) AS [Τμήμα/Συνδιδασκαλία] " &
                        "FROM Absence " &
                        "WHERE TmSynd NOT IN " &
                            "(SELECT DISTINCT(TmSynd) AS TmSynd FROM TimeTable WHERE TmSynd<>'') " &
                        "GROUP BY TmSynd " &
                        "UNION " &
                        "SELECT DISTINCT(TmSynd) AS [Τμήμα/Συνδιδασκαλία] " &
                        "FROM TaughtMaterial " &
                        "WHERE TmSynd NOT IN " &
                            "(SELECT DISTINCT(TmSynd) AS TmSynd FROM TimeTable WHERE TmSynd<>'') AND TmSynd<>'' " &
                        "GROUP BY TmSynd " &
                        "UNION " &
                        "SELECT DISTINCT(dtClass) AS [Τμήμα/Συνδιδασκαλία] " &
                        "FROM tblExtraDuties " &
                        "WHERE dtClass NOT IN " &
                            "(SELECT DISTINCT(TmSynd) AS TmSynd FROM TimeTable WHERE TmSynd<>'') AND dtClass<>'' " &
                        "GROUP BY dtClass " &
                        "UNION " &
                        "SELECT DISTINCT(Class) AS [Τμήμα/Συνδιδασκαλία] " &
                        "FROM Students " &
                        "WHERE Class NOT IN " &
                            "(SELECT DISTINCT(TmSynd) AS TmSynd FROM TimeTable WHERE TmSynd<>'') AND Class<>'' " &
                        "GROUP BY Class " &
                        "UNION " &
                        "SELECT DISTINCT(Choice) AS [Τμήμα/Συνδιδασκαλία] " &
                        "FROM StudentChoices " &
                        "WHERE Choice NOT IN " &
                            "(SELECT DISTINCT(TmSynd) AS TmSynd FROM TimeTable WHERE TmSynd<>'') AND Choice<>'' " &
                        "GROUP BY Choice"

        Dim dt_registered_teachers As DataTable = RunSqlAccessR(str)
        dgvEntryTeacher.DataSource = dt_registered_teachers

        ' When checked, the right grid lists every non-empty TimeTable code. Otherwise it lists
        ' only codes not yet referenced in tblDeclareTest, Absence, TaughtMaterial or
        ' tblExtraDuties. Students and StudentChoices are not part of this exclusion.
        If chkAllTeachers.Checked Then
            str = "SELECT DISTINCT(TmSynd) AS [Τμήμα/Συνδιδασκαλία] " &
                        "FROM TimeTable WHERE TmSynd<>''"
        Else
            str = "SELECT DISTINCT(TmSynd) as [Τμήμα/Συνδιδασκαλία] " &
                    "FROM TimeTable " &
                    "WHERE TmSynd<>'' AND TmSynd NOT IN ( " &
                    "SELECT DISTINCT(tstTmSynd) AS TmSynd " &
                    "FROM tblDeclareTest " &
                    "GROUP BY tstTmSynd " &
                            "UNION " &
                    "SELECT DISTINCT(TmSynd) AS TmSynd " &
                    "FROM Absence " &
                    "GROUP BY TmSynd " &
                            "UNION " &
                    "SELECT DISTINCT(TmSynd) AS TmSynd " &
                    "FROM TaughtMaterial " &
                    "WHERE TmSynd<>'' " &
                    "GROUP BY TmSynd" &
                        " UNION " &
                        "SELECT DISTINCT(dtClass) AS TmSynd " &
                        "FROM tblExtraDuties " &
                        "WHERE dtClass<>'' " &
                        "GROUP BY dtClass" &
                        " ) "
        End If

        Dim dt_not_registered_teachers As DataTable = RunSqlAccessR(str)
        dgvNotRegisteredTeachers.DataSource = dt_not_registered_teachers
    End Sub

    ''' <summary>
    ''' Double-clicking a target runs the same confirmation and replacement as the Replace button.
    ''' </summary>
    Private Sub dgvNotRegisteredTeachers_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvNotRegisteredTeachers.CellDoubleClick
        cmdReplace.PerformClick()
    End Sub

    ''' <summary>
    ''' This one handler serves both grids and reaches the grid through a late-bound sender. Each
    ''' new data source resets the columns to share the grid width.
    ''' </summary>
    Private Sub dgv_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvEntryTeacher.DataSourceChanged, dgvNotRegisteredTeachers.DataSourceChanged
        sender.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub

    Private Sub dgvEntryTeacher_SelectionChanged(sender As Object, e As EventArgs) Handles dgvEntryTeacher.SelectionChanged
        ' CurrentCell is Nothing when the grid has no cell selected, and the label then keeps the
        ' last value shown.
        If Not IsNothing(dgvEntryTeacher.CurrentCell) Then
            lbllftTeacher.Text = CStr(dgvEntryTeacher.CurrentCell.Value)
        End If
    End Sub

    Private Sub dgvNotRegisteredTeachers_SelectionChanged(sender As Object, e As EventArgs) Handles dgvNotRegisteredTeachers.SelectionChanged
        If Not IsNothing(dgvNotRegisteredTeachers.CurrentCell) Then
            lblrghtTeacher.Text = CStr(dgvNotRegisteredTeachers.CurrentCell.Value)
        End If
    End Sub

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside an Access string literal. For example,
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Private Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Private Sub cmdReplace_Click(sender As Object, e As EventArgs) Handles cmdReplace.Click
        Dim str As String

        ' Both a source and a target code are needed; if either label is empty, the method returns
        ' without prompting.
        If lbllftTeacher.Text = "" OrElse lblrghtTeacher.Text = "" Then Exit Sub
        If MsgBox("Αντικατάσταση: " & vbCrLf &
                  "          " & lbllftTeacher.Text & vbCrLf &
                  "με: " & vbCrLf &
                  "          " & lblrghtTeacher.Text, vbYesNo + vbCritical, "Αντικατάσταση Καθηγητή") = MsgBoxResult.Yes Then

            ' Each UPDATE renames only exact matches of the left code to the right code, one table
            ' per statement.
            str = "Update tblDeclareTest SET tstTmSynd='" & SqlText(lblrghtTeacher.Text) & "' WHERE tstTmSynd='" & SqlText(lbllftTeacher.Text) & "';"
            RunSqlAccessR(str)

            str = "Update Absence SET TmSynd='" & SqlText(lblrghtTeacher.Text) & "' WHERE TmSynd='" & SqlText(lbllftTeacher.Text) & "';"
            RunSqlAccessR(str)

            str = "Update TaughtMaterial SET TmSynd='" & SqlText(lblrghtTeacher.Text) & "' WHERE TmSynd='" & SqlText(lbllftTeacher.Text) & "';"
            RunSqlAccessR(str)

            str = "Update tblExtraDuties SET dtClass='" & SqlText(lblrghtTeacher.Text) & "' WHERE dtClass='" & SqlText(lbllftTeacher.Text) & "';"
            RunSqlAccessR(str)

            ' tblAddStudentsToSynd is not scanned by LoadDgvs, but it is renamed here so its
            ' Choice values stay in step with the other tables.
            str = "Update tblAddStudentsToSynd SET Choice='" & SqlText(lblrghtTeacher.Text) & "' WHERE Choice='" & SqlText(lbllftTeacher.Text) & "';"
            RunSqlAccessR(str)
            'when updating the main table Students, the update may create duplicate values. Therefore, deleting the duplicates ensures the accuracy of the data
            str = "Update Students SET Class='" & SqlText(lblrghtTeacher.Text) & "' WHERE Class='" & SqlText(lbllftTeacher.Text) & "';"
            RunSqlAccessR(str)
            ' This must run after the Students update, because renaming can leave two rows with
            ' the same AM suffix and class.
            DeleteDuplicateValuesInStudent()

            str = "Update StudentChoices SET Choice='" & SqlText(lblrghtTeacher.Text) & "' WHERE Choice='" & SqlText(lbllftTeacher.Text) & "';"
            RunSqlAccessR(str)
            DeleteDuplicateValuesInStudentChoices()
            LoadDgvs()
        End If
    End Sub

    ''' <summary>
    ''' Each pass queries for a group of Students rows with more than one row sharing Class and the
    ''' last AM_Length characters of AM. It deletes one row from the first such group and sets
    ''' dtFixed to False, so the loop queries again. The loop ends on the first pass that finds no
    ''' group. For example, three rows sharing a key take two deleting passes, and a third pass
    ''' finds none and stops.
    ''' </summary>
    Private Sub DeleteDuplicateValuesInStudent()

        Dim str As String
        Dim dt As DataTable
        Dim dtFixed As Boolean = False

        While dtFixed = False
            dtFixed = True

            str = "SELECT RIGHT(AM," & AM_Length & ") AS AM, Class, COUNT(*) FROM Students " &
                "GROUP BY RIGHT(AM," & AM_Length & "), Class HAVING COUNT(*) > 1"
            dt = RunSqlAccessR(str)
            For Each dr As DataRow In dt.Rows
                Dim AM As String = CStr(dr("AM"))
                Dim [Class] As String = CStr(dr("Class"))
                ' TOP (1) under the descending order deletes the row with the highest full AM,
                ' ties going to the highest StudentID. The row with the lowest AM and StudentID is
                ' the one that survives.
                str = "DELETE FROM Students WHERE StudentID IN " &
                            "(SELECT TOP (1) StudentID FROM Students WHERE RIGHT(AM," & AM_Length & ")='" & SqlText(AM) & "' AND Class='" & SqlText([Class]) & "' ORDER BY AM desc, StudentID desc)"
                RunSqlAccessR(str)
                dtFixed = False
                ' After one delete the grouped counts in dt no longer match the table, so the loop
                ' re-queries instead of using the remaining rows.
                Exit For
            Next
        End While
    End Sub

    ''' <summary>
    ''' Same pass-by-pass loop as DeleteDuplicateValuesInStudent, but grouped by StudentID and
    ''' Choice. Each pass deletes the entry with the highest StudentChoiceID, so the lowest-numbered
    ''' duplicate remains.
    ''' </summary>
    Private Sub DeleteDuplicateValuesInStudentChoices()

        Dim str As String
        Dim dt As DataTable
        Dim dtFixed As Boolean = False

        While dtFixed = False
            dtFixed = True

            str = "SELECT StudentID, Choice, COUNT(*) FROM StudentChoices " &
                "GROUP BY StudentID, Choice HAVING COUNT(*) > 1"
            dt = RunSqlAccessR(str)
            For Each dr As DataRow In dt.Rows
                Dim StudentID As Integer = CInt(dr("StudentID"))
                Dim Choice As String = CStr(dr("Choice"))
                str = "DELETE FROM StudentChoices WHERE StudentChoiceID IN " &
                            "(SELECT TOP (1) StudentChoiceID FROM StudentChoices WHERE StudentID=" & StudentID & " AND Choice='" & SqlText(Choice) & "' ORDER BY StudentChoiceID desc)"
                RunSqlAccessR(str)
                dtFixed = False
                Exit For
            Next
        End While
    End Sub

    ''' <summary>
    ''' Switching between all TimeTable codes and unused ones reloads both grids, refreshing the
    ''' left list as well.
    ''' </summary>
    Private Sub chkAllTeachers_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllTeachers.CheckedChanged
        LoadDgvs()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

End Class
