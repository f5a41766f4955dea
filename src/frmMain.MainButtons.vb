' Drives the main window's buttons: three of them open their own form as a modal dialog, the
' settings button fills a personal-settings dialog from the logged-in user's row, and exit and
' log-out share one handler. The session is identified by My.Settings.xGUID, which selects the
' user's row in tblUsers_ and is blanked in tblUsers when the user leaves. Log-out closes this
' form before starting a new process, so FormClosing runs first and, for the sqllogin user, blanks
' the GUID again.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub


    Private lastInputInf As LASTINPUTINFO = New LASTINPUTINFO
    Private Sub CmdTimeTable_Click(sender As System.Object, e As System.EventArgs) Handles cmdTimeTable.Click
        ' ShowDialog blocks until the dialog closes, so the wait cursor stays on this form for the
        ' dialog's whole life and is reset only afterwards.
        Dim frmTimeTable As New frmTimeTable
        Cursor = Cursors.WaitCursor
        frmTimeTable.ShowDialog()
        Cursor = Cursors.Default
        frmTimeTable = Nothing
    End Sub

    Private Sub CmdAbsence_Click(sender As System.Object, e As System.EventArgs) Handles cmdAbsence.Click
        Dim FrmAbsence As New FrmAbsence
        Cursor = Cursors.WaitCursor
        FrmAbsence.ShowDialog()
        Cursor = Cursors.Default
        FrmAbsence = Nothing
    End Sub

    Private Sub CmdSettings_Click(sender As System.Object, e As System.EventArgs) Handles cmdSettings.Click
        Cursor = Cursors.WaitCursor
        ' Picks the rows whose xGUID equals the one stored for this session; the code below reads
        ' only the first of them.
        Dim tblUserSettings = From tblUsers In tblUsers_
                              Where tblUsers("xGUID") = My.Settings.xGUID
                              Select tblUsers
        ' Copies the matched rows into a table with these typed columns so each field can be read
        ' by name; columns not added here are not carried over.
        Dim dtblUSerSettings As New DataTable
        dtblUSerSettings.Columns.Add("UsersID", Type.GetType("System.Int32"))
        dtblUSerSettings.Columns.Add("UserName", Type.GetType("System.String"))
        dtblUSerSettings.Columns.Add("userFirstName", Type.GetType("System.String"))
        dtblUSerSettings.Columns.Add("userLastName", Type.GetType("System.String"))
        dtblUSerSettings.Columns.Add("userPMP", Type.GetType("System.String"))
        dtblUSerSettings.Columns.Add("userSpecialty", Type.GetType("System.String"))
        dtblUSerSettings.Columns.Add("userPassword", Type.GetType("System.String"))
        dtblUSerSettings.Columns.Add("userPrivilages", Type.GetType("System.Int32"))
        dtblUSerSettings.Columns.Add("userApproved", Type.GetType("System.Boolean"))
        dtblUSerSettings.Columns.Add("xGUID", Type.GetType("System.String"))
        dtblUSerSettings.Columns.Add("TeMobile", Type.GetType("System.String"))
        dtblUSerSettings.Columns.Add("userEmail", Type.GetType("System.String"))
        dtblUSerSettings.Columns.Add("YPPANemail", Type.GetType("System.String"))
        Dim dtblUsersrow As DataRow
        Dim drUSersTable As DataRow
        For Each dtblUsersrow In tblUserSettings
            drUSersTable = dtblUSerSettings.NewRow
            drUSersTable("UsersID") = dtblUsersrow("UsersID")
            drUSersTable("UserName") = dtblUsersrow("UserName")
            drUSersTable("userFirstName") = dtblUsersrow("userFirstName")
            drUSersTable("userLastName") = dtblUsersrow("userLastName")
            drUSersTable("userPMP") = dtblUsersrow("userPMP")
            drUSersTable("userSpecialty") = dtblUsersrow("userSpecialty")
            drUSersTable("userPassword") = dtblUsersrow("userPassword")
            drUSersTable("userPrivilages") = dtblUsersrow("userPrivilages")
            drUSersTable("userApproved") = dtblUsersrow("userApproved")
            drUSersTable("xGUID") = dtblUsersrow("xGUID")
            drUSersTable("TeMobile") = dtblUsersrow("TeMobile")
            drUSersTable("userEmail") = dtblUsersrow("userEmail")
            drUSersTable("YPPANemail") = dtblUsersrow("YPPANemail")
            dtblUSerSettings.Rows.Add(drUSersTable)
        Next
        ' Precondition: at least one row matched the GUID; with none, Rows(0) throws and the
        ' dialog is never shown.
        frmPersonalSettings.txtUserPMP.Text = CType(dtblUSerSettings.Rows(0)("userPMP"), String)
        frmPersonalSettings.txtUserName.Text = dtblUSerSettings.Rows(0)("UserName")
        frmPersonalSettings.txtUserLastName.Text = dtblUSerSettings.Rows(0)("userLastName")
        frmPersonalSettings.txtUserFirstName.Text = dtblUSerSettings.Rows(0)("userFirstName")
        ' Both password boxes get the in-memory UserPassword rather than the userPassword column,
        ' so they start out equal.
        frmPersonalSettings.txtRePassword.Text = UserPassword
        frmPersonalSettings.txtPassword.Text = UserPassword
        frmPersonalSettings.cmbUserSpecialty.Text = CType(dtblUSerSettings.Rows(0)("userSpecialty"), String)
        frmPersonalSettings.txtTeMobile.Text = CType(dtblUSerSettings.Rows(0)("TeMobile"), String)
        frmPersonalSettings.txtuserEmail.Text = CType(dtblUSerSettings.Rows(0)("userEmail"), String)
        frmPersonalSettings.txtYPPANemail.Text = CType(dtblUSerSettings.Rows(0)("YPPANemail"), String)
        ' The stored position code, for example 3, is matched later against the Κωδικός column to
        ' choose the combo entry.
        Dim iPrivilages As Integer = dtblUSerSettings.Rows(0)("userPrivilages")
        Dim dtPrivilages As New DataTable
        dtPrivilages.Columns.Add("Θέση", Type.GetType("System.String"))
        dtPrivilages.Columns.Add("Κωδικός", Type.GetType("System.Int32"))
        ' Maps each position code to its label; only codes 5, 4, 3, 2 and 0 exist, so a stored
        ' code outside these has no entry to select.
        Dim dic As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
        dic.Add(5, "Καθηγητής")
        dic.Add(4, "Βοηθός Διευθυντής")
        dic.Add(3, "Βοηθός Διευθυντής Α")
        dic.Add(2, "Διευθυντής")
        dic.Add(0, "Διαχειριστής")
        For Each kvp As KeyValuePair(Of Integer, String) In dic
            Dim drPrivilages As DataRow = dtPrivilages.NewRow
            drPrivilages("Θέση") = kvp.Value
            drPrivilages("Κωδικός") = kvp.Key
            dtPrivilages.Rows.Add(drPrivilages)
        Next
        frmPersonalSettings.cmbPosition.DataSource = dtPrivilages
        frmPersonalSettings.cmbPosition.DisplayMember = "Θέση"
        frmPersonalSettings.cmbPosition.ValueMember = "Κωδικός"
        ' Selecting by value picks the entry whose code equals the user's, e.g. 2 selects the
        ' label added with key 2; the box is then disabled so the position is shown but cannot be
        ' changed.
        frmPersonalSettings.cmbPosition.SelectedValue = iPrivilages
        frmPersonalSettings.cmbPosition.Enabled = False
        With frmPersonalSettings
            ' Dispose runs only after the modal dialog returns.
            .ShowDialog()
            .Dispose()
        End With
        Cursor = Cursors.Default
    End Sub

    Private Sub CmdLogOutClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdExit.Click, cmdLogOut.Click
        Cursor = Cursors.WaitCursor
        ' Blanks the session GUID in tblUsers; single quotes in it are doubled so it stays one SQL
        ' string literal, e.g. a'b is sent as 'a''b'.
        Dim strSQLRemoveGuid As String = "UPDATE tblUsers SET xGUID = '' WHERE ((xGUID='" & Replace(My.Settings.xGUID, "'", "''") & "') );"
        Dim sqlRemoveguid As String = strSQLRemoveGuid
        Dim dtRemoveGuid As DataTable = RunSqlAccessR(sqlRemoveguid, -10, 0)
        Cursor = Cursors.Default
        ' Close raises FormClosing before returning, which may run the same UPDATE again; only
        ' after that does the sender check decide whether a new process is started.
        Me.Close()
        ' sender.name is late-bound, so it needs the sender to be a control with a Name property;
        ' only the log-out button starts the executable.
        If sender.name = "cmdLogOut" Then
            Process.Start("Melvirel.exe")
        End If
    End Sub

    Private Sub CmdTotals_Click(sender As System.Object, e As System.EventArgs) Handles cmdTotals.Click
        Dim frmTotals As New frmTotals
        frmTotals.ShowDialog()
        frmTotals = Nothing
    End Sub

    ' If you want Null DataFields to be represented by empty strings, strings, etc.
    Private Function RemoveNulls(ByRef row As DataRow)
        ' Replaces every DBNull field in place: "" is tried first, and a column that rejects a
        ' string, such as an Int32 column, ends in the Catch and gets 0 instead.
        For Each col As DataColumn In row.Table.Columns
            If IsDBNull(row(col)) Then
                Try
                    row(col) = ""
                Catch ex As Exception
                    row(col) = 0
                End Try
            End If
        Next col
        ' The row is changed through its reference, so the value returned is the same row the
        ' caller passed in.
        Return row
    End Function

    Private Sub FrmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Cursor = Cursors.WaitCursor
        ' Only for the sqllogin user does closing clear the GUID here; for any other UserID the
        ' GUID stays as it is unless the exit or log-out button already cleared it.
        If UserID = "sqllogin" Then
            Dim strSQLRemoveGuid As String = "UPDATE tblUsers SET xGUID = '' WHERE ((xGUID='" & Replace(My.Settings.xGUID, "'", "''") & "') );"
            Dim sqlRemoveguid As String = strSQLRemoveGuid
            Dim dtRemoveGuid As DataTable = RunSqlAccessR(sqlRemoveguid, -10, 0)
        End If
        Cursor = Cursors.Default
    End Sub
End Class
