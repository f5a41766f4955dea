' Edits the school-wide settings (name, school year, district, logo) and the user list, showing
' one Settings row plus a grid built from a copy of the users table. On load, LoadFormData fills
' the controls from Settings_ and database queries and calls LoadUsers to build the grid. It
' attaches change tracking through AddDirtyEvent only after filling, so the initial fill does not
' mark the form as changed. Any later edit sets is_Dirty and appends "(*)" to the caption.
' cmdOk_Click validates the input, writes the Settings row and each modified user row back with
' SQL, can rename the school on a remote server, then reloads. dgvUsers_DataSource holds an
' untouched copy of the grid's table, so the save can tell whether a password cell was edited.
Imports System.Data.SqlClient
Imports System.IO

Public Class frmSettings
    ''' <summary>
    ''' Hint text for the school year; cmdOk_Click treats it the same as an empty field in its
    ''' required-field check.
    ''' </summary>
    Const SchoolYearText As String = "<Σχολική Χρονιά>"
    ''' <summary>
    ''' Hint text shown in gray by LoadFormData when Settings has no SchoolName; cmdOk_Click rejects
    ''' it as if the field were empty.
    ''' </summary>
    Const SchoolNameText As String = "<Όνομα Σχολείου>"
    ''' <summary>
    ''' Set by SetIsDirty on any tracked edit and cleared only after a successful save; cmdOk_Click
    ''' does nothing while it is False.
    ''' </summary>
    Dim is_Dirty As Boolean = False
    ''' <summary>
    ''' Snapshot taken with Copy() in LoadUsers; the bound table receives grid edits, but this one
    ''' keeps the loaded values, so cmdOk_Click can detect a changed password.
    ''' </summary>
    Dim dgvUsers_DataSource As DataTable
    ''' <summary>
    ''' Shared by every hover over lblOwnerOrLocation, so each hover replaces the text rather than
    ''' creating a tooltip; the form disposes it when it is disposed.
    ''' </summary>
    Dim lblOwnerToolTip As New ToolTip()

    Private Sub frmSettings_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        lblOwnerToolTip.Dispose()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Disposes the form without writing anything, so unsaved edits are dropped.
        Me.Dispose()
    End Sub

    Private Sub frmSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadFormData()
        SetSelect(Me)
    End Sub

    ''' <summary>
    ''' Builds a one-column table with a blank first row followed by every key of CypDistrictDic, so
    ''' the district box can also hold "no district".
    ''' </summary>
    Private Sub LoadcbDistricts()
        Dim dt As New DataTable
        dt.Columns.Add("SchoolDistrict", Type.GetType("System.String"))
        Dim dtRow As DataRow
        dtRow = dt.NewRow
        ' The blank row lets LoadFormData set cbDistrict.Text to "" and still match an item when
        ' the stored district is null.
        dtRow("SchoolDistrict") = ""
        dt.Rows.Add(dtRow)
        For Each kp As KeyValuePair(Of String, String) In CypDistrictDic
            Dim drNew As DataRow = dt.NewRow
            drNew("SchoolDistrict") = kp.Key
            dt.Rows.Add(drNew)
        Next

        ' The table is bound and the key column is displayed, so cbDistrict.Text is exactly the
        ' stored district string that cmdOk_Click saves.
        cbDistrict.DataSource = dt
        cbDistrict.DisplayMember = "SchoolDistrict"
    End Sub

    ''' <summary>
    ''' Fills every control from cached and live data, refreshes the user grid and logo, and hooks
    ''' change tracking last; cmdOk_Click calls it again after saving.
    ''' </summary>
    Private Sub LoadFormData()

        Me.Cursor = Cursors.WaitCursor

        'Load cyprus districts to combobox
        LoadcbDistricts()

        'Table Has Only ONE row form index=0 AKA DataRow(0)

        'Rename columns for datagrid
        Dim Query = From Settings In Settings_
                     Select Settings

        ' Copies Settings_ into a typed local table; only row 0 is read, because the settings
        ' table holds a single row.
        Dim dt As New DataTable
        dt.Columns.Add("SettingID", Type.GetType("System.Int32"))
        dt.Columns.Add("SchoolName", Type.GetType("System.String"))
        dt.Columns.Add("SchoolYear", Type.GetType("System.String"))
        dt.Columns.Add("SchoolType", Type.GetType("System.Int32"))
        dt.Columns.Add("SchoolDistrict", Type.GetType("System.String"))
        Dim dtRow As DataRow

        For Each s In Query
            dtRow = dt.NewRow
            dtRow("SettingID") = s("SettingID")
            dtRow("SchoolName") = s("SchoolName")
            dtRow("SchoolYear") = s("SchoolYear")
            dtRow("SchoolType") = s("SchoolType")
            dtRow("SchoolDistrict") = s("SchoolDistrict")
            dt.Rows.Add(dtRow)
        Next

        ' When Settings_ has no rows, the school fields keep whatever they currently show.
        If dt.Rows.Count > 0 Then

            ' Detaching the handlers stops the programmatic assignments below from running ReSync
            ' and recoloring the text.
            RemoveHandler txtSchoolName.TextChanged, AddressOf txtSchoolName_TextChanged
            RemoveHandler txtSchoolYear.TextChanged, AddressOf txtSchoolYear_TextChanged


            If Not IsDBNull(dt.Rows(0)("SchoolName")) Then
                txtSchoolName.Text = dt.Rows(0)("SchoolName")
            Else
                ' A null name shows gray hint text; the first keystroke recolors it black through
                ' txtSchoolName_TextChanged.
                txtSchoolName.Text = SchoolNameText
                txtSchoolName.ForeColor = Color.Gray
            End If
            If Not IsDBNull(dt.Rows(0)("SchoolYear")) Then
                txtSchoolYear.Text = dt.Rows(0)("SchoolYear")
            Else
                ' A null year defaults to the server's current year Y, shown as "Y-(Y+1)", which
                ' already passes the format check in cmdOk_Click.
                Dim dt_ As New DateTime
                dt_ = GetDateTimeFromSQLServer()
                Dim CurrentYear As Integer = dt_.Year
                Dim Year As String = CurrentYear & "-" & (CurrentYear + 1)
                txtSchoolYear.Text = Year
            End If
            ' Case 1 deliberately leaves the label's existing text; codes 2 to 4 get a named type;
            ' any other value gets the unknown-type text. llblSchoolType_LinkClicked repeats this
            ' mapping.
            Select Case dt.Rows(0)("SchoolType")
                Case 1
                Case 2
                    llblSchoolType.Text = "Γυμνάσιο"
                Case 3
                    llblSchoolType.Text = "Λύκειο"
                Case 4
                    llblSchoolType.Text = "Τεχνική/Ξενοδοχειακή"
                Case Else
                    llblSchoolType.Text = "Άγνωστος Τύπος"
            End Select
            ' Setting Text directly selects the matching district item; a null district maps to
            ' the blank first item.
            If Not IsDBNull(dt.Rows(0)("SchoolDistrict")) Then
                cbDistrict.Text = dt.Rows(0)("SchoolDistrict")
            Else
                cbDistrict.Text = ""
            End If

            ' Handlers are reattached only inside this branch, matching the RemoveHandler calls
            ' above.
            AddHandler txtSchoolName.TextChanged, AddressOf txtSchoolName_TextChanged
            AddHandler txtSchoolYear.TextChanged, AddressOf txtSchoolYear_TextChanged

        End If

        Me.ActiveControl = txtSchoolName

        'Create Toltip for password columb
        'In future version we may need it
        Dim ToolTip_ As New ToolTip()
        ToolTip_.AutoPopDelay = 5000
        ToolTip_.InitialDelay = 100
        ToolTip_.ReshowDelay = 500
        ToolTip_.ShowAlways = True

        ' LoadUsers keeps the current grid selection and restores it after rebinding.
        LoadUsers()

        'Show Database Path
        If Not My.Settings.DatabasePath = "" Then
            ' The path is stored encrypted in user settings and is decrypted here for display
            ' only.
            llblDatabasePath.Text = Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
        End If

        'Show if Datasource is local or remote
        If My.Settings.local Then
            lblLocalOrRemote.Text = "File Server is Local"
        Else
            lblLocalOrRemote.Text = "File Server is Remote"
        End If

        'APO: FrmMainOffline_Load
        'Show Computer Location
        Dim hwid As String = FrmLogin.GetUniqueHardwareID
        ' Any single quotes in the hardware ID are doubled before it goes into the
        ' stored-procedure call.
        Dim SQL_ As String = "EXEC SelectComputerUsers N'" & Replace(hwid, "'", "''") & "'"
        Dim dt_Location As DataTable = RunSqlAccessR(SQL_, -10, 0)

        Dim CurRoom As String = ""
        Dim CurRoomCount As Integer = 0
        Dim CurTeacher As String = ""
        Dim CurTeacherCount As Integer = 0
        ' With no rows returned, both counts stay 0, so neither branch below changes the label.
        If dt_Location.Rows.Count > 0 Then
            CurRoom = dt_Location.Rows(0)("CurrentRoom")
            CurRoomCount = dt_Location.Rows(0)("CurrentRoomCount")
            CurTeacher = dt_Location.Rows(0)("CurrentTeacher")
            CurTeacherCount = dt_Location.Rows(0)("CurrentTeacherCount")
        End If

        ' The teacher count is checked first. Example: teacher 30 and room 50 shows the owner;
        ' teacher 5 and room 11 shows the room; teacher 5 and room 3 leaves the label as it was.
        If CurTeacherCount > 25 Then
            lblOwnerOrLocation.Text = "Ο υπολογιστής ανήκει στο χρήστη: " & CurTeacher
        ElseIf CurRoomCount > 10 Then
            lblOwnerOrLocation.Text = "Ο υπολογιστής βρίκεται στην αίθουσα: " & CurRoom
        End If


        'Load School Logo
        SQL_ = "SELECT SchoolLogo FROM Settings"
        ' The dt variable is reused for the logo query; its earlier settings table is no longer
        ' needed.
        dt = RunSqlAccessR(SQL_, -10, 0)
        If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)("SchoolLogo")) Then
            Dim dataBytes As Byte() = DirectCast(dt.Rows(0)("SchoolLogo"), Byte())
            If Not dataBytes Is Nothing Then
                Using profileImage = New System.IO.MemoryStream(dataBytes, 0, dataBytes.Length)
                    profileImage.Write(dataBytes, 0, dataBytes.Length)
                    Using streamImage = System.Drawing.Image.FromStream(profileImage, True)
                        ' The image is copied into a new Bitmap because a GDI+ image read from a
                        ' stream needs that stream open, and both Using blocks close it.
                        Me.pbSchoolLogo.BackgroundImage = New Bitmap(streamImage)
                    End Using
                End Using
            End If
        Else
            ' Clears any earlier logo when the column is null or Settings has no row.
            Me.pbSchoolLogo.BackgroundImage = Nothing
        End If

        'Load Dirty Events for form
        AddDirtyEvent(Me)


        Me.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Re-selects a row after the grid is rebound. The index is clamped to the last row; if the
    ''' SelectedCell column is hidden in that row, the loop walks forward, and past the end it walks
    ''' backward. Example: the old row was 7 and the grid now has 5 rows, so the first loop's
    ''' condition fails and row 4 is selected. An index of -1 selects nothing.
    ''' </summary>
    Private Sub SelectAppropriateRow(ByVal CurrentlySelectedRow As Integer, ByVal dgv As DataGridView, ByVal SelectedCell As String)

        If CurrentlySelectedRow <> -1 Then
            If dgv.RowCount > 0 Then
                Dim GetOutOfDoWhile As Boolean = False
                Do While Not dgv.Rows(If(CurrentlySelectedRow <= dgv.RowCount - 1, CurrentlySelectedRow, dgv.RowCount - 1)).Cells(SelectedCell).Visible And CurrentlySelectedRow <= dgv.RowCount - 1
                    CurrentlySelectedRow += 1
                Loop
                ' The forward walk ran off the end, so the search turns backward from the last
                ' row.
                If CurrentlySelectedRow = dgv.RowCount Then
                    Do While Not dgv.Rows(If(CurrentlySelectedRow <= dgv.RowCount - 1, CurrentlySelectedRow, dgv.RowCount - 1)).Cells(SelectedCell).Visible And CurrentlySelectedRow >= 0
                        CurrentlySelectedRow -= 1
                        ' Stops at -1, so when no row has the cell visible, nothing is selected.
                        If CurrentlySelectedRow < 0 Then Exit Do
                    Loop
                    If CurrentlySelectedRow >= 0 Then
                        GetOutOfDoWhile = True
                    End If
                Else
                    GetOutOfDoWhile = True
                End If
                If GetOutOfDoWhile Then dgv.CurrentCell = dgv.Rows(If(CurrentlySelectedRow <= dgv.RowCount - 1, CurrentlySelectedRow, dgv.RowCount - 1)).Cells(SelectedCell)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from a fresh tblUsers_ copy, leaving out the user named "Admin" and adding
    ''' each user's linked teacher name. It marks users without a matching teacher in red and
    ''' restores the previous selection.
    ''' </summary>
    Private Sub LoadUsers()

        ' The position is captured before rebinding, because setting a new DataSource resets
        ' CurrentRow.
        Dim CurrentlySelectedRow As Integer = -1
        Dim SelectedCell As String = Nothing
        If Not IsNothing(Me.dgvUsers.CurrentRow) Then
            CurrentlySelectedRow = Me.dgvUsers.CurrentRow.Index
            SelectedCell = Me.dgvUsers.Columns(Me.dgvUsers.CurrentCell.ColumnIndex).Name
        End If

        CopytblUsersTable_()
        ' Load users
        Dim Query = From tblUsers In tblUsers_
                    Where tblUsers("UserName") <> "Admin"
                    Select tblUsers

        Dim dt As New DataTable
        dt.Columns.Add("UsersID", Type.GetType("System.Int32"))
        dt.Columns.Add("UserName", Type.GetType("System.String"))
        dt.Columns.Add("userFirstName", Type.GetType("System.String"))
        dt.Columns.Add("userLastName", Type.GetType("System.String"))
        dt.Columns.Add("userPMP", Type.GetType("System.String"))
        dt.Columns.Add("ConnectedTeacher", Type.GetType("System.String"))
        dt.Columns.Add("userSpecialty", Type.GetType("System.String"))
        dt.Columns.Add("userPassword", Type.GetType("System.String"))
        dt.Columns.Add("userPrivilages", Type.GetType("System.Int32"))
        dt.Columns.Add("userApproved", Type.GetType("System.Boolean"))
        dt.Columns.Add("xGUID", Type.GetType("System.String"))
        Dim dtRow As DataRow
        For Each u In Query
            dtRow = dt.NewRow
            dtRow("UsersID") = u("UsersID")
            dtRow("UserName") = u("UserName")
            dtRow("userFirstName") = u("userFirstName")
            dtRow("userLastName") = u("userLastName")
            dtRow("userPMP") = u("userPMP")

            ' One query runs per user to find the teacher whose PMP equals userPMP; no match
            ' leaves ConnectedTeacher empty.
            Dim SQLtblTeachers As String = "SELECT FullName FROM Teachers WHERE PMP='" & Replace(u("userPMP") & "", "'", "''") & "'"
            Dim dtRecord As DataTable = RunSqlAccessR(SQLtblTeachers, -10, 0)
            If dtRecord.Rows.Count = 0 Then
                dtRow("ConnectedTeacher") = ""
            Else
                dtRow("ConnectedTeacher") = dtRecord.Rows(0)("FullName")
            End If

            dtRow("userSpecialty") = u("userSpecialty")
            dtRow("userPassword") = u("userPassword")
            dtRow("userPrivilages") = u("userPrivilages")
            dtRow("userApproved") = u("userApproved")
            dtRow("xGUID") = u("xGUID")
            dt.Rows.Add(dtRow)
        Next

        ' Clearing the binding first makes the grid regenerate its columns from the new table.
        dgvUsers.DataSource = Nothing
        Me.dgvUsers.DataSource = dt
        ' The copy is made before any edit, so it holds the values as loaded, including stored
        ' passwords.
        Me.dgvUsers_DataSource = dt.Copy()
        Me.dgvUsers.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Regular)
        Me.dgvUsers.AutoResizeColumns()
        Me.dgvUsers.Columns("UsersID").ReadOnly = True
        Me.dgvUsers.Columns("xGUID").ReadOnly = True
        Me.dgvUsers.Columns("UserName").ReadOnly = True
        Me.dgvUsers.Columns("UserName").HeaderText = "Όνομα Χρήστη"
        Me.dgvUsers.Columns("userFirstName").HeaderText = "Όνομα"
        Me.dgvUsers.Columns("userLastName").HeaderText = "Επίθετο"
        Me.dgvUsers.Columns("userPMP").HeaderText = "ΠΜΠ"
        Me.dgvUsers.Columns("ConnectedTeacher").HeaderText = "Συνδεδεμενος Καθηγητής"
        Me.dgvUsers.Columns("userSpecialty").HeaderText = "Ειδικότητα"
        Me.dgvUsers.Columns("userPassword").HeaderText = "Κωδικός Πρόσβασης"
        Me.dgvUsers.Columns("userPrivilages").HeaderText = "Δικαιώματα Χρήστη (!)"
        Me.dgvUsers.Columns("userApproved").HeaderText = "Εγκρίθηκε"
        ' The tooltip lists the privilege codes 2 to 5 that are typed into this column.
        Me.dgvUsers.Columns("userPrivilages").ToolTipText = "2 - Διευθυντής" & vbNewLine & "3 - Βοηθός Διευθυντής Α" & vbNewLine & "4 - Βοηθός Διευθυντής Β" & vbNewLine & "5 - Καθηγητής"
        Me.dgvUsers.AutoResizeColumns()

        'SET READONLY ALL Columns AND ENABLE ONLY FEW
        Dim ReadOnlyCols As String() = New String() {"userPassword", "userPrivilages", "userApproved"}
        ' Every column not named in ReadOnlyCols becomes read-only, so password, privileges and
        ' approval are the only editable columns.
        For Each col As DataGridViewColumn In Me.dgvUsers.Columns
            If Not ReadOnlyCols.Contains(col.Name) Then
                col.ReadOnly = True
            End If
        Next

        ' Returns the users whose userPMP matches no non-empty teacher PMP; these rows are painted
        ' red below.
        Dim SQL_ As String = "SELECT [UsersID] FROM [tblUsers] WHERE userPMP not in (SELECT PMP FROM Teachers WHERE PMP<>'')"
        Dim dtRes As DataTable = RunSqlAccessR(SQL_, -10, 0)

        For Each row As DataGridViewRow In dgvUsers.Rows
            ' Each grid row is looked up by its UsersID in the result table; a hit means the user
            ' has no linked teacher.
            Dim FilterStr = "UsersID = " & row.Cells("UsersID").Value & ""
            Dim rowArray As DataRow() = dtRes.Select(FilterStr)

            If rowArray.Count > 0 Then
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.Red
                Next
            End If
        Next

        ' Runs after the columns and colors are set up, so the restored current cell lands on the
        ' final layout.
        SelectAppropriateRow(CurrentlySelectedRow, Me.dgvUsers, SelectedCell)
    End Sub

    ''' <summary>
    ''' Validates the school fields, asks for confirmation, upserts the Settings row, writes back
    ''' each modified user row and can rename the school remotely. It then refreshes Settings_,
    ''' reloads the form and clears the dirty marker. Any early exit leaves is_Dirty set.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        Me.Cursor = Cursors.WaitCursor

        If is_Dirty Then

            ' Empty text and hint text are treated the same, because the hint is real text in the
            ' box.
            If txtSchoolName.Text = "" Or txtSchoolYear.Text = "" Or txtSchoolName.Text = SchoolNameText Or txtSchoolYear.Text = SchoolYearText Then
                MsgBox("Τα πεδία όνομα σχολείου και σχολική χρονιά είναι υποχρεωτικά. Παρακαλώ συμπληρώστε.", vbCritical + vbOKOnly, "Λείπουν Δεδομένα")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            Dim validSchoolYear As Boolean = False
            ' Spaces are removed before splitting. "1234 - 1235" gives two 4-digit parts where the
            ' first is one less than the second, so it is valid; "1234-1236" and "123-124" fail.
            Dim InputSplit() As String = Split(Replace(txtSchoolYear.Text, " ", ""), "-")
            If InputSplit.Length = 2 Then
                If InputSplit(0).Length = 4 And InputSplit(1).Length = 4 AndAlso IsNumeric(InputSplit(0)) AndAlso IsNumeric(InputSplit(1)) AndAlso CDbl(InputSplit(0)) = CDbl(InputSplit(1)) - 1 Then validSchoolYear = True
            End If
            If validSchoolYear = False Then
                MsgBox("Η ""Σχολική Χρονιά"" πρέπει να είναι στη μορφή ΕΕΕΕ-ΕΕΕΕ με τον πρώτο αριθμό να είναι κατά ένα μικρότερος από το δεύτερο." & vbNewLine & "Παρακαλώ διορθώστε τη Σχολική Χρονιά και ξαναδοκιμάστε.", MsgBoxStyle.Information, "Λάθος Σχολική Χρονιά")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            Dim SQLString As String
            Dim dt As DataTable

            ' Cancelling exits with the edits and the dirty flag kept, so the user can save later.
            If MsgBox("Θέλετε να αποθηκευτούν οι αλλαγές;", vbOKCancel, "Αποθήκευση") = vbOK Then

                'Save settings : At this point there is only one school year and name, settings table has only ONE line of data
                SQLString = "SELECT * FROM Settings"
                ' The settings table is assumed to hold at most one row: with none the values are
                ' inserted, otherwise row 0 is updated by its SettingID.
                dt = RunSqlAccessR(SQLString, -10, 0)
                Dim SchoolNameSearchOnline As String = ""
                If dt.Rows.Count = 0 Then
                    'Insert Rec in tblSettings
                    SQLString = "INSERT INTO Settings ( SchoolYear, SchoolName, SchoolDistrict ) SELECT '" & Replace(Me.txtSchoolYear.Text, "'", "''") & "', '" & Replace(Me.txtSchoolName.Text, "'", "''") & "', '" & Replace(Me.cbDistrict.Text, "'", "''") & "';"
                    ' The new name is recorded here, so the later rename check sees no difference
                    ' and skips the remote update on a first insert.
                    SchoolNameSearchOnline = txtSchoolName.Text
                Else
                    'Update Rec in tblSettings
                    SQLString = "UPDATE Settings SET SchoolYear = '" _
                        & Replace(Me.txtSchoolYear.Text, "'", "''") & "', SchoolName = '" _
                        & Replace(Me.txtSchoolName.Text, "'", "''") _
                        & "', SchoolDistrict = '" _
                        & Replace(Me.cbDistrict.Text, "'", "''") _
                        & "' WHERE SettingID=" & dt(0)("SettingID") & ";"
                    ' The old name is kept so the remote update can find the school's row by its
                    ' previous name.
                    SchoolNameSearchOnline = If(Not IsDBNull(dt.Rows(0)("SchoolName")), dt.Rows(0)("SchoolName"), "")
                End If
                RunSqlAccessR(SQLString, -10, 0)


                SQLString = "SELECT * FROM tblUsers;"
                dt = RunSqlAccessR(SQLString, -10, 0)
                ' The primary key lets Merge match grid rows to database rows by UsersID instead
                ' of appending them.
                dt.PrimaryKey = New DataColumn() {dt.Columns("UsersID")}
                Dim DataRows As DataRow() = Nothing
                dt.Merge(Me.dgvUsers.DataSource)
                ' Only rows in the ModifiedCurrent state with a positive UsersID are processed, in
                ' descending userLastName order.
                DataRows = dt.Select("UsersID>0", "userLastName DESC", DataViewRowState.ModifiedCurrent)

                For Each DataRow_ As DataRow In DataRows
                    Dim found_Empty As Boolean = False

                    'CHECK IF ANY FIELD EXCEPT userPrivilages CONTAINS NULL VALUES
                    For Each c As DataColumn In DataRow_.Table.Columns
                        ' Every column except userPrivilages must be non-null, including xGUID and
                        ' any extra column the merge brought in.
                        If c.ColumnName <> "userPrivilages" AndAlso IsDBNull(DataRow_(c)) Then
                            found_Empty = True
                            Exit For
                        End If
                    Next
                    'CHECK FOR EMPTY TEXT
                    If Not found_Empty Then
                        If (DataRow_("UserName") = "" Or DataRow_("userFirstName") = "" Or DataRow_("userLastName") = "" Or DataRow_("userPMP") = "" Or DataRow_("userPassword") = "") Then
                            found_Empty = True
                        End If
                    End If
                    'CHECK FIELD userPrivilages AND userApproved: It is OK EXCEPT 'userPrivilages IS NULL AND userApproved=TRUE'
                    If (IsDBNull(DataRow_("userPrivilages")) And (DataRow_("userApproved") = True)) Then
                        found_Empty = True
                    End If

                    ' The first invalid row aborts the whole save, but rows already processed in
                    ' this loop have been written.
                    If found_Empty Then
                        MsgBox("Υπάρχουν υποχρεωτικά πεδία κενά. Παρακαλώ συμπληρώστε όλα τα πεδία.", vbOKOnly Or vbInformation, "Λείπουν δεδομένα")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If

                    ' The password is encrypted with itself as the key.
                    Dim Enc_password As String = Encrypt(DataRow_("userPassword"), DataRow_("userPassword"))

                    Dim ThisRecID As String = "UserID=" & DataRow_("UsersID")
                    Dim OrgDSrec As DataRow() = Me.dgvUsers_DataSource.Select("UsersID=" & DataRow_("UsersID"))
                    ' An unchanged password already holds the stored encrypted value, so it is
                    ' written back as-is instead of being encrypted again.
                    If OrgDSrec(0)("userPassword") = DataRow_("userPassword") Then Enc_password = DataRow_("userPassword")
                    ' Only approved users get their privilege column written; for others the
                    ' stored privilege is left untouched.
                    If DataRow_("userApproved") = True Then
                        SQLString = "UPDATE tblUsers SET UserName = '" _
                            & Replace(DataRow_("UserName"), "'", "''") & "', userFirstName = '" _
                            & Replace(DataRow_("userFirstName"), "'", "''") & "', userLastName = '" _
                            & Replace(DataRow_("userLastName"), "'", "''") & "', userPMP = '" _
                            & Replace(DataRow_("userPMP"), "'", "''") & "', userPassword = '" _
                            & Replace(Enc_password, "'", "''") & "', userPrivilages = " _
                            & DataRow_("userPrivilages") & ", userApproved = " _
                            & If(CBool(DataRow_("userApproved")), 1, 0) & ", xGUID = '" _
                            & Replace(DataRow_("xGUID"), "'", "''") _
                            & "' WHERE UsersID=" & DataRow_("UsersID") & ";"
                    Else 'dont't update priviliges 
                        SQLString = "UPDATE tblUsers SET UserName = '" _
                            & Replace(DataRow_("UserName"), "'", "''") & "', userFirstName = '" _
                            & Replace(DataRow_("userFirstName"), "'", "''") & "', userLastName = '" _
                            & Replace(DataRow_("userLastName"), "'", "''") & "', userPMP = '" _
                            & Replace(DataRow_("userPMP"), "'", "''") & "', userPassword = '" _
                            & Replace(Enc_password, "'", "''") _
                            & "', userApproved = " _
                            & If(CBool(DataRow_("userApproved")), 1, 0) & ", xGUID = '" _
                            & Replace(DataRow_("xGUID"), "'", "''") _
                            & "' WHERE UsersID=" & DataRow_("UsersID") & ";"
                    End If
                    RunSqlAccessR(SQLString, -10, 0)
                    ' Removes preference rows whose user no longer exists; it runs once per saved
                    ' row.
                    SQLString = "DELETE FROM tblUserPreferences WHERE UserID NOT IN (SELECT UsersID FROM tblUsers)"
                    RunSqlAccessR(SQLString, -10, 0)
                Next

                SQLString = "SELECT SchoolName FROM Settings"
                dt = RunSqlAccessR(SQLString, -10, 0)


                ' The remote rename runs only when a settings row exists, the name changed and an
                ' old name was known, which rules out the first-insert case.
                If dt.Rows.Count > 0 And txtSchoolName.Text <> SchoolNameSearchOnline And SchoolNameSearchOnline <> "" Then 'update name everywhere
                    'DataSourceChanger
                    Dim DS As String = DS_Public
                    ' When this machine's public IP equals IP_Public, the local data source is
                    ' used instead of the public one.
                    Dim PublicIP As String = GetPublicIP()
                    If PublicIP = IP_Public Then
                        DS = DS_Local
                    End If
                    Dim Sq_ As String = Decrypt(My.Settings.RemoteDataSource, "ENCRYPTION_KEY_PLACEHOLDER")
                    ' When the decrypted remote source contains a comma, the text before the first
                    ' comma replaces PublicIP in the WHERE clause; for example, "host,1433"
                    ' becomes "host".
                    If Sq_ <> "" AndAlso InStr(Sq_, ",") > 0 Then
                        PublicIP = Strings.Left(Sq_, InStr(Sq_, ",") - 1)
                    End If

                    Dim IC As String = IC_Public_A
                    Dim UID As String = UID_Public
                    Dim PSW As String = PSW_Public

                    SQLString = "UPDATE tblSchoolSettings SET SchoolName = '" & Replace(txtSchoolName.Text, "'", "''") & "' WHERE SchoolPublicIP ='" & Replace(PublicIP, "'", "''") & "' AND SchoolName ='" & Replace(SchoolNameSearchOnline, "'", "''") & "'"
                    dt = RunSqlOnRemoteServer(SQLString, DS, IC, UID, PSW, 0)
                    ' Keeps the main form's header in step with the new name without reloading it.
                    frmMain.lblSchoolName.Text = txtSchoolName.Text
                End If

                ' Refreshes the Settings_ cache before LoadFormData reads it, otherwise the reload
                ' would show stale values.
                CopyTableSettings_()

                'Save settings

                MsgBox("Οι αλλαγές αποθηκεύτηκαν με επιτυχία.", vbOKOnly Or vbInformation, "Αποθήκευση")

                LoadFormData() ' reload Form

                Me.is_Dirty = False
                ' Removes the "(*)" marker that SetIsDirty appended, cutting the caption at its
                ' first occurrence.
                If Strings.Right(Me.Text, 3) = "(*)" Then Me.Text = Strings.Left(Me.Text, InStr(Me.Text, "(*)") - 1)
            Else
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            Me.Cursor = Cursors.Default
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub txtSchoolYear_Click(sender As Object, e As EventArgs) Handles txtSchoolYear.Click
        'Automatic select all text in control
        If Not String.IsNullOrEmpty(txtSchoolYear.Text) Then
            ' Selecting all the text lets a click followed by typing replace the year, or the hint
            ' text, in one step.
            txtSchoolYear.SelectionStart = 0
            txtSchoolYear.SelectionLength = txtSchoolYear.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Every text change recolors the box black, replacing the gray hint color, and runs ReSync,
    ''' which makes two database updates per keystroke.
    ''' </summary>
    Private Sub txtSchoolYear_TextChanged(sender As Object, e As EventArgs) Handles txtSchoolYear.TextChanged
        txtSchoolYear.ForeColor = Color.Black
        ReSync()
    End Sub

    Private Sub txtTeacherName_Click(sender As Object, e As EventArgs)
        'Automatic select all text in control
        If Not String.IsNullOrEmpty("txtTeacherName.Text") Then
        End If
    End Sub

    Private Sub txtTeacherName_TextChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub txtSchoolName_Click(sender As Object, e As EventArgs) Handles txtSchoolName.Click
        'Automatic select all text in control
        If Not String.IsNullOrEmpty(txtSchoolName.Text) Then
            ' Same select-all behaviour as the school year box, so the hint text is overwritten on
            ' the first keystroke.
            txtSchoolName.SelectionStart = 0
            txtSchoolName.SelectionLength = txtSchoolName.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Turns hint-gray text black and runs ReSync on each change, just like the school year box.
    ''' </summary>
    Private Sub txtSchoolName_TextChanged(sender As Object, e As EventArgs) Handles txtSchoolName.TextChanged
        txtSchoolName.ForeColor = Color.Black
        ReSync()
    End Sub

    Private Sub frmSettings_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    End Sub

    ''' <summary>
    ''' Walks the control tree recursively and wires text boxes, grids and combo boxes to
    ''' SetIsDirty. Controls nested in panels or tabs are reached through the recursive call.
    ''' </summary>
    Private Sub AddDirtyEvent(ByVal ctrl As Control)
        For Each c As Control In ctrl.Controls

            If TypeOf c Is TextBox Then
                Dim txtb As TextBox = DirectCast(c, TextBox)
                AddHandler txtb.TextChanged, AddressOf SetIsDirty
            End If

            If TypeOf c Is DataGridView Then
                Dim dgvx As DataGridView = DirectCast(c, DataGridView)
                AddHandler dgvx.CellValueChanged, AddressOf SetIsDirty
            End If

            If TypeOf c Is ComboBox Then
                Dim cmb As ComboBox = DirectCast(c, ComboBox)
                AddHandler cmb.SelectedIndexChanged, AddressOf SetIsDirty
            End If
            If c.Controls.Count > 0 Then
                AddDirtyEvent(c)
            End If
        Next
    End Sub

    Private Sub SetIsDirty(ByVal sender As Object, ByVal e As EventArgs)
        Me.is_Dirty = True
        ' The marker is appended only once, however many edits follow.
        If Strings.Right(Me.Text, 3) <> "(*)" Then Me.Text = Me.Text & "(*)"
    End Sub

    ''' <summary>
    ''' After confirmation, the user's PMP is cleared from Teachers in the database and in the
    ''' Teachers_ cache. The user row is then deleted from tblUsers, from the grid and from the
    ''' tblUsers_ cache.
    ''' </summary>
    Private Sub cmdDeleteUser_Click(sender As Object, e As EventArgs) Handles cmdDeleteUser.Click
        If Not IsNothing(Me.dgvUsers.CurrentRow) Then

            Dim SQL_ As String

            Dim FullName As String = Me.dgvUsers.CurrentRow.Cells("userPMP").Value & " " & Me.dgvUsers.CurrentRow.Cells("userLastName").Value & " " & Me.dgvUsers.CurrentRow.Cells("userFirstName").Value
            If MsgBox("Είστε σίγουροι ότι θέλετε να διαγράψετε τον χρήστη:" & vbNewLine & vbNewLine & "          " & FullName & vbNewLine & vbNewLine & "Αν επιλέξετε Ναι, δεν θα μπορείτε να αναιρέσετε την επιλογή σας.", vbYesNo, "Διαγραφή") = vbYes Then
                ' A user with an empty PMP is not linked to any teacher, so the teacher update is
                ' skipped.
                If Me.dgvUsers.CurrentRow.Cells("userPMP").Value <> "" Then
                    SQL_ = "UPDATE Teachers SET PMP = '' WHERE PMP = '" & Replace(Me.dgvUsers.CurrentRow.Cells("userPMP").Value & "", "'", "''") & "';"
                    RunSqlAccessR(SQL_, -10, 0)
                End If

                Dim FilterStr As String = "PMP = '" & Me.dgvUsers.CurrentRow.Cells("userPMP").Value & "'"
                If Not IsNothing(Teachers_) Then
                    Dim rowArray As DataRow() = Teachers_.Select(FilterStr)
                    For Each drT As DataRow In rowArray
                        drT("PMP") = ""
                    Next
                End If

                SQL_ = "DELETE FROM tblUsers WHERE UsersID=" & Me.dgvUsers.CurrentRow.Cells("UsersID").Value & ";"

                RunSqlAccessR(SQL_, -10, 0)
                ' The ID is read before RemoveAt, because CurrentRow points to a different row
                ' after the removal.
                Dim DeletedUserID As Object = Me.dgvUsers.CurrentRow.Cells("UsersID").Value
                Me.dgvUsers.Rows.RemoveAt(Me.dgvUsers.CurrentRow.Index)

                FilterStr = "UsersID = " & DeletedUserID & ""
                ' Removing the row from the cache keeps a later LoadUsers from showing the deleted
                ' user again.
                If Not IsNothing(tblUsers_) Then
                    Dim rowArray As DataRow() = tblUsers_.Select(FilterStr)
                    For Each dr As DataRow In rowArray
                        tblUsers_.Rows.Remove(dr)
                    Next
                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' Opens the database picker modally and then reads its is_Dirty flag. On a change it starts
    ''' the program again from appPath and ends this process with End; otherwise it only reports
    ''' that nothing changed.
    ''' </summary>
    Private Sub llblDatabasePath_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblDatabasePath.LinkClicked
        frmSelectDatabase.ShowDialog()

        Dim dbChanged As Boolean = frmSelectDatabase.is_Dirty
        If dbChanged Then
            Dim mb As MessageBoxOptions = MessageBoxOptions.ServiceNotification
            Dim ret As DialogResult = MessageBox.Show("Η εφαρμογή θα επανεκκινήσει για να εφαρμοστούν οι αλλαγές.", "Επανεκκίνηση", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, mb, False)

            Dim appPath As String = "Melvirel.exe"
            Process.Start(appPath)
            End
        Else
            Dim mb As MessageBoxOptions = MessageBoxOptions.ServiceNotification
            Dim ret As DialogResult = MessageBox.Show("Δεν έχουν γίνει αλλαγές στη βάση δεδομένων.", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, mb, False)
        End If
    End Sub


    ''' <summary>
    ''' Only the displayed value is masked with one asterisk per character; the bound value keeps
    ''' the real text, which the save compares and encrypts.
    ''' </summary>
    Private Sub dgvUsers_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvUsers.CellFormatting
        If Not e.ColumnIndex = -1 Then
            If dgvUsers.Columns(e.ColumnIndex).Name = "userPassword" Then
                If Not e.Value Is Nothing Then
                    e.Value = New String("*"c, e.Value.ToString.Length)
                End If
            End If
        End If
    End Sub

    Private Sub cmdRefresh_Click(sender As Object, e As EventArgs) Handles cmdRefresh.Click
        Me.Cursor = Cursors.WaitCursor
        CopytblUsersTable_()
        ' LoadUsers also calls CopytblUsersTable_, so the cache is copied twice on a refresh.
        LoadUsers()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Queries the stored procedure again on each hover and shows the teacher and the room, each
    ''' with its count. These are the values LoadFormData compares against 25 and 10.
    ''' </summary>
    Private Sub lblOwnerOrLocation_MouseHover(sender As Object, e As EventArgs) Handles lblOwnerOrLocation.MouseHover

        'APO: FrmMainOffline_Load
        'Show Computer Location
        Dim hwid As String = FrmLogin.GetUniqueHardwareID
        Dim SQL_ As String = "EXEC SelectComputerUsers N'" & Replace(hwid, "'", "''") & "'"
        Dim dt_Location As DataTable = RunSqlAccessR(SQL_, -10, 0)

        Dim CurRoom As String = ""
        Dim CurRoomCount As Integer = 0
        Dim CurTeacher As String = ""
        Dim CurTeacherCount As Integer = 0
        If dt_Location.Rows.Count > 0 Then
            CurRoom = dt_Location.Rows(0)("CurrentRoom")
            CurRoomCount = dt_Location.Rows(0)("CurrentRoomCount")
            CurTeacher = dt_Location.Rows(0)("CurrentTeacher")
            CurTeacherCount = dt_Location.Rows(0)("CurrentTeacherCount")
        End If

        Dim ToolTip_Msg As String = CurTeacher & " - " & CurTeacherCount & vbNewLine
        ToolTip_Msg = ToolTip_Msg & CurRoom & " - " & CurRoomCount

        lblOwnerToolTip.SetToolTip(lblOwnerOrLocation, ToolTip_Msg)

    End Sub

    ''' <summary>
    ''' After the period-times dialog closes, DecideOrario's first row supplies the school type; it
    ''' must return at least one row. The same code-to-name mapping as LoadFormData is applied.
    ''' </summary>
    Private Sub llblSchoolType_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblSchoolType.LinkClicked
        frmPeriodTimes.ShowDialog()
        ' The dialog is a default instance, so it is disposed to make the next ShowDialog start
        ' fresh.
        frmPeriodTimes.Dispose()

        Dim SQL_ As String = "EXEC DecideOrario"
        Dim dt As DataTable = RunSqlAccessR(SQL_, -10, 0)

        Select Case dt.Rows(0)("SchoolType")
            Case 1
            Case 2
                llblSchoolType.Text = "Γυμνάσιο"
            Case 3
                llblSchoolType.Text = "Λύκειο"
            Case 4
                llblSchoolType.Text = "Τεχνική/Ξενοδοχειακή"
            Case Else
                llblSchoolType.Text = "Άγνωστος Τύπος"
        End Select
    End Sub

    ''' <summary>
    ''' Writes the server date (yyyy/MM/dd) and the value 0, both encrypted, into every Sync row,
    ''' then sets ConsiderCurrentYear to 0 in Settings. Both text boxes call it on every change.
    ''' </summary>
    Private Sub ReSync()
        Dim ThisSQL As String
        Dim dT As DateTime = GetDateTimeFromSQLServer()
        Dim ivalue As Integer = 0
        ThisSQL = "UPDATE Sync SET Field1 = '" & Encrypt(dT.ToString("yyyy/MM/dd"), "YOUR_ENCRYPTION_KEY") & "', Field2 = '" & Encrypt(CStr(ivalue), "YOUR_ENCRYPTION_KEY") & "';"
        Dim dt2 As DataTable = RunSqlAccessR(ThisSQL, -10, 0)

        'reset value of determineCurrentYear
        ThisSQL = "UPDATE Settings SET ConsiderCurrentYear=0"
        RunSqlAccessR(ThisSQL, -10, 0)
    End Sub


    ''' <summary>
    ''' Frees the teacher linked to the selected user by clearing that PMP in Teachers and in the
    ''' Teachers_ cache, but keeps the user. It then reloads the grid, so ConnectedTeacher empties
    ''' and the row turns red.
    ''' </summary>
    Private Sub cmdDisconnect_Click(sender As Object, e As EventArgs) Handles cmdDisconnect.Click
        If Not IsNothing(Me.dgvUsers.CurrentRow) Then

            Dim SQL_ As String

            Dim FullName As String = Me.dgvUsers.CurrentRow.Cells("userPMP").Value & " " & Me.dgvUsers.CurrentRow.Cells("userLastName").Value & " " & Me.dgvUsers.CurrentRow.Cells("userFirstName").Value
            If MsgBox("Είστε σίγουροι ότι θέλετε να αποσυνδέσετε τον χρήστη:" & vbNewLine & vbNewLine & "          " & FullName & "από τον καθηγητή: " & Me.dgvUsers.CurrentRow.Cells("ConnectedTeacher").Value & vbNewLine & vbNewLine & "Αν επιλέξετε Ναι, ελευθερώνεται το όνομα του καθηγητή για να συνδεθεί άλλος χρήστης μαζί του (π.χ. στην περίπτωση αντικαταστάτη).", vbYesNo, "Αποσύνδεση") = vbYes Then
                If Me.dgvUsers.CurrentRow.Cells("userPMP").Value <> "" Then
                    SQL_ = "UPDATE Teachers SET PMP = '' WHERE PMP = '" & Replace(Me.dgvUsers.CurrentRow.Cells("userPMP").Value & "", "'", "''") & "';"
                    RunSqlAccessR(SQL_, -10, 0)
                End If

                Dim FilterStr As String = "PMP = '" & Me.dgvUsers.CurrentRow.Cells("userPMP").Value & "'"

                ' The cache is loaded on demand here because Select below needs a table.
                If Teachers_ Is Nothing Then CopyTableTeachers_()

                Dim rowArray As DataRow() = Teachers_.Select(FilterStr)

                For Each dr As DataRow In rowArray
                    dr("PMP") = ""
                Next

                MsgBox("Η αποσύνδεση ολοκληρώθηκε με επιτυχία", vbInformation, "Αποσύνδεση")
                LoadUsers()
            Else
                MsgBox("Η αποσύνδεση ακυρώθηκε", vbInformation, "Αποσύνδεση")
            End If

        End If
    End Sub

    Private Sub pbSchoolLogo_Click(sender As Object, e As EventArgs) Handles pbSchoolLogo.Click
        AddLogo()
    End Sub


    ''' <summary>
    ''' Stores the bytes in SchoolLogo of every Settings row through a parameter, so binary data
    ''' needs no escaping. It returns an empty DataTable. Any exception shows the error and a
    ''' fatal-error message, then ends the application.
    ''' </summary>
    Public Function RunSqlAccessPicture(Photo As Byte()) As Object

        Me.Cursor = Cursors.WaitCursor

        Dim con As SqlConnection = Nothing
        Dim cmd As SqlCommand
        Dim Res As New DataTable

        Try

            ' The connection string is built from the DataSource, InitialCatalog, UserID and
            ' Password values.
            con = New System.Data.SqlClient.SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & InitialCatalog & ";User ID=" & UserID & ";Password=" & Password & ";")

            con.Open()

            cmd = New SqlCommand("UPDATE Settings SET SchoolLogo=@Photo", con)
            cmd.Parameters.AddWithValue("@Photo", Photo)
            cmd.ExecuteNonQuery()
            con.Close()

        Catch ex As Exception
            MsgBox(Err.Description, vbCritical, "Error: " & Err.Number)
            MsgBox("Παρουσιάστηκε κρίσιμο σφάλμα και η εφαρμογή θα τερματιστεί." & vbNewLine & "Ξεκινήστε ξανά την εφαρμογή. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με τον υπεύθυνο του προγράμματος.", vbCritical + vbOKOnly, "Κρίσιμο Σφάλμα")
            End
        Finally
            ' Closing in Finally covers the success path too, where Close has already run; calling
            ' Close a second time is harmless.
            If con IsNot Nothing Then
                con.Close()
            End If
        End Try

        Me.Cursor = Cursors.Default
        Return Res
    End Function

    Private Sub llblDeleteLogo_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblDeleteLogo.LinkClicked
        If MsgBox("Σίγουρα θέλετε να διαγράψετε το Λογότυπο;;", vbYesNo + vbInformation, "Διαγραφή Λογότυπου") = vbYes Then
            Me.Cursor = Cursors.WaitCursor
            ' Nulls the logo in every Settings row; LoadFormData then takes the null branch and
            ' shows no image.
            Dim qString As String = "UPDATE Settings SET SchoolLogo=Null"
            RunSqlAccessR(qString, -10, 0)
            pbSchoolLogo.BackgroundImage = Nothing
            Me.Cursor = Cursors.Default
            MsgBox("Το λογότυπο διαγράφηκε με επιτυχία.", vbInformation, "Διαγραφή Λογότυπου")
        Else
            MsgBox("Η διαγραφή ακυρώθηκε.", vbInformation, "Διαγραφή Λογότυπου")
        End If
    End Sub

    Private Sub llblAddLogo_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblAddLogo.LinkClicked
        AddLogo()
    End Sub

    ''' <summary>
    ''' Lets the user pick an image, shows a copy of it and stores the file's bytes, in the original
    ''' format, through RunSqlAccessPicture. Cancelling the dialog changes nothing.
    ''' </summary>
    Private Sub AddLogo()

        Me.Cursor = Cursors.WaitCursor

        Dim ofd As New OpenFileDialog()
        ofd.Filter = "Image files (*.jpg)|*.jpg|Image files (*.png)|*.png|All files (*.*)|*.*"
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True

        If ofd.ShowDialog() = DialogResult.OK Then
            Dim oldLogo As Image = pbSchoolLogo.BackgroundImage
            Using fileImage As Image = Image.FromFile(ofd.FileName)
                ' The image is copied into a new Bitmap, because an image from Image.FromFile
                ' locks the file until disposed, and the Using block disposes it.
                pbSchoolLogo.BackgroundImage = New Bitmap(fileImage)
                Dim ms As New IO.MemoryStream
                ' Saving with RawFormat keeps the stored bytes in the file's own format instead of
                ' converting them.
                fileImage.Save(ms, fileImage.RawFormat)
                Dim data_() As Byte = ms.ToArray()
                RunSqlAccessPicture(data_)
            End Using
            ' The previous logo is disposed only after the new image is in place, so the picture
            ' box never shows a disposed image.
            If oldLogo IsNot Nothing Then oldLogo.Dispose()
        End If
        Me.Cursor = Cursors.Default
    End Sub

End Class
