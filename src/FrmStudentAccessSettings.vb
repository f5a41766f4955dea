''' <summary>
''' Shows and edits the flags, club date window and ViewAbsenceFor value stored in
''' tblStudentUsers_Settings, one control per column. The Load handler makes sure a row exists. It
''' then copies each column into its control with that control's change handler detached, and
''' reattaches the handler afterwards. From then on every handler writes its control's state
''' straight back with an UPDATE that has no WHERE clause, so all rows get the same value. Reads use
''' only Rows(0), so the table is treated as holding a single settings row.
''' </summary>
Public Class FrmStudentAccessSettings

    ''' <summary>
    ''' Fills every control from the settings row. Each change handler is removed before its control
    ''' is set and added back after. Setting Checked, Text or Value in code raises the same events a
    ''' user edit does, so otherwise the handlers would write the just-read values back at once, and
    ''' a DBNull flag would be stored as 0.
    ''' </summary>
    Private Sub FrmStudentAccessSettings_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim SqlStr As String
        Dim dbDataTable As DataTable

        ' Every read below indexes Rows(0), which throws on an empty table, so a missing row is
        ' created first. The insert sets only the two absence columns, which is why each later
        ' read tests for DBNull.
        SqlStr = "SELECT COUNT(*) AS cnt FROM tblStudentUsers_Settings"
        dbDataTable = RunSqlAccessR(SqlStr, -10, 0)
        ' Any count of one or more skips the insert, so reopening the form never adds a second
        ' row.
        If (dbDataTable.Rows(0).Item("cnt") = 0) Then
            SqlStr = "INSERT INTO tblStudentUsers_Settings (AllowAccessToAbsence, ViewAbsenceFor) VALUES (0, 0);"
            RunSqlAccessR(SqlStr, -10, 0)
        End If

        SqlStr = "SELECT AllowAccessToAbsence FROM tblStudentUsers_Settings"
        dbDataTable = RunSqlAccessR(SqlStr, -10, 0)
        RemoveHandler chkAllowAccessToAbsence.CheckedChanged, AddressOf ChkAllowAccessToAbsence_CheckedChanged
        ' Unchecked is the default. The box stays unchecked when the column is DBNull or converts
        ' to False, and only a value converting to True checks it. The same pattern repeats for
        ' each flag below.
        chkAllowAccessToAbsence.Checked = False
        If (Not IsDBNull(dbDataTable.Rows(0).Item("AllowAccessToAbsence"))) Then
            If (dbDataTable.Rows(0).Item("AllowAccessToAbsence")) Then
                chkAllowAccessToAbsence.Checked = True
            End If
        End If
        ' The combo's handler is detached before its text is set. The absence checkbox handler
        ' stays detached until the dependent controls below have been enabled or disabled.
        RemoveHandler cbViewAbsenceFor.SelectedIndexChanged, AddressOf CbViewAbsenceFor_SelectedIndexChanged
        SqlStr = "SELECT ViewAbsenceFor FROM tblStudentUsers_Settings"
        dbDataTable = RunSqlAccessR(SqlStr, -10, 0)
        ' Text is reset to 0 first, so a DBNull column shows 0, the same value the insert above
        ' stores for a new row.
        cbViewAbsenceFor.Text = 0
        If (Not IsDBNull(dbDataTable.Rows(0).Item("ViewAbsenceFor"))) Then
            cbViewAbsenceFor.Text = dbDataTable.Rows(0).Item("ViewAbsenceFor")
        End If
        AddHandler cbViewAbsenceFor.SelectedIndexChanged, AddressOf CbViewAbsenceFor_SelectedIndexChanged
        ' Label1, Label2 and the combo are usable only while absence access is on. This repeats
        ' the logic of ChkAllowAccessToAbsence_CheckedChanged, which did not run when Checked was
        ' set above because its handler was detached.
        If chkAllowAccessToAbsence.Checked Then
            Label1.Enabled = True
            Label2.Enabled = True
            cbViewAbsenceFor.Enabled = True
        Else
            Label1.Enabled = False
            Label2.Enabled = False
            cbViewAbsenceFor.Enabled = False
        End If
        AddHandler chkAllowAccessToAbsence.CheckedChanged, AddressOf ChkAllowAccessToAbsence_CheckedChanged

        SqlStr = "SELECT AllowAccessToExamsTeachers FROM tblStudentUsers_Settings"
        dbDataTable = RunSqlAccessR(SqlStr, -10, 0)
        RemoveHandler chkAllowAccessToExamsTeachers.CheckedChanged, AddressOf ChkAllowAccessToExamsTeachers_CheckedChanged
        chkAllowAccessToExamsTeachers.Checked = False
        If (Not IsDBNull(dbDataTable.Rows(0).Item("AllowAccessToExamsTeachers"))) Then
            If (dbDataTable.Rows(0).Item("AllowAccessToExamsTeachers")) Then
                chkAllowAccessToExamsTeachers.Checked = True
            End If
        End If
        AddHandler chkAllowAccessToExamsTeachers.CheckedChanged, AddressOf ChkAllowAccessToExamsTeachers_CheckedChanged

        SqlStr = "SELECT AllowAccessToExamsStudents FROM tblStudentUsers_Settings"
        dbDataTable = RunSqlAccessR(SqlStr, -10, 0)
        RemoveHandler chkAllowAccessToExamsStudents.CheckedChanged, AddressOf ChkAllowAccessToExamsStudents_CheckedChanged
        chkAllowAccessToExamsStudents.Checked = False
        If (Not IsDBNull(dbDataTable.Rows(0).Item("AllowAccessToExamsStudents"))) Then
            If (dbDataTable.Rows(0).Item("AllowAccessToExamsStudents")) Then
                chkAllowAccessToExamsStudents.Checked = True
            End If
        End If
        AddHandler chkAllowAccessToExamsStudents.CheckedChanged, AddressOf ChkAllowAccessToExamsStudents_CheckedChanged

        SqlStr = "SELECT ExamsTimeTableReady FROM tblStudentUsers_Settings"
        dbDataTable = RunSqlAccessR(SqlStr, -10, 0)
        RemoveHandler chkExamsTimeTableReady.CheckedChanged, AddressOf ChkExamsTimeTableReady_CheckedChanged
        chkExamsTimeTableReady.Checked = False
        If (Not IsDBNull(dbDataTable.Rows(0).Item("ExamsTimeTableReady"))) Then
            If (dbDataTable.Rows(0).Item("ExamsTimeTableReady")) Then
                chkExamsTimeTableReady.Checked = True
            End If
        End If
        AddHandler chkExamsTimeTableReady.CheckedChanged, AddressOf ChkExamsTimeTableReady_CheckedChanged

        SqlStr = "SELECT AllowAccessToClubs FROM tblStudentUsers_Settings"
        dbDataTable = RunSqlAccessR(SqlStr, -10, 0)
        RemoveHandler chkAllowAccessToClubs.CheckedChanged, AddressOf ChkAllowAccessToClubs_CheckedChanged
        chkAllowAccessToClubs.Checked = False
        If (Not IsDBNull(dbDataTable.Rows(0).Item("AllowAccessToClubs"))) Then
            If (dbDataTable.Rows(0).Item("AllowAccessToClubs")) Then
                chkAllowAccessToClubs.Checked = True
            End If
        End If
        AddHandler chkAllowAccessToClubs.CheckedChanged, AddressOf ChkAllowAccessToClubs_CheckedChanged

        ' The four club pickers are enabled only while club access is on, mirroring
        ' ChkAllowAccessToClubs_CheckedChanged, which was detached while Checked was set.
        If chkAllowAccessToClubs.Checked Then
            dtpAllowClubsFrom_Date.Enabled = True
            dtpAllowClubsFrom_Time.Enabled = True
            dtpAllowClubsTo_Date.Enabled = True
            dtpAllowClubsTo_Time.Enabled = True
        Else
            dtpAllowClubsFrom_Date.Enabled = False
            dtpAllowClubsFrom_Time.Enabled = False
            dtpAllowClubsTo_Date.Enabled = False
            dtpAllowClubsTo_Time.Enabled = False
        End If
        SqlStr = "SELECT AllowClubsFrom_Date, AllowClubsFrom_Time, AllowClubsTo_Date, AllowClubsTo_Time FROM tblStudentUsers_Settings"
        dbDataTable = RunSqlAccessR(SqlStr, -10, 0)
        ' All four pickers share Dtp_ValueChanged, so all four are detached. Otherwise each of the
        ' eight Value assignments below would rewrite the whole stored window.
        RemoveHandler dtpAllowClubsFrom_Date.ValueChanged, AddressOf Dtp_ValueChanged
        RemoveHandler dtpAllowClubsFrom_Time.ValueChanged, AddressOf Dtp_ValueChanged
        RemoveHandler dtpAllowClubsTo_Date.ValueChanged, AddressOf Dtp_ValueChanged
        RemoveHandler dtpAllowClubsTo_Time.ValueChanged, AddressOf Dtp_ValueChanged
        ' Each picker first gets its own call to GetDateTimeFromSQLServer and keeps that value
        ' only when the stored window is unset.
        dtpAllowClubsFrom_Date.Value = GetDateTimeFromSQLServer()
        dtpAllowClubsFrom_Time.Value = GetDateTimeFromSQLServer()
        dtpAllowClubsTo_Date.Value = GetDateTimeFromSQLServer()
        dtpAllowClubsTo_Time.Value = GetDateTimeFromSQLServer()
        ' Only AllowClubsFrom_Date is tested for DBNull. The other three columns are assigned with
        ' no test of their own, so this branch expects all four to be filled together, and both
        ' club handlers always write them as a set.
        If (Not IsDBNull(dbDataTable.Rows(0).Item("AllowClubsFrom_Date"))) Then
            dtpAllowClubsFrom_Date.Value = dbDataTable.Rows(0).Item("AllowClubsFrom_Date")
            dtpAllowClubsFrom_Time.Value = dbDataTable.Rows(0).Item("AllowClubsFrom_Time")
            dtpAllowClubsTo_Date.Value = dbDataTable.Rows(0).Item("AllowClubsTo_Date")
            dtpAllowClubsTo_Time.Value = dbDataTable.Rows(0).Item("AllowClubsTo_Time")
        End If
        AddHandler dtpAllowClubsFrom_Date.ValueChanged, AddressOf Dtp_ValueChanged
        AddHandler dtpAllowClubsFrom_Time.ValueChanged, AddressOf Dtp_ValueChanged
        AddHandler dtpAllowClubsTo_Date.ValueChanged, AddressOf Dtp_ValueChanged
        AddHandler dtpAllowClubsTo_Time.ValueChanged, AddressOf Dtp_ValueChanged

        SqlStr = "SELECT AllowAccessToOffencesStudents FROM tblStudentUsers_Settings"
        dbDataTable = RunSqlAccessR(SqlStr, -10, 0)
        RemoveHandler chkAllowAccessToOffencesStudents.CheckedChanged, AddressOf ChkAllowAccessToOffencesStudents_CheckedChanged
        chkAllowAccessToOffencesStudents.Checked = False
        If (Not IsDBNull(dbDataTable.Rows(0).Item("AllowAccessToOffencesStudents"))) Then
            If (dbDataTable.Rows(0).Item("AllowAccessToOffencesStudents")) Then
                chkAllowAccessToOffencesStudents.Checked = True
            End If
        End If
        AddHandler chkAllowAccessToOffencesStudents.CheckedChanged, AddressOf ChkAllowAccessToOffencesStudents_CheckedChanged

        SqlStr = "SELECT AllowAccessToTestGradesStudent FROM tblStudentUsers_Settings"
        dbDataTable = RunSqlAccessR(SqlStr, -10, 0)
        RemoveHandler chkAllowAccessToTestGradesStudent.CheckedChanged, AddressOf ChkAllowAccessToTestGradesStudent_CheckedChanged
        chkAllowAccessToTestGradesStudent.Checked = False
        If (Not IsDBNull(dbDataTable.Rows(0).Item("AllowAccessToTestGradesStudent"))) Then
            If (dbDataTable.Rows(0).Item("AllowAccessToTestGradesStudent")) Then
                chkAllowAccessToTestGradesStudent.Checked = True
            End If
        End If
        AddHandler chkAllowAccessToTestGradesStudent.CheckedChanged, AddressOf ChkAllowAccessToTestGradesStudent_CheckedChanged

        SqlStr = "SELECT StudentExamsTimeTableReady FROM tblStudentUsers_Settings"
        dbDataTable = RunSqlAccessR(SqlStr, -10, 0)
        RemoveHandler chkStudentExamsTimeTableReady.CheckedChanged, AddressOf ChkStudentExamsTimeTableReady_CheckedChanged
        chkStudentExamsTimeTableReady.Checked = False
        If (Not IsDBNull(dbDataTable.Rows(0).Item("StudentExamsTimeTableReady"))) Then
            If (dbDataTable.Rows(0).Item("StudentExamsTimeTableReady")) Then
                chkStudentExamsTimeTableReady.Checked = True
            End If
        End If
        AddHandler chkStudentExamsTimeTableReady.CheckedChanged, AddressOf ChkStudentExamsTimeTableReady_CheckedChanged

        SqlStr = "SELECT Clubs_DefaultFirstChoice FROM tblStudentUsers_Settings"
        dbDataTable = RunSqlAccessR(SqlStr, -10, 0)
        RemoveHandler chkClubs_DefaultFirstChoice.CheckedChanged, AddressOf chkClubs_DefaultFirstChoice_CheckedChanged
        chkClubs_DefaultFirstChoice.Checked = False
        If (Not IsDBNull(dbDataTable.Rows(0).Item("Clubs_DefaultFirstChoice"))) Then
            ' The column goes straight into Checked through an implicit Boolean conversion,
            ' instead of the nested If used for the earlier flags. DBNull still leaves the box
            ' unchecked.
            chkClubs_DefaultFirstChoice.Checked = dbDataTable.Rows(0).Item("Clubs_DefaultFirstChoice")
        End If
        AddHandler chkClubs_DefaultFirstChoice.CheckedChanged, AddressOf chkClubs_DefaultFirstChoice_CheckedChanged

        SqlStr = "SELECT clubs_ReadyToDisplay FROM tblStudentUsers_Settings"
        dbDataTable = RunSqlAccessR(SqlStr, -10, 0)
        RemoveHandler chkclubs_ReadyToDisplay.CheckedChanged, AddressOf chkclubs_ReadyToDisplay_CheckedChanged
        chkclubs_ReadyToDisplay.Checked = False
        If (Not IsDBNull(dbDataTable.Rows(0).Item("clubs_ReadyToDisplay"))) Then
            chkclubs_ReadyToDisplay.Checked = dbDataTable.Rows(0).Item("clubs_ReadyToDisplay")
        End If
        AddHandler chkclubs_ReadyToDisplay.CheckedChanged, AddressOf chkclubs_ReadyToDisplay_CheckedChanged
    End Sub


    ''' <summary>
    ''' Writes 1 or 0 to every row and then enables or disables the dependent controls. Switching
    ''' access off leaves the stored ViewAbsenceFor value as it is, and it shows again when access
    ''' is switched back on.
    ''' </summary>
    Private Sub ChkAllowAccessToAbsence_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAllowAccessToAbsence.CheckedChanged
        Dim SqlStr As String
        If chkAllowAccessToAbsence.Checked Then
            SqlStr = "UPDATE tblStudentUsers_Settings SET AllowAccessToAbsence=1"
        Else
            SqlStr = "UPDATE tblStudentUsers_Settings SET AllowAccessToAbsence=0"
        End If
        RunSqlAccessR(SqlStr, -10, 0)
        If chkAllowAccessToAbsence.Checked Then
            Label1.Enabled = True
            Label2.Enabled = True
            cbViewAbsenceFor.Enabled = True
        Else
            Label1.Enabled = False
            Label2.Enabled = False
            cbViewAbsenceFor.Enabled = False
        End If
    End Sub
    Private Sub CbViewAbsenceFor_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbViewAbsenceFor.SelectedIndexChanged
        ' Val reads the leading number and stops at the first character that cannot continue it.
        ' So 7 stores 7, "7 days" also stores 7, and text with no leading digits stores 0. The
        ' result is appended unquoted to the statement.
        Dim SqlStr As String = "UPDATE tblStudentUsers_Settings SET ViewAbsenceFor=" & Val(cbViewAbsenceFor.Text)
        RunSqlAccessR(SqlStr, -10, 0)
    End Sub

    ''' <summary>
    ''' Writes 1 when checked and 0 when not, to every row. Only this column is touched, and no
    ''' other control is enabled or disabled.
    ''' </summary>
    Private Sub ChkAllowAccessToExamsTeachers_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAllowAccessToExamsTeachers.CheckedChanged
        Dim SqlStr As String
        If chkAllowAccessToExamsTeachers.Checked Then
            SqlStr = "UPDATE tblStudentUsers_Settings SET AllowAccessToExamsTeachers=1"
        Else
            SqlStr = "UPDATE tblStudentUsers_Settings SET AllowAccessToExamsTeachers=0"
        End If
        RunSqlAccessR(SqlStr, -10, 0)
    End Sub

    ''' <summary>
    ''' Same write-through as the teacher exams flag, for the AllowAccessToExamsStudents column. The
    ''' two flags are stored and toggled independently.
    ''' </summary>
    Private Sub ChkAllowAccessToExamsStudents_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAllowAccessToExamsStudents.CheckedChanged
        Dim SqlStr As String
        If chkAllowAccessToExamsStudents.Checked Then
            SqlStr = "UPDATE tblStudentUsers_Settings SET AllowAccessToExamsStudents=1"
        Else
            SqlStr = "UPDATE tblStudentUsers_Settings SET AllowAccessToExamsStudents=0"
        End If
        RunSqlAccessR(SqlStr, -10, 0)
    End Sub

    ''' <summary>
    ''' Turning club access on writes the flag and then, in a second statement, all four picker
    ''' values. The pickers could not be edited while disabled, so what they show may never have
    ''' been saved, for example the GetDateTimeFromSQLServer defaults set in Load. Turning access
    ''' off writes only the flag and leaves the stored window untouched.
    ''' </summary>
    Private Sub ChkAllowAccessToClubs_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAllowAccessToClubs.CheckedChanged
        Dim SqlStr As String
        If chkAllowAccessToClubs.Checked Then
            SqlStr = "UPDATE tblStudentUsers_Settings SET AllowAccessToClubs=1"
            RunSqlAccessR(SqlStr, -10, 0)
            ' Each picker's full date and time is written with the same custom format. In a .NET
            ' custom format, "/" is replaced by the current culture's date separator, so the text
            ' sent depends on regional settings. Dtp_ValueChanged builds the identical string, and
            ' the two must stay in step.
            SqlStr = "UPDATE tblStudentUsers_Settings SET AllowClubsFrom_Date= '" & dtpAllowClubsFrom_Date.Value.ToString("yyyy/MM/dd HH:mm:ss") & "', AllowClubsFrom_Time= '" & dtpAllowClubsFrom_Time.Value.ToString("yyyy/MM/dd HH:mm:ss") & "', AllowClubsTo_Date= '" & dtpAllowClubsTo_Date.Value.ToString("yyyy/MM/dd HH:mm:ss") & "', AllowClubsTo_Time= '" & dtpAllowClubsTo_Time.Value.ToString("yyyy/MM/dd HH:mm:ss") & "'"
            RunSqlAccessR(SqlStr, -10, 0)
        Else
            SqlStr = "UPDATE tblStudentUsers_Settings SET AllowAccessToClubs=0"
            RunSqlAccessR(SqlStr, -10, 0)
        End If
        ' Enabling follows the checkbox state after the writes, so the pickers unlock only once
        ' the flag and the window have both been stored.
        If chkAllowAccessToClubs.Checked Then
            dtpAllowClubsFrom_Date.Enabled = True
            dtpAllowClubsFrom_Time.Enabled = True
            dtpAllowClubsTo_Date.Enabled = True
            dtpAllowClubsTo_Time.Enabled = True
        Else
            dtpAllowClubsFrom_Date.Enabled = False
            dtpAllowClubsFrom_Time.Enabled = False
            dtpAllowClubsTo_Date.Enabled = False
            dtpAllowClubsTo_Time.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' A change to any one of the four pickers rewrites all four columns from the current picker
    ''' values, so the stored window always matches the screen as a whole. The flag is not checked
    ''' here. User edits can only arrive while the pickers are enabled, that is while club access is
    ''' on.
    ''' </summary>
    Private Sub Dtp_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtpAllowClubsFrom_Date.ValueChanged, dtpAllowClubsFrom_Time.ValueChanged, dtpAllowClubsTo_Date.ValueChanged, dtpAllowClubsTo_Time.ValueChanged
        Dim SqlStr As String
        SqlStr = "UPDATE tblStudentUsers_Settings SET AllowClubsFrom_Date= '" & dtpAllowClubsFrom_Date.Value.ToString("yyyy/MM/dd HH:mm:ss") & "', AllowClubsFrom_Time= '" & dtpAllowClubsFrom_Time.Value.ToString("yyyy/MM/dd HH:mm:ss") & "', AllowClubsTo_Date= '" & dtpAllowClubsTo_Date.Value.ToString("yyyy/MM/dd HH:mm:ss") & "', AllowClubsTo_Time= '" & dtpAllowClubsTo_Time.Value.ToString("yyyy/MM/dd HH:mm:ss") & "'"
        RunSqlAccessR(SqlStr, -10, 0)
    End Sub

    ''' <summary>
    ''' Writes 1 or 0 to AllowAccessToOffencesStudents on every row. No other control depends on
    ''' this flag.
    ''' </summary>
    Private Sub ChkAllowAccessToOffencesStudents_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAllowAccessToOffencesStudents.CheckedChanged
        Dim SqlStr As String
        If chkAllowAccessToOffencesStudents.Checked Then
            SqlStr = "UPDATE tblStudentUsers_Settings SET AllowAccessToOffencesStudents=1"
        Else
            SqlStr = "UPDATE tblStudentUsers_Settings SET AllowAccessToOffencesStudents=0"
        End If
        RunSqlAccessR(SqlStr, -10, 0)
    End Sub

    ''' <summary>
    ''' Writes 1 or 0 to AllowAccessToTestGradesStudent on every row, following the same pattern as
    ''' the other flag handlers.
    ''' </summary>
    Private Sub ChkAllowAccessToTestGradesStudent_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAllowAccessToTestGradesStudent.CheckedChanged
        Dim SqlStr As String
        If chkAllowAccessToTestGradesStudent.Checked Then
            SqlStr = "UPDATE tblStudentUsers_Settings SET AllowAccessToTestGradesStudent=1"
        Else
            SqlStr = "UPDATE tblStudentUsers_Settings SET AllowAccessToTestGradesStudent=0"
        End If
        RunSqlAccessR(SqlStr, -10, 0)
    End Sub

    ''' <summary>
    ''' ExamsTimeTableReady and StudentExamsTimeTableReady are separate columns behind separate
    ''' checkboxes. Each handler updates only its own column.
    ''' </summary>
    Private Sub ChkExamsTimeTableReady_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkExamsTimeTableReady.CheckedChanged
        Dim SqlStr As String
        If chkExamsTimeTableReady.Checked Then
            SqlStr = "UPDATE tblStudentUsers_Settings SET ExamsTimeTableReady=1"
        Else
            SqlStr = "UPDATE tblStudentUsers_Settings SET ExamsTimeTableReady=0"
        End If
        RunSqlAccessR(SqlStr, -10, 0)
    End Sub

    ''' <summary>
    ''' Writes 1 or 0 to StudentExamsTimeTableReady on every row. It is not linked to
    ''' ExamsTimeTableReady in either direction.
    ''' </summary>
    Private Sub ChkStudentExamsTimeTableReady_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkStudentExamsTimeTableReady.CheckedChanged
        Dim SqlStr As String
        If chkStudentExamsTimeTableReady.Checked Then
            SqlStr = "UPDATE tblStudentUsers_Settings SET StudentExamsTimeTableReady=1"
        Else
            SqlStr = "UPDATE tblStudentUsers_Settings SET StudentExamsTimeTableReady=0"
        End If
        RunSqlAccessR(SqlStr, -10, 0)
    End Sub

    ''' <summary>
    ''' Writes 1 or 0 to Clubs_DefaultFirstChoice. It does not depend on AllowAccessToClubs and
    ''' stays editable when club access is off.
    ''' </summary>
    Private Sub chkClubs_DefaultFirstChoice_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkClubs_DefaultFirstChoice.CheckedChanged
        Dim SqlStr As String
        If chkClubs_DefaultFirstChoice.Checked Then
            SqlStr = "UPDATE tblStudentUsers_Settings SET Clubs_DefaultFirstChoice=1"
        Else
            SqlStr = "UPDATE tblStudentUsers_Settings SET Clubs_DefaultFirstChoice=0"
        End If
        RunSqlAccessR(SqlStr, -10, 0)
    End Sub

    ''' <summary>
    ''' Writes 1 or 0 to clubs_ReadyToDisplay on every row. Like the default-first-choice flag, it
    ''' stays active whatever the club access flag says.
    ''' </summary>
    Private Sub chkclubs_ReadyToDisplay_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkclubs_ReadyToDisplay.CheckedChanged
        Dim SqlStr As String
        If chkclubs_ReadyToDisplay.Checked Then
            SqlStr = "UPDATE tblStudentUsers_Settings SET clubs_ReadyToDisplay=1"
        Else
            SqlStr = "UPDATE tblStudentUsers_Settings SET clubs_ReadyToDisplay=0"
        End If
        RunSqlAccessR(SqlStr, -10, 0)
    End Sub
End Class
