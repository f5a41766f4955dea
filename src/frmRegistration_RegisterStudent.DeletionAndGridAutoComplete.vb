' Handles the register-student form's delete commands, cell auto-complete lists, a
' post-code-to-town fill-in and the start and end of testing mode. Toolbar and menu items both
' route to DeleteStudent and DeleteRegistration. Those methods read the student's AM by
' _StudentID, then remove or blank the rows keyed by that AM and reload the form through
' LoadStudent. The grid EditingControlShowing handlers attach a freshly built suggestion list to
' the cell's TextBox each time editing begins, filled by helper methods that query
' tblRegistration_* tables or read another grid. EnableTesting rebuilds a _Testing copy of four
' registration tables, and the menu handlers then call SetColour, clear is_Dirty and reload the
' student.
Imports System.Data
Imports System.Data.SqlTypes

Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

#Region " ToolStrip Buttons "
    ''' <summary>
    ''' When the father's last name box is entered while empty, it is pre-filled with the student's
    ''' last name; a name already typed is kept, and nothing happens while the student's last name
    ''' is empty.
    ''' </summary>
    Private Sub TxtFatherLastName_GotFocus(sender As Object, e As EventArgs) Handles txtFatherLastName.GotFocus
        If sender.Text = "" And txtLastName.Text <> "" Then sender.Text = txtLastName.Text
    End Sub

#Region " DataGrid - Town / Village & PostCode Auto-Update "
    ''' <summary>
    ''' RemoveInvalidCharacters runs on the whole form first; the lookup then happens only when a
    ''' post code is present and the town box is still empty, so a town the user typed is never
    ''' replaced.
    ''' </summary>
    Private Sub TxtTownVillage_GotFocus(sender As Object, e As EventArgs) Handles txtTownVillage.GotFocus
        RemoveInvalidCharacters(Me)
        If txtPostCode.Text <> "" And txtTownVillage.Text = "" Then
            ' Single quotes in the post code are doubled so the value stays inside the SQL string
            ' literal, e.g. O'1 becomes 'O''1'. DISTINCT over both columns yields one row per
            ' different town stored for that code.
            Dim sql As String = "SELECT DISTINCT " &
                                    "PostalCode, " &
                                    "TownVillage " &
                                "FROM tblRegistration_Students " &
                                "WHERE " &
                                    "PostalCode='" & txtPostCode.Text.Replace("'", "''") & "'"
            With RunSqlAccessR(sql, -10, 0)
                ' The town is filled only when the post code maps to exactly one town. With
                ' several matches the town is left as it is.
                If .Rows.Count = 1 Then
                    txtTownVillage.Text = .Rows(0).Item("TownVillage")
                ' A post code not found in any student row leaves the town empty.
                ElseIf .Rows.Count = 0 Then
                    txtTownVillage.Text = ""
                End If
            End With
        End If
    End Sub
#End Region

    Private Sub ToolStripFile_Delete_Student_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripFile_Delete_Student.Click
        DeleteStudent()
    End Sub
    Private Sub ToolStripFile_Delete_Registration_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripFile_Delete_Registration.Click
        DeleteRegistration()
    End Sub
#End Region

#Region " Menu "
    Private Sub MnuFile_Delete_Student_Click(sender As System.Object, e As System.EventArgs) Handles mnuFile_Delete_Student.Click
        DeleteStudent()
    End Sub
    Private Sub MnuFile_Delete_Registration_Click(sender As System.Object, e As System.EventArgs) Handles mnuFile_Delete_Registration.Click
        DeleteRegistration()
    End Sub

