' Lets the user view, add, edit and delete home-teacher records of one database table through a
' single editable grid. LoadData fills the grid with Greek-aliased columns and hides the key
' column. Save, Delete and Add each send SQL through RunSqlAccessR and then call LoadData, so the
' grid shows the table as it stands after every change. Save finds cells by the column names that
' LoadData's aliases create.
Imports System.Data.OleDb

Public Class frmStudentSpecialNeeds_HomeTeachersAddEdit
    Private Sub frmStudentSpecialNeeds_HomeTeachersAddEdit_Load(sender As Object, e As EventArgs) _
        Handles MyBase.Load

        LoadData()
    End Sub

    Private Sub LoadData()
        ' The aliases become the grid's column names, and btnSave reads cells by exactly these
        ' names, so renaming an alias here needs the same change there. The key column is selected
        ' so that updates and deletes can find their row.
        Dim sql As String = "SELECT [tblSpecialNeedsStudents_HomeTeachersID], [LastName] AS Επώνυμο, [FirstName] AS Όνομα, [Specialty] AS Ειδικότητα, [TeacherID] AS Ταυτότητα, [TeacherSSN] AS ΑΚΑ, [TelNumber] AS Τηλεφωνο, [Email] AS [E-Mail], [Comments] AS Σχόλια FROM [tblSpecialNeedsStudents_HomeTeachers]"
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        dgvTeachers.DataSource = dt
        ' The key stays in the grid, hidden, so that Save and Delete can still read it.
        dgvTeachers.Columns("tblSpecialNeedsStudents_HomeTeachersID").Visible = False
        dgvTeachers.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        For Each dgvrow As DataGridViewRow In dgvTeachers.Rows
            ' The blank placeholder row at the bottom of the grid holds no data and is skipped.
            If dgvrow.IsNewRow = False Then
                ' Doubling each single quote keeps a value such as O'Brien, sent as O''Brien, from
                ' closing the quoted SQL literal early.
                Dim txtLastName As String = dgvrow.Cells("Επώνυμο").Value.ToString.Replace("'", "''")
                Dim txtFirstName As String = dgvrow.Cells("Όνομα").Value.ToString.Replace("'", "''")
                Dim txtSpecialty As String = dgvrow.Cells("Ειδικότητα").Value.ToString.Replace("'", "''")
                Dim txtTeacherID As String = dgvrow.Cells("Ταυτότητα").Value.ToString.Replace("'", "''")
                Dim txtTeacherSSN As String = dgvrow.Cells("ΑΚΑ").Value.ToString.Replace("'", "''")
                Dim txtTelNumber As String = dgvrow.Cells("Τηλεφωνο").Value.ToString.Replace("'", "''")
                Dim txtEmail As String = dgvrow.Cells("E-Mail").Value.ToString.Replace("'", "''")
                Dim txtComments As String = dgvrow.Cells("Σχόλια").Value.ToString.Replace("'", "''")
                Dim sql As String
                ' Rows loaded from the table carry their key. Rows typed into the grid since the
                ' last load have a DBNull key, so they are inserted instead of updated.
                If Not IsDBNull(dgvrow.Cells("tblSpecialNeedsStudents_HomeTeachersID").Value) Then
                    Dim tblSpecialNeedsStudents_HomeTeachersID As Integer = dgvrow.Cells("tblSpecialNeedsStudents_HomeTeachersID").Value
                    sql = "Update tblSpecialNeedsStudents_HomeTeachers SET LastName = '" + txtLastName + "', FirstName = '" + _
                     txtFirstName + "', Specialty = '" + txtSpecialty + "', TeacherID = '" + txtTeacherID + "', TeacherSSN = '" + _
                         txtTeacherSSN + "', TelNumber = '" + txtTelNumber + "', Email = '" + txtEmail + "', Comments = '" + _
                         txtComments + "' WHERE tblSpecialNeedsStudents_HomeTeachersID= " & tblSpecialNeedsStudents_HomeTeachersID
                    RunSqlAccessR(sql, -10, 0)
                Else
                    sql = "INSERT INTO tblSpecialNeedsStudents_HomeTeachers " & _
                        "([LastName],[FirstName],[Specialty],[TeacherID],[TeacherSSN],[TelNumber],[Email],[Comments]) " & _
                        "VALUES ('" & txtLastName & "','" & txtFirstName & "','" & txtSpecialty & "','" & txtTeacherID & "','" & txtTeacherSSN & "','" & txtTelNumber & "','" & _
                        txtEmail & "','" & txtComments & "')"
                    RunSqlAccessR(sql, -10, 0)
                End If
            End If
        Next
        ' Reloading gives newly inserted rows their keys, so a second Save updates them rather
        ' than inserting them again.
        LoadData()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' This guards against an empty grid or no selected row.
        If Not IsNothing(dgvTeachers.CurrentRow) AndAlso Not dgvTeachers.CurrentRow.Index = -1 Then
            If dgvTeachers.CurrentRow.IsNewRow = False Then
                ' A row not yet saved has no key, so nothing is deleted. The reload below drops
                ' that row and any other unsaved edits from the grid.
                If Not IsDBNull(dgvTeachers.CurrentRow.Cells("tblSpecialNeedsStudents_HomeTeachersID").Value) Then
                    Dim tblSpecialNeedsStudents_HomeTeachersID As Integer = dgvTeachers.CurrentRow.Cells("tblSpecialNeedsStudents_HomeTeachersID").Value
                    Dim result As Integer = 0
                    Dim sql As String
                    sql = "DELETE FROM tblSpecialNeedsStudents_HomeTeachers WHERE tblSpecialNeedsStudents_HomeTeachersID= " & tblSpecialNeedsStudents_HomeTeachersID
                    RunSqlAccessR(sql, -10, 0)
                End If
            End If
            LoadData()
        End If
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' Inserts a record with every text field empty. The reload shows it with its new key, so
        ' the user can fill it in and Save will update it.
        Dim sql As String = "INSERT INTO tblSpecialNeedsStudents_HomeTeachers " & _
                        "([LastName],[FirstName],[Specialty],[TeacherID],[TeacherSSN],[TelNumber],[Email],[Comments]) " & _
                        "VALUES ('" & "" & "','" & "" & "','" & "" & "','" & "" & "','" & "" & "','" & "" & "','" & _
                        "" & "','" & "" & "')"
        RunSqlAccessR(sql, -10, 0)
        LoadData()
    End Sub
End Class
