' Manages club editing on the clubs form. A grid cell edit is turned into a club name and passed
' to AddChoice. A settings dialog is opened with a single tab, after which a print flag is
' reloaded. Clubs are created, edited or deleted through a dialog and SQL statements. The selected
' club's details are loaded into the editing controls, and the room list is limited to rooms that
' no other club holds. While controls are filled in code, their change handlers are detached so
' that only user edits reach them.
Partial Public Class frmClubs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Numeric cell values are treated as a tblClubsID and looked up in tblClubs_ to get the club
    ''' name. For example, "12" gives the name of the row with ID 12, or "" if there is no such row.
    ''' Non-numeric text such as "Chess" leaves clubid at 0 and the text is kept, unless a club with
    ''' ID 0 exists. The cell position is stored in the form-level mnuColumnIndex and mnuRowIndex
    ''' fields.
    ''' </summary>
    Private Sub dgvStudentClubChoices_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStudentClubChoices.CellValueChanged

        Dim str As String
        Dim clubid As Int32
        mnuColumnIndex = e.ColumnIndex
        mnuRowIndex = e.RowIndex
        str = dgvStudentClubChoices.Item(mnuColumnIndex, mnuRowIndex).Value.ToString
        clubid = 0
        If IsNumeric(dgvStudentClubChoices.Item(mnuColumnIndex, mnuRowIndex).Value) Then
            clubid = CInt(Val(dgvStudentClubChoices.Item(mnuColumnIndex, mnuRowIndex).Value))
            ' The raw number is dropped here, so an ID with no matching club ends up passed to
            ' AddChoice as an empty string.
            str = ""
        End If
        Dim result = (From tc In tblClubs_ Where tc.Field(Of Int32)("tblClubsID") = clubid Select tc("Name"))
        If result.Count > 0 Then
            str = CStr(result(0))
        End If
        ' The handler is detached around AddChoice so that any cell values it writes do not
        ' re-enter this handler.
        RemoveHandler dgvStudentClubChoices.CellValueChanged, AddressOf dgvStudentClubChoices_CellValueChanged
        AddChoice(str)
        AddHandler dgvStudentClubChoices.CellValueChanged, AddressOf dgvStudentClubChoices_CellValueChanged

    End Sub
    Private Sub msPrint_ClubSettings_Click(sender As Object, e As EventArgs) Handles msPrint_ClubSettings.Click
        Me.Cursor = Cursors.WaitCursor
        ' TabPage19 is the only page left, and the form is disposed after the dialog closes so its
        ' stripped tab set is not kept in that instance.
        With FrmGeneralSettings
            'Remove unwanted tabs
            For Each tb As TabPage In .TabControl1.TabPages.Cast(Of TabPage).ToList()
                ' Only TabPage19 is left visible in the settings dialog. A copy is walked, because
                ' the pages are removed inside the loop.
                If tb.Name <> "TabPage19" Then .TabControl1.TabPages.Remove(tb)
            Next

            .ShowDialog()
            .Dispose()
        End With
        Dim sql As String
        sql = "SELECT clubs_doNOTprintAM FROM Settings"
        ' The flag is re-read after the dialog closes so that changes saved there take effect
        ' here. A DBNull value keeps the previous value of clubs_doNOTprintAM.
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        If Not IsDBNull(dt.Rows(0).Item("clubs_doNOTprintAM")) Then
            clubs_doNOTprintAM = dt.Rows(0).Item("clubs_doNOTprintAM")
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnEditClub_Click(sender As Object, e As EventArgs) Handles btnEditClub.Click

        Dim clubid As Int32
        ' -1 marks "no row selected". The same -1 is what btnNewClub_Click passes to request a new
        ' club.
        clubid = -1
        If Not IsNothing(dgvClubNames.CurrentRow) Then
            clubid = CType(dgvClubNames.CurrentRow.Cells("tblClubsID").Value, Int32)
        End If
        If clubid = -1 Then
            MsgBox("Δεν έχετε επιλέξει όμιλο", MsgBoxStyle.OkOnly, "Ακύρωση")
            Exit Sub
        End If
        With New frmClubs_CreateNew(clubid)
            .ShowDialog()
        End With
        ' The club list is reloaded after the dialog closes so it shows what the dialog changed.
        LoadExistingClubs()
    End Sub
    ''' <summary>
    ''' When no row is selected, nothing happens and no message is shown. After the user confirms,
    ''' the club row is deleted. Every student choice or club assignment holding that club's code is
    ''' then blanked, and the list and settings panel are refreshed.
    ''' </summary>
    Private Sub DeleteClub()
        Dim sql As String
        Dim clubid As Int32
        clubid = -1
        If Not IsNothing(dgvClubNames.CurrentRow) Then
            clubid = CType(dgvClubNames.CurrentRow.Cells("tblClubsID").Value, Int32)
            Dim clubname As String = CType(dgvClubNames.CurrentRow.Cells("Όνομα Ομίλου").Value, String)
            Dim reply = MsgBox("Σίγουρα θέλετε να διαγράψετε τον όμιλο " & clubname & ";", MsgBoxStyle.YesNo, "Διαγραφή")
            If reply = MsgBoxResult.Yes Then
                sql = "SELECT ClubCode FROM tblClubs WHERE tblClubsID=" & clubid
                ' ClubCode is read before the DELETE because the student updates below need it
                ' once the row is gone.
                Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
                Dim clubCode As Int32 = dt.Rows(0).Item("ClubCode")
                sql = "DELETE FROM tblClubs WHERE tblClubsID=" & clubid
                RunSqlAccessR(sql, -10, 0)
                sql = "UPDATE tblClubsStudents SET Choice1='' WHERE Choice1=" & clubCode
                RunSqlAccessR(sql, -10, 0)
                sql = "UPDATE tblClubsStudents SET Choice2='' WHERE Choice2=" & clubCode
                RunSqlAccessR(sql, -10, 0)
                sql = "UPDATE tblClubsStudents SET Choice3='' WHERE Choice3=" & clubCode
                RunSqlAccessR(sql, -10, 0)
                sql = "UPDATE tblClubsStudents SET club='' WHERE club=" & clubCode
                RunSqlAccessR(sql, -10, 0)
                LoadExistingClubs()
                SelectOtherClubSettings()
            Else
                MsgBox("Η διαγραφή ακυρώθηκε", MsgBoxStyle.OkOnly, "Ακύρωση")
            End If
        End If


    End Sub

    Private Sub btnNewClub_Click(sender As Object, e As EventArgs) Handles btnNewClub.Click
        Dim clubid As Int32
        clubid = -1
        ' Passing -1 to the same dialog used for editing makes it create a new club.
        With New frmClubs_CreateNew(clubid)
            .ShowDialog()
        End With
        LoadExistingClubs()
    End Sub
    Private Sub SelectOtherClubSettings()
        Dim clubid As Int32
        Dim sql As String
        ' Handlers are detached so that clearing and filling the controls in code does not fire
        ' their change handlers. They are reattached at the end.
        RemoveHandler txtDescr.TextChanged, AddressOf TxtDescr_TextChanged
        RemoveHandler txtMaxSt.TextChanged, AddressOf TxtMaxSt_TextChanged
        RemoveHandler chkApproved.CheckedChanged, AddressOf ChkApproved_CheckedChanged
        RemoveHandler chkEnabled.CheckedChanged, AddressOf ChkEnabled_CheckedChanged
        RemoveHandler chkLocked.CheckedChanged, AddressOf ChkLocked_CheckedChanged
        RemoveHandler chkVisible.CheckedChanged, AddressOf ChkVisible_CheckedChanged
        RemoveHandler cmbRooms.SelectedIndexChanged, AddressOf CmbRooms_SelectedIndexChanged
        lblSelectedClubName.Text = ""
        txtDescr.Text = ""
        txtMaxSt.Text = ""
        chkApproved.Checked = False
        chkEnabled.Checked = False
        chkLocked.Checked = False
        chkVisible.Checked = False
        cmbRooms.Text = ""
        clubid = -1
        ' With no current row, the controls stay blank and the club name label stays empty.
        If Not IsNothing(dgvClubNames.CurrentRow) Then
            clubid = CType(dgvClubNames.CurrentRow.Cells("tblClubsID").Value, Int32)
            Dim clubname As String = CType(dgvClubNames.CurrentRow.Cells("Όνομα Ομίλου").Value, String)
            lblSelectedClubName.Text = clubname
            sql = "SELECT * FROM tblClubs WHERE tblClubsID=" & clubid
            Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
            If dt.Rows.Count > 0 Then
                txtDescr.Text = dt.Rows(0).Item("Descr")
                txtMaxSt.Text = dt.Rows(0).Item("MaxSt")
                chkApproved.Checked = dt.Rows(0).Item("Approved")
                chkEnabled.Checked = dt.Rows(0).Item("Enabled")
                chkLocked.Checked = dt.Rows(0).Item("Locked")
                chkVisible.Checked = dt.Rows(0).Item("Visible")
                cmbRooms.Text = dt.Rows(0).Item("ClubRoom")
            End If
        End If
        AddHandler txtDescr.TextChanged, AddressOf TxtDescr_TextChanged
        AddHandler txtMaxSt.TextChanged, AddressOf TxtMaxSt_TextChanged
        AddHandler chkApproved.CheckedChanged, AddressOf ChkApproved_CheckedChanged
        AddHandler chkEnabled.CheckedChanged, AddressOf ChkEnabled_CheckedChanged
        AddHandler chkLocked.CheckedChanged, AddressOf ChkLocked_CheckedChanged
        AddHandler chkVisible.CheckedChanged, AddressOf ChkVisible_CheckedChanged
        AddHandler cmbRooms.SelectedIndexChanged, AddressOf CmbRooms_SelectedIndexChanged
        ' The room list is rebuilt after cmbRooms.Text is set, because LoadAvailableRooms keeps
        ' the current room in the list by reading that text.
        LoadAvailableRooms()
    End Sub
    Private Sub LoadAvailableRooms()
        Dim currval As String
        currval = cmbRooms.Text
        ' This collects rooms held by other clubs, since any row whose room equals the current one
        ' is skipped. For example, if clubs use A1 and B2 and the current room is A1, choices is
        ' {B2}.
        Dim choices = From tc In tblClubs_ Where tc("ClubRoom") <> currval Select tc("ClubRoom")

        ' Continuing the example, timetable rooms A1, B2 and C3 give the sorted, distinct list A1,
        ' C3.
        Dim distinctC = From tt In TimeTable_ Where Not choices.Contains(tt("Room")) Order By tt("Room") Select tt("Room") Distinct

        ' get distinct choices
        Dim t As New DataTable
        t.Columns.Add("Room", GetType(String))

        For Each res In distinctC
            Dim rows1 As DataRow = t.NewRow()
            rows1.Item("Room") = res
            t.Rows.Add(rows1)
        Next
        ' Replacing DataSource can change the selection, so the handler is detached until the
        ' original text has been restored.
        RemoveHandler cmbRooms.SelectedIndexChanged, AddressOf CmbRooms_SelectedIndexChanged
        cmbRooms.DataSource = t
        cmbRooms.DisplayMember = "Room"
        cmbRooms.Text = currval
        AddHandler cmbRooms.SelectedIndexChanged, AddressOf CmbRooms_SelectedIndexChanged
    End Sub
    Private Sub txtDescr_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDescr.KeyPress
        ' Backspace (character code 8) always passes.
        If Asc(e.KeyChar) <> 8 Then
            Dim InvalidChars As String = "'"


            ' Only the apostrophe is rejected. Setting ChrW(0) together with Handled stops the key
            ' from reaching the text box.
            If InvalidChars.Contains(e.KeyChar.ToString.ToLower) Then
                MsgBox("Ο χαρακτήρας " & e.KeyChar & " δεν επιτρέπεται να χρησιμοποιηθεί", MsgBoxStyle.Critical, "Μή επιτρεπτός χαρακτήρας")
                e.KeyChar = ChrW(0)
                e.Handled = True
            End If
        End If
    End Sub
End Class
