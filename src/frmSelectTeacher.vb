' Lets the user pick a teacher from a combo box, shows that teacher's weekly timetable in a grid,
' and on closing binds the PMP typed in txtUserPMP to the chosen teacher. LoadcmbSelectTeacher
' fills the list, and the Load handler then preselects a name by searching those items. Each
' selection change reloads the grid, and typing a PMP selects the teacher who holds it. Closing is
' refused until a teacher is chosen. Cancel detaches that check, so the form closes without
' writing anything. Database updates are mirrored into the shared Teachers_ table.
Imports System.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Globalization


Public Class frmSelectTeacher

    ''' <summary>
    ''' First clears the chosen teacher's current PMP wherever it appears. Then it clears the new
    ''' PMP from anyone holding it and assigns it to the chosen teacher, both through the stored
    ''' procedures and in Teachers_. The old value must be read before the new one is written.
    ''' </summary>
    Private Sub frmSelectTeacher_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Dim Selected As Boolean = False
        If Not IsNothing(cmbSelectTeacher.SelectedValue) Then Selected = True
        If Not Selected Then
            MsgBox("Δεν έχετε επιλέξει όνομα καθηγητή." & vbCrLf & "Παρακαλώ επιλέξτε όνομα καθηγητή και δοκιμάστε ξανά.", vbCritical, "Σφάλμα")
            ' Keeps the form open so the user can still pick a name.
            e.Cancel = True
        Else
            Dim TeacherID As Integer = cmbSelectTeacher.SelectedValue
            Dim SQLstring As String = "SELECT PMP FROM Teachers WHERE TeacherID= " & TeacherID & ";"

            SQLstring = "EXECUTE SelectPMPByID N'" & TeacherID & "'"
            Dim DataT_ As DataTable = RunSqlAccessR(SQLstring, -10, 0)
            ' With no number typed, the chosen teacher keeps its own.
            If txtUserPMP.Text = "" Then txtUserPMP.Text = DataT_.Rows(0).Item("PMP").ToString()

            'MS ACCESS
            SQLstring = "UPDATE Teachers SET PMP = '' " &
            "WHERE PMP= '" & DataT_.Rows(0).Item("PMP") & "';"

            'SQL Server
            SQLstring = "EXECUTE DeletePMP N'" & Replace(DataT_.Rows(0).Item("PMP").ToString(), "'", "''") & "'"
            RunSqlAccessR(SQLstring, -10, 0)

            'In Public Table
            Dim FltrStr As String = "PMP= '" & Replace(DataT_.Rows(0).Item("PMP").ToString(), "'", "''") & "'"
            If Not IsNothing(Teachers_) Then
                Dim rows() As DataRow = Teachers_.Select(FltrStr)
                For Each row As DataRow In rows
                    row("PMP") = ""
                Next
            End If

            'MS Access Update PMP
            SQLstring = "UPDATE Teachers SET PMP = '" & txtUserPMP.Text & "' " &
                "WHERE TeacherID= " & TeacherID & ";"

            'SQL Server Update PMP
            SQLstring = "EXECUTE DeletePMP N'" & Replace(txtUserPMP.Text, "'", "''") & "'"
            RunSqlAccessR(SQLstring, -10, 0)
            SQLstring = "EXECUTE UpdatePMP N'" & Replace(txtUserPMP.Text, "'", "''") & "', N'" & TeacherID & "'"
            RunSqlAccessR(SQLstring, -10, 0)

            'In Public Table
            FltrStr = "TeacherID= " & TeacherID & ""
            If Not IsNothing(Teachers_) Then
                ' Clearing before assigning leaves the PMP on only the chosen teacher in memory.
                ' For example, if teacher 5 held "123" and teacher 7 is chosen, row 5 gets "" and
                ' row 7 gets "123".
                For Each row As DataRow In Teachers_.Select("PMP= '" & Replace(txtUserPMP.Text, "'", "''") & "'")
                    row("PMP") = ""
                Next
                Dim rows() As DataRow = Teachers_.Select(FltrStr)
                For Each row As DataRow In rows
                    row("PMP") = txtUserPMP.Text
                Next
            End If

        End If

    End Sub
    ''' <summary>
    ''' Builds "LastName FirstName" from frmPersonalSettings and looks for an item starting with it.
    ''' If none matches, it retries with accents stripped and the name upper-cased. A failed search
    ''' yields -1, which leaves nothing selected.
    ''' </summary>
    Private Sub frmSelectTeacher_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim TeacherName As String = frmPersonalSettings.txtUserLastName.Text & " " & frmPersonalSettings.txtUserFirstName.Text
        cmbSelectTeacher.SelectedIndex = cmbSelectTeacher.FindString(TeacherName)
        If cmbSelectTeacher.SelectedIndex = -1 Then
            TeacherName = RemoveDiacritics(TeacherName)
            TeacherName = UCase(TeacherName)
            cmbSelectTeacher.SelectedIndex = cmbSelectTeacher.FindString(TeacherName)
        End If
        SetSelect(Me)
    End Sub
    ''' <summary>
    ''' FormD splits an accented letter into its base letter plus combining marks, and the marks,
    ''' which are NonSpacingMark characters, are skipped. For example, "é" becomes "e" followed by
    ''' U+0301, and the result is "e".
    ''' </summary>
    Function RemoveDiacritics(ByVal s As String)
        Dim normalizedString As String
        Dim stringBuilder As New System.Text.StringBuilder()

        normalizedString = s.Normalize(System.Text.NormalizationForm.FormD)

        Dim i As Integer
        Dim c As Char
        For i = 0 To normalizedString.Length - 1
            c = normalizedString(i)
            If System.Globalization.CharUnicodeInfo.GetUnicodeCategory(c) <> System.Globalization.UnicodeCategory.NonSpacingMark Then
                stringBuilder.Append(c)
            End If
        Next i

        Return stringBuilder.ToString()
    End Function
    Public Sub LoadcmbSelectTeacher()
        Dim UserPMP As String = ""
        Dim SQLstring As String

        ' UserPMP stays empty when there is no stored GUID or no matching user row.
        If My.Settings.xGUID <> "" Then
            SQLstring = "SELECT userPMP FROM tblUsers WHERE xGUID='" & Replace(My.Settings.xGUID, "'", "''") & "';"

            Dim UsersDataTable_ As DataTable = RunSqlAccessR(SQLstring, -10, 0)
            If UsersDataTable_.Rows.Count > 0 Then UserPMP = UsersDataTable_.Rows(0).Item("userPMP")
        End If


        SQLstring = "EXECUTE UnregisteredUsers N'" & Replace(UserPMP, "'", "''") & "'"

        Dim teachersDataTable_ As DataTable = RunSqlAccessR(SQLstring, -10, 0)

        ' The handler is detached while rebinding, so setting DataSource and clearing the
        ' selection does not load a timetable for each change.
        RemoveHandler cmbSelectTeacher.SelectedIndexChanged, AddressOf cmbSelectTeacher_SelectedIndexChanged
        With cmbSelectTeacher
            .DataSource = teachersDataTable_
            .DisplayMember = "FullName"
            .ValueMember = "TeacherID"
            .SelectedIndex = -1
        End With
        AddHandler cmbSelectTeacher.SelectedIndexChanged, AddressOf cmbSelectTeacher_SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Closing raises FormClosing, which is where the PMP is saved.
    ''' </summary>
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Every keystroke clears the selection and searches again, and an exact FullName match is
    ''' selected when a teacher has this PMP. FormClosing filling this box also runs this handler.
    ''' </summary>
    Private Sub txtUserPMP_TextChanged(sender As Object, e As EventArgs) Handles txtUserPMP.TextChanged

        cmbSelectTeacher.SelectedIndex = -1

        Dim SQLstring As String = "EXECUTE SelectTeacherByPMP N'" & Replace(txtUserPMP.Text, "'", "''") & "'"

        Dim dataT1_ As DataTable = RunSqlAccessR(SQLstring, -10, 0)
        If dataT1_.Rows.Count > 0 Then
            cmbSelectTeacher.SelectedIndex = cmbSelectTeacher.FindStringExact(dataT1_.Rows(0).Item("FullName"))
        End If


    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Tag records that the form was cancelled.
        cmdCancel.Tag = True
        ' With the closing handler removed, neither the selection check nor any PMP update runs.
        RemoveHandler Me.FormClosing, AddressOf frmSelectTeacher_FormClosing
        Me.Close()
    End Sub
    Private Sub LoadDGVTimeTable()

        Dim TeacherPMP As String = Nothing
        ' This holds the displayed full name, and that name is what SelectTeacherTimeTable
        ' receives.
        TeacherPMP = cmbSelectTeacher.Text


        If My.Settings.xGUID <> "" Or TeacherPMP <> "" Then

            ' Clearing first stops repeated loads from stacking rows.
            DataGridView1.Rows.Clear()

            Dim SQLstring As String = "EXECUTE DecideOrario"
            Dim dataT1_ As DataTable = RunSqlAccessR(SQLstring, -10, 0)

            Dim intTemp As Integer = If(dataT1_.Rows(0).Item("SchoolType") = 2, 8, 7)
            intTemp = 8

            ' Column 0 of each row shows its period number, counting from 1.
            For i As Integer = 1 To intTemp
                DataGridView1.Rows.Add()
                DataGridView1.Rows(i - 1).Cells(0).Value = i
            Next

            If My.Settings.xGUID <> "" AndAlso TeacherPMP = "" Then
                SQLstring = "SELECT FullName FROM Teachers WHERE PMP<>'' AND (((Teachers.PMP) In (SELECT tblUsers.userPMP FROM tblUsers WHERE (((tblUsers.xGUID)='" & Replace(My.Settings.xGUID, "'", "''") & "')))));"
                dataT1_ = RunSqlAccessR(SQLstring, -10, 0)
                ' A stored user's name is used when no name is shown in the list.
                If dataT1_.Rows.Count > 0 Then TeacherPMP = dataT1_.Rows(0).Item("FullName")
            End If

            SQLstring = "EXECUTE SelectTeacherTimeTable N'" & Replace(TeacherPMP, "'", "''") & "'"
            Dim dataT2_ As DataTable = RunSqlAccessR(SQLstring, -10, 0)

            'Select TimeTable for Weekday
            For Each Dayrow As DataRow In dataT2_.Rows
                ' Row Period-1 and column Day receive TmSynd. For example, Period 3 and Day 2 go
                ' to row index 2, column 2, and column 0 stays the period label.
                DataGridView1.Rows(Dayrow("Period") - 1).Cells.Item(Dayrow("Day")).Value = Dayrow("TmSynd")
            Next

            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            DataGridView1.Columns(0).Width = 20
            DataGridView1.ClearSelection()
        End If

    End Sub

    ''' <summary>
    ''' Clearing the selection also lands here, with empty Text, so the stored user's timetable is
    ''' shown when a GUID is set.
    ''' </summary>
    Private Sub cmbSelectTeacher_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSelectTeacher.SelectedIndexChanged
        LoadDGVTimeTable()
    End Sub

    Private Sub frmSelectTeacher_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Focus is set once the form is visible, because a hidden control cannot take focus.
        cmbSelectTeacher.Focus()
    End Sub
End Class