#Region "Delete Student"
    ''' <summary>
    ''' Deletes the student row and every Registration and OtherInfo row sharing its AM, after a
    ''' Yes/No confirmation whose default button is No. The AM must be read before the student row
    ''' is deleted, since that row is its only source here; if no student row matches _StudentID,
    ''' nothing is deleted and no message appears.
    ''' </summary>
    Private Sub DeleteStudent()
        If MessageBox.Show("Θέλετε σίγουρα να διαγράψετε τον μαθητή από το αρχείο εγγραφών;", "Διαγραφή Μαθητή", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            ' AM getting
            Dim sql As String = "SELECT AM " &
                                    "FROM tblRegistration_Students " &
                                    "WHERE tblRegistration_StudentsID=" & _StudentID

            With RunSqlAccessR(sql, -10, 0)
                If .Rows.Count > 0 Then
                    ' Quotes in AM are doubled once here so both later DELETE statements can embed
                    ' it in a string literal.
                    Dim AM As String = CStr(.Rows(0).Item("AM")).Replace("'", "''")

                    ' Delete Student
                    sql = "DELETE FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
                    RunSqlAccessR(sql, -10, 0)

                    ' Delete Registration
                    sql = "DELETE FROM tblRegistration_Registration " &
                            "WHERE AM='" & AM & "'"
                    RunSqlAccessR(sql, -10, 0)

                    ' Delete OtherInfo
                    sql = "DELETE FROM tblRegistration_OtherInfo " &
                            "WHERE AM='" & AM & "'"
                    RunSqlAccessR(sql, -10, 0)

                    MessageBox.Show("Η Διαγραφή ολοκληρώθηκε με επιτυχία.", "Διαγραφή Μαθητή", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    ' _StudentID is set to -1 before ClearSetIsDirty and LoadStudent, so the
                    ' reload does not use the id of the row just deleted.
                    _StudentID = -1

                    ClearSetIsDirty()
                    LoadStudent()

                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Removes only the current school year's registration for the student and keeps rows for other
    ''' years. The year comes from GetDateTimeFromSQLServer rather than the local clock.
    ''' </summary>
    Private Sub DeleteRegistration()
        If MessageBox.Show("Θέλετε σίγουρα να διαγράψετε την εγγραφή του μαθητή από το αρχείο εγγραφών;", "Διαγραφή Μαθητή", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            Dim CurrentYear As Integer = GetDateTimeFromSQLServer().Year
            ' Addition binds tighter than &, so for server year 2024 this is 2024 & "-" & 2025,
            ' giving "2024-2025", the same form compared against SchoolYear and reSchoolYear
            ' below.
            Dim SchoolYear As String = CurrentYear & "-" & CurrentYear + 1

            ' AM getting
            Dim sql As String = "SELECT AM " &
                                    "FROM tblRegistration_Students " &
                                    "WHERE tblRegistration_StudentsID=" & _StudentID

            With RunSqlAccessR(sql, -10, 0)
                If .Rows.Count > 0 Then
                    Dim AM As String = CStr(.Rows(0).Item("AM")).Replace("'", "''")

                    ' Delete Registration

                    ' If student registered from the same start , then the 'Registration' updates
                    sql = "SELECT * " &
                            "FROM tblRegistration_Registration " &
                            "WHERE " &
                                "AM='" & AM & "' " &
                                "AND reSchoolYear = '" & SchoolYear & "'"

                    ' A row whose reSchoolYear is this year is kept and only its re* columns are
                    ' blanked, so the rest of that row survives; otherwise the rows for this year
                    ' are deleted.
                    With RunSqlAccessR(sql, -10, 0)
                        If .Rows.Count > 0 Then
                            sql = "UPDATE tblRegistration_Registration " &
                                    "SET " &
                                        "reSchoolYear = '', " &
                                        "reSegment = '', " &
                                        "reRegDate = '', " &
                                        "reRegistrant = '', " &
                                        "reReceiptNo = '' " &
                                    "WHERE " &
                                        "AM='" & AM & "' " &
                                        "AND reSchoolYear = '" & SchoolYear & "'"
                            RunSqlAccessR(sql, -10, 0)
                        Else
                            ' Reached only when no row has this year in reSchoolYear, so the rows
                            ' removed are those whose SchoolYear equals it.
                            sql = "DELETE FROM tblRegistration_Registration " &
                                    "WHERE " &
                                        "AM='" & AM & "' " &
                                        "AND (SchoolYear = '" & SchoolYear & "' OR reSchoolYear = '" & SchoolYear & "')"
                            RunSqlAccessR(sql, -10, 0)
                        End If

                        ' The success message is shown after either branch, including when the
                        ' statement matched no rows.
                        MessageBox.Show("Η Διαγραφή ολοκληρώθηκε με επιτυχία.", "Διαγραφή Μαθητή", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                        ClearSetIsDirty()
                        ' The form is loaded once with id -1 and then again with the kept id, so
                        ' the same student is shown afterwards; restoring _StudentID between the
                        ' two calls is what keeps the second load on this student.
                        Dim tempID As Integer = _StudentID
                        _StudentID = -1
                        LoadStudent()
                        _StudentID = tempID
                        LoadStudent()
                    End With
                End If
            End With
        End If
    End Sub
#End Region

#End Region

#Region " AutoComplete "
    ''' <summary>
    ''' Each time a cell editor opens, a new suggestion list is queried and assigned, so the
    ''' suggestions include rows saved since the last edit. Only TextBox editors in the ChildName
    ''' and Occupation columns get a list; any exception, including a failed lookup, is shown in a
    ''' message box instead of propagating.
    ''' </summary>
    Private Sub DgvChildDetails_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvChildDetails.EditingControlShowing
        Try
            Dim ColName As String = dgvChildDetails.CurrentCell.OwningColumn.Name

            ' ChildName
            If TypeOf e.Control Is TextBox AndAlso ColName.Equals("ChildName") Then

                Dim tb As TextBox = TryCast(e.Control, TextBox)
                If tb IsNot Nothing Then
                    ' Suggest shows a drop-down of matches without completing the text inline;
                    ' CustomSource makes the TextBox read the collection assigned below.
                    tb.AutoCompleteMode = AutoCompleteMode.Suggest
                    tb.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Dim data As New AutoCompleteStringCollection()
                    DgvChildDetails_FirstName(data)
                    tb.AutoCompleteCustomSource = data
                End If
            End If

            ' Occupation
            If TypeOf e.Control Is TextBox AndAlso ColName.Equals("Occupation") Then
                Dim tb As TextBox = TryCast(e.Control, TextBox)
                If tb IsNot Nothing Then
                    tb.AutoCompleteMode = AutoCompleteMode.Suggest
                    tb.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Dim data As New AutoCompleteStringCollection()
                    DgvChildDetails_Occupation(data)
                    tb.AutoCompleteCustomSource = data
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for the private-lessons grid: Lesson and Purpose cells get lists of distinct
    ''' non-empty OtherInfo values.
    ''' </summary>
    Private Sub DgvPrivateLessonsInfo_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvPrivateLessonsInfo.EditingControlShowing
        Try
            Dim ColName As String = dgvPrivateLessonsInfo.CurrentCell.OwningColumn.Name

            ' Lesson
            If TypeOf e.Control Is TextBox AndAlso ColName.Equals("Lesson") Then

                Dim tb As TextBox = TryCast(e.Control, TextBox)
                If tb IsNot Nothing Then
                    tb.AutoCompleteMode = AutoCompleteMode.Suggest
                    tb.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Dim data As New AutoCompleteStringCollection()
                    DgvChildDetails_Lesson(data)
                    tb.AutoCompleteCustomSource = data
                End If
            End If

            ' Purpose
            If TypeOf e.Control Is TextBox AndAlso ColName.Equals("Purpose") Then
                Dim tb As TextBox = TryCast(e.Control, TextBox)
                If tb IsNot Nothing Then
                    tb.AutoCompleteMode = AutoCompleteMode.Suggest
                    tb.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Dim data As New AutoCompleteStringCollection()
                    DgvChildDetails_Purpose(data)
                    tb.AutoCompleteCustomSource = data
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' FullName cells suggest names taken from the ChildName column of dgvChildDetails, not from
    ''' the database.
    ''' </summary>
    Private Sub DgvRoomMates_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvRoomMates.EditingControlShowing
        Try
            Dim ColName As String = dgvRoomMates.CurrentCell.OwningColumn.Name

            ' FullName
            If TypeOf e.Control Is TextBox AndAlso ColName.Equals("FullName") Then

                Dim tb As TextBox = TryCast(e.Control, TextBox)
                If tb IsNot Nothing Then
                    tb.AutoCompleteMode = AutoCompleteMode.Suggest
                    tb.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Dim data As New AutoCompleteStringCollection()
                    DgvChildDetails_RoomMateName(data)
                    tb.AutoCompleteCustomSource = data
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub DgvStudentNativeLanguage_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvStudentNativeLanguage.EditingControlShowing
        Try
            ' The column is read through sender, the grid raising the event, which the Handles
            ' clause limits to dgvStudentNativeLanguage.
            Dim ColName As String = sender.CurrentCell.OwningColumn.Name

            ' StudentNativeLanguage
            If TypeOf e.Control Is TextBox AndAlso ColName.Equals("StudentNativeLanguage") Then

                Dim tb As TextBox = TryCast(e.Control, TextBox)
                If tb IsNot Nothing Then
                    tb.AutoCompleteMode = AutoCompleteMode.Suggest
                    tb.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Dim data As New AutoCompleteStringCollection()
                    DgvStudentNativeLanguage_StudentNativeLanguage(data)
                    tb.AutoCompleteCustomSource = data
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' ContactPerson suggests any stored student, father or mother name; ContactRelationship
    ''' suggests relationship values stored before.
    ''' </summary>
    Private Sub DgvEmergencyContact_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvEmergencyContact.EditingControlShowing
        Try
            Dim ColName As String = dgvEmergencyContact.CurrentCell.OwningColumn.Name

            ' ContactPerson
            If TypeOf e.Control Is TextBox AndAlso ColName.Equals("ContactPerson") Then

                Dim tb As TextBox = TryCast(e.Control, TextBox)
                If tb IsNot Nothing Then
                    tb.AutoCompleteMode = AutoCompleteMode.Suggest
                    tb.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Dim data As New AutoCompleteStringCollection()
                    DgvEmergencyContact_ContactPerson(data)
                    tb.AutoCompleteCustomSource = data
                End If
            End If

            ' ContactRelationship
            If TypeOf e.Control Is TextBox AndAlso ColName.Equals("ContactRelationship") Then
                Dim tb As TextBox = TryCast(e.Control, TextBox)
                If tb IsNot Nothing Then
                    tb.AutoCompleteMode = AutoCompleteMode.Suggest
                    tb.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Dim data As New AutoCompleteStringCollection()
                    DgvEmergencyContact_ContactRelationship(data)
                    tb.AutoCompleteCustomSource = data
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the OtherInfo lookups, this query has no empty-value filter, so every distinct
    ''' FirstName is added in sorted order.
    ''' </summary>
    Private Sub DgvChildDetails_FirstName(ByVal data As AutoCompleteStringCollection)
        With RunSqlAccessR("SELECT DISTINCT FirstName FROM tblRegistration_Students ORDER BY FirstName", -10, 0)
            For Each dr As DataRow In .Rows
                data.Add(dr.Item("FirstName"))
            Next
        End With
    End Sub
    Private Sub DgvChildDetails_Occupation(ByVal data As AutoCompleteStringCollection)
        ' The <>'' filter keeps empty strings out of the list; the Lesson, Purpose,
        ' native-language and relationship lookups use the same filter.
        With RunSqlAccessR("SELECT DISTINCT Occupation FROM tblRegistration_OtherInfo WHERE Occupation<>'' Order BY Occupation", -10, 0)
            For Each dr As DataRow In .Rows
                data.Add(dr.Item("Occupation"))
            Next
        End With
    End Sub
    Private Sub DgvChildDetails_Lesson(ByVal data As AutoCompleteStringCollection)
        With RunSqlAccessR("SELECT DISTINCT Lesson FROM tblRegistration_OtherInfo WHERE Lesson<>'' Order BY Lesson", -10, 0)
            For Each dr As DataRow In .Rows
                data.Add(dr.Item("Lesson"))
            Next
        End With
    End Sub
    Private Sub DgvChildDetails_Purpose(ByVal data As AutoCompleteStringCollection)
        With RunSqlAccessR("SELECT DISTINCT Purpose FROM tblRegistration_OtherInfo WHERE Purpose<>'' Order BY Purpose", -10, 0)
            For Each dr As DataRow In .Rows
                data.Add(dr.Item("Purpose"))
            Next
        End With
    End Sub

    ''' <summary>
    ''' Reads the grid's current cell values, so names typed but not yet saved are offered too; they
    ''' are added in grid order, not sorted.
    ''' </summary>
    Private Sub DgvChildDetails_RoomMateName(ByVal data As AutoCompleteStringCollection)
        For Each row As DataGridViewRow In dgvChildDetails.Rows
            data.Add(row.Cells("ChildName").Value)
        Next
    End Sub
    Private Sub DgvStudentNativeLanguage_StudentNativeLanguage(ByVal data As AutoCompleteStringCollection)
        With RunSqlAccessR("SELECT DISTINCT StudentNativeLanguage FROM tblRegistration_OtherInfo WHERE StudentNativeLanguage<>'' Order BY StudentNativeLanguage", -10, 0)
            For Each dr As DataRow In .Rows
                data.Add(dr.Item("StudentNativeLanguage"))
            Next
        End With
    End Sub

    Private Sub DgvEmergencyContact_ContactPerson(ByVal data As AutoCompleteStringCollection)
        ' UNION merges the three name columns and drops duplicates, so a name stored both as a
        ' student and as a parent name appears once. Every branch filters on FirstName, not on the
        ' column it selects, so FatherName or MotherName can still be NULL, which the IsDBNull
        ' check skips.
        With RunSqlAccessR("SELECT FirstName AS FistName FROM tblRegistration_Students WHERE FirstName<>'' UNION " &
                           "SELECT FatherName AS FistName FROM tblRegistration_Students WHERE FirstName<>'' UNION " &
                           "SELECT MotherName AS FistName FROM tblRegistration_Students WHERE FirstName<>''", -10, 0)
            For Each dr As DataRow In .Rows
                If IsDBNull(dr.Item("FistName")) = False Then
                    data.Add(dr.Item("FistName"))
                End If
            Next
        End With
    End Sub
    Private Sub DgvEmergencyContact_ContactRelationship(ByVal data As AutoCompleteStringCollection)
        With RunSqlAccessR("SELECT DISTINCT ContactRelationship FROM tblRegistration_OtherInfo WHERE ContactRelationship<>'' Order BY ContactRelationship", -10, 0)
            For Each dr As DataRow In .Rows
                If IsDBNull(dr.Item("ContactRelationship")) = False Then
                    data.Add(dr.Item("ContactRelationship"))
                End If
            Next
        End With
    End Sub
#End Region

#Region " Start End Testing "
    ''' <summary>
    ''' The test tables are rebuilt before SetColour and LoadStudent run, and is_Dirty is cleared
    ''' right before the reload.
    ''' </summary>
    Private Sub MnuSettings_StartTesting_Click(sender As Object, e As EventArgs) Handles mnuSettings_StartTesting.Click
        EnableTesting()
        SetColour()
        is_Dirty = False
        LoadStudent()
    End Sub
    ''' <summary>
    ''' Rebuilds a _Testing copy of each of the four registration tables from its live table. For
    ''' each table, the existing copy is dropped first, because SELECT INTO creates its target and
    ''' fails if that table already exists; the new copy holds the live rows as of this call.
    ''' OBJECT_ID with type 'U' matches only a user table of that name.
    ''' </summary>
    Public Sub EnableTesting()
        Dim sql As String = "IF OBJECT_ID('tblRegistration_OtherInfo_Testing', 'U') IS NOT NULL DROP TABLE tblRegistration_OtherInfo_Testing; "
        RunSqlAccessR(sql, -10, 0)

        sql = "select * into tblRegistration_OtherInfo_Testing from tblRegistration_OtherInfo"
        RunSqlAccessR(sql, -10, 0)

        sql = "IF OBJECT_ID('tblRegistration_Registration_Testing', 'U') IS NOT NULL DROP TABLE tblRegistration_Registration_Testing; "
        RunSqlAccessR(sql, -10, 0)

        sql = "select * into tblRegistration_Registration_Testing from tblRegistration_Registration"
        RunSqlAccessR(sql, -10, 0)

        sql = "IF OBJECT_ID('tblRegistration_Students_Testing', 'U') IS NOT NULL DROP TABLE tblRegistration_Students_Testing; "
        RunSqlAccessR(sql, -10, 0)

        sql = "select * into tblRegistration_Students_Testing from tblRegistration_Students"
        RunSqlAccessR(sql, -10, 0)

        sql = "IF OBJECT_ID('tblRegistration_CustomFields_Testing', 'U') IS NOT NULL DROP TABLE tblRegistration_CustomFields_Testing; "
        RunSqlAccessR(sql, -10, 0)

        sql = "select * into tblRegistration_CustomFields_Testing from tblRegistration_CustomFields"
        RunSqlAccessR(sql, -10, 0)
    End Sub

    ''' <summary>
    ''' Mirrors the start handler with EndTesting in place of EnableTesting, followed by the same
    ''' SetColour call, is_Dirty reset and reload.
    ''' </summary>
    Private Sub MnuSettings_EndTesting_Click(sender As Object, e As EventArgs) Handles mnuSettings_EndTesting.Click
        EndTesting()
        SetColour()
        is_Dirty = False
        LoadStudent()
    End Sub
#End Region

End Class
