' Saves and reloads the punishment part of an offence record, one row per student in
' tblOffences_Students, either for the student picked in cbPun_Students or for every student at
' once. The combo's index 0 holds value 0 and stands for all students; any other entry holds a
' student ID in column 0. SaveTimoria decides whether a final save is needed and confirms it, then
' calls SavePunishment(False) and LoadPunishment. SavePunishment turns the checked list items into
' one ";"-joined text and writes it with UPDATE statements. LoadPunishment parses that text back
' into checks and combo values, then sets which controls are editable from ofPun_SavedTemp.
Partial Public Class Frmoffense
    Inherits System.Windows.Forms.Form

    Sub SaveTimoria()
        Dim res As Boolean
        Dim sqlStr As String, dt As DataTable

        ' Because UNION drops duplicate rows, the query returns two rows only when the total count
        ' differs from the count with ofPun_SavedTemp=0. That means some matched row holds a
        ' non-zero flag. For example, 3 rows with one flag set give counts 3 and 2, so there are
        ' two rows and res is True. If all three flags are 0, both counts are 3, giving one row
        ' and res False.
        If cbPun_Students.SelectedValue = 0 Then
            sqlStr = "SELECT COUNT(ofPun_SavedTemp) AS CountRecs" & " FROM tblOffences_Students" & " WHERE of_st_OffenceID = " & OffenceID & " UNION" & " SELECT COUNT(ofPun_SavedTemp) AS CountRecs" & " FROM tblOffences_Students " & " WHERE of_st_OffenceID=" & OffenceID & " AND ofPun_SavedTemp=0"
            dt = RunSqlAccessR(sqlStr, -10, 0)
            res = dt.Rows.Count > 1
        Else
            sqlStr = "SELECT COUNT(ofPun_SavedTemp) AS CountRecs" & " FROM tblOffences_Students" & " WHERE of_st_OffenceID = " & OffenceID & " And ofStudentID = " & cbPun_Students.SelectedValue & " UNION" & " SELECT COUNT(ofPun_SavedTemp) AS CountRecs" & " FROM tblOffences_Students " & " WHERE of_st_OffenceID=" & OffenceID & " AND ofPun_SavedTemp=0" & " AND ofStudentID= " & cbPun_Students.SelectedValue & ""
            dt = RunSqlAccessR(sqlStr, -10, 0)
            res = dt.Rows.Count > 1
        End If

        ' A final save goes ahead when there are unsaved edits, or when any row is still only
        ' temporarily saved, even if nothing was edited.
        If is_Dirty Or res Then
            Dim msg As MsgBoxResult = MsgBoxResult.Yes

            ' When auto is set, the confirmation is skipped and msg stays Yes, so the save runs
            ' without asking.
            If Not auto Then msg = MsgBox("Επιλέγοντας " & cmdSave.Text & " το ΠΜ υποβάλλεται και ΔΕΝ σας δίνεται ξανά η δυνατότητα επεξεργασίας του ΠΜ." & vbCrLf & "Θέλετε να προχωρήσετε με την " & cmdPun_Save.Text & ";", vbYesNo + vbInformation, cmdPun_Save.Text)
            If msg = MsgBoxResult.Yes Then
                If cbPun_Students.Items.Count > 1 And cbPun_Students.SelectedIndex <> 0 Then MsgBox("Υποβάλλετε ΠΜ μόνο για το μαθητή/τρια: " & cbPun_Students.Text & "." & vbCrLf & "Πρέπει να υποβάλετε ΠΜ για τον κάθε μαθητή που περιλαμβάνεται στην καταγγελία ξεχωριστά.", vbInformation, "Υποβολή καταγγελίας")

                SavePunishment(False)
                ' Reloading after the final save writes ofPun_SavedTemp = 0, so LoadPunishment
                ' then switches the panel to read-only.
                LoadPunishment()

                is_Dirty = False
                ' The title ends in "(*)" while there are unsaved changes; the marker is removed
                ' once the save is done.
                If Microsoft.VisualBasic.Right(Text, 3) = "(*)" Then Text = Microsoft.VisualBasic.Left(Text, Text.Length - 3)
            Else
                MsgBox("Η " & cmdPun_Save.Text & " δεν πραγματοποιήθηκε.", vbInformation, "Αποθήκευση")
            End If
        Else
            MsgBox("Δεν έχουν γίνει αλλαγές που να χρειάζονται αποθήκευση. Η αποθήκευση δεν πραγματοποιήθηκε.", vbInformation, "Αποθήκευση")
        End If
    End Sub

    ''' <summary>
    ''' Temp = True writes ofPun_SavedTemp = 1, which leaves the record editable. False writes 0 and
    ''' also sets ofViewedByBD = 1. Single quotes are doubled in every text value because all values
    ''' are placed straight into the SQL string.
    ''' </summary>
    Private Sub SavePunishment(Temp As Boolean)
        Cursor = Cursors.WaitCursor
        Dim sqlStr As String
        Dim comm As String = Replace(txtPun_Comments.Text, "'", "''")

        Dim PArr As String() = Nothing
        Dim Temp1 As Integer = If(Temp = True, 1, 0)
        Dim ContactParents As Integer = If(chkContactParents.Checked = True, 1, 0)

        Dim ContactMeans As String = ""
        Dim ContactDate As String = ""
        Dim ContactTime As String = ""
        ' Contact means, date and time are filled only when parents were contacted. Time is left
        ' empty when contact means index 2 is chosen.
        If ContactParents = 1 Then
            ContactMeans = Replace(cbPun_ContactMeans.Text, "'", "''")
            ContactDate = dtPun_ContactDate.Value.ToString("yyyy/MM/dd")
            If Not cbPun_ContactMeans.SelectedIndex = 2 Then ContactTime = dtPun_ContactTime.Value.ToString("HH:mm")
        End If

        Dim today As String = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd")
        Dim counter As Integer = 0
        ' PArr grows by one slot for each checked item. It stays Nothing if no item is checked.
        For Each i In chklbPunishment.CheckedItems
            ReDim Preserve PArr(counter)
            ' Item 0 is stored as count + unit + optional suspension text. The "(οι)"/"(ες)"
            ' placeholders are swapped for the singular form when the count is 1, otherwise for
            ' the plural form. For example, "2" with "μέρα(ες) αποβολή" gives "2 μέρες αποβολή".
            ' LoadPunishment parses exactly this token layout back.
            If i = chklbPunishment.Items(0) Then
                Dim str As String = cbPun_No.Text & " " & cbPun_PerDay.Text & If(cbPun_SusPar.SelectedIndex = 0, "", " " & cbPun_SusPar.Text)
                If cbPun_No.Text = 1 Then
                    If str.Contains("περίοδος(οι)") Then str = Replace(str, "περίοδος(οι)", "περίοδος")
                    If str.Contains("μέρα(ες)") Then str = Replace(str, "μέρα(ες)", "μέρα")
                Else
                    If str.Contains("περίοδος(οι)") Then str = Replace(str, "περίοδος(οι)", "περίοδοι")
                    If str.Contains("μέρα(ες)") Then str = Replace(str, "μέρα(ες)", "μέρες")
                End If
                PArr(counter) = str
            ElseIf i = chklbPunishment.Items(chklbPunishment.Items.Count - 1) Then
                If txtPun_Other.Text <> "" Then
                    PArr(counter) = txtPun_Other.Text
                Else
                    counter -= 1
                    ReDim Preserve PArr(counter)
                End If
            Else
                PArr(counter) = i
            End If
            counter += 1
        Next

        Dim andPunishment As String = Replace(Join(PArr, ";"), "'", "''")

        ' A single student is updated when a specific student is selected, or when the combo holds
        ' only one entry. Otherwise every entry except the value-0 "all" entry gets the same
        ' UPDATE.
        If cbPun_Students.SelectedIndex <> 0 Or cbPun_Students.Items.Count = 1 Then
            Dim stID As Integer = cbPun_Students.SelectedValue

            ' ofPun_Punished is always set to 1. When parents were not contacted,
            ' ofPun_ContactDate is written as NULL instead of a date string.
            sqlStr = "UPDATE tblOffences_Students" & " SET " & If(Temp1 = 0, "ofViewedByBD = 1,", "") & " ofPun_TeacherBD = '" & Replace(TeacherName, "'", "''") & "'," & " ofPun_Comments = '" & comm & "'," & " ofPun_Punishment = '" & andPunishment & "'," & " ofPun_SavedTemp = " & Temp1 & ", ofPun_Punished = " & 1 & If(ContactParents = 1, ", ofPun_ContactParents = " & ContactParents & ", ofPun_ContactMeans = '" & ContactMeans & "', ofPun_ContactDate = '" & ContactDate & "', ofPun_ContactTime = '" & ContactTime & "'", ", ofPun_ContactParents = " & ContactParents & ", ofPun_ContactMeans = '" & ContactMeans & "', ofPun_ContactDate = null, ofPun_ContactTime = '" & ContactTime & "'") &
", ofPunDate = '" & today & "'" & " WHERE of_st_OffenceID = " & OffenceID & " AND ofStudentID= " & stID & ";"
            RunSqlAccessR(sqlStr, -10, 0)
        Else
            For Each it In cbPun_Students.Items
                ' it(0) is the student ID column of the combo's row; 0 marks the "all students"
                ' entry, which has no database row.
                If it(0) <> 0 Then
                    Dim stID As Integer = it(0)

                    sqlStr = "UPDATE tblOffences_Students" & " SET " & If(Temp1 = 0, "ofViewedByBD = 1,", "") & " ofPun_TeacherBD = '" & Replace(TeacherName, "'", "''") & "'," & " ofPun_Comments = '" & comm & "'," & " ofPun_Punishment = '" & andPunishment & "'," & " ofPun_SavedTemp = " & Temp1 & ", ofPun_Punished = " & 1 & If(ContactParents = 1, ", ofPun_ContactParents = " & ContactParents & ", ofPun_ContactMeans = '" & ContactMeans & "', ofPun_ContactDate = '" & ContactDate & "', ofPun_ContactTime = '" & ContactTime & "'", ", ofPun_ContactParents = " & ContactParents & ", ofPun_ContactMeans = '" & ContactMeans & "', ofPun_ContactDate = null, ofPun_ContactTime = '" & ContactTime & "'") &
", ofPunDate = '" & today & "'" & " WHERE of_st_OffenceID = " & OffenceID & " AND ofStudentID= " & stID & ";"
                    RunSqlAccessR(sqlStr, -10, 0)
                End If
            Next
        End If

        If Not auto Then MsgBox("Οι αλλαγές αποθηκεύτηκαν με επιτυχία.", vbInformation, "Αποθήκευση")
        ' Both temporary and final saves clear the dirty flag and the "(*)" title marker.
        is_Dirty = False
        If Microsoft.VisualBasic.Right(Text, 3) = "(*)" Then Text = Microsoft.VisualBasic.Left(Text, Text.Length - 3)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Changing student reloads that student's punishment and drops any unsaved edits.
    ''' </summary>
    Private Sub CbPun_Students_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPun_Students.SelectedIndexChanged
        LoadPunishment()

        is_Dirty = False
        If Microsoft.VisualBasic.Right(Text, 3) = "(*)" Then Text = Microsoft.VisualBasic.Left(Text, Text.Length - 3)

        ' The grid's SelectionChanged handler is detached while the grid is moved to the chosen
        ' student, so it does not react to this change. It is then called once by hand after being
        ' reattached. Value 0 clears the grid selection instead.
        RemoveHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
        If cbPun_Students.SelectedValue = 0 Then
            dgvStudents.ClearSelection()
            dgvStudents.CurrentCell = Nothing
        Else
            For Each row As DataGridViewRow In dgvStudents.Rows
                If row.Cells("StudentID").Value = cbPun_Students.SelectedValue Then
                    ' CurrentCell is set only when it is not already on the matching row, which
                    ' avoids a needless selection change.
                    If IsNothing(dgvStudents.CurrentCell) OrElse Not dgvStudents.CurrentCell.RowIndex = row.Index Then dgvStudents.CurrentCell = row.Cells("ΑΜ")
                End If
            Next
        End If
        AddHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
        DgvStudents_SelectionChanged(Nothing, Nothing)
    End Sub

    Private Sub LoadPunishment()
        For i = 0 To chklbPunishment.Items.Count - 1
            chklbPunishment.SetItemCheckState(i, CheckState.Unchecked)
        Next
        txtPun_Other.Text = ""

        cbPun_No.Text = ""
        cbPun_PerDay.Text = ""
        cbPun_SusPar.Text = ""

        cbPun_No.Enabled = False
        cbPun_PerDay.Enabled = False
        cbPun_SusPar.Enabled = False

        ' The contact handlers are detached while the defaults are filled in, so
        ' DtPun_ContactAll_ValueChanged does not run during the reset.
        RemoveHandler cbPun_ContactMeans.TextChanged, AddressOf DtPun_ContactAll_ValueChanged
        RemoveHandler dtPun_ContactDate.ValueChanged, AddressOf DtPun_ContactAll_ValueChanged
        RemoveHandler dtPun_ContactTime.ValueChanged, AddressOf DtPun_ContactAll_ValueChanged

        cbPun_ContactMeans.Text = "Τρόπος Επικοινωνίας"
        dtPun_ContactDate.Value = GetDateTimeFromSQLServer()
        dtPun_ContactTime.Value = GetDateTimeFromSQLServer()

        AddHandler cbPun_ContactMeans.TextChanged, AddressOf DtPun_ContactAll_ValueChanged
        AddHandler dtPun_ContactDate.ValueChanged, AddressOf DtPun_ContactAll_ValueChanged
        AddHandler dtPun_ContactTime.ValueChanged, AddressOf DtPun_ContactAll_ValueChanged

        ' The student IDs are collected by selecting each combo index in turn, with the combo's
        ' own handler detached to avoid recursion, and the original index is restored afterwards.
        ' Index 0 is skipped unless it is the only entry. Math.Max(i - 1, 0) maps index 1 to slot
        ' 0, index 2 to slot 1, and a lone index 0 to slot 0.
        Dim oldIndex As Integer = cbPun_Students.SelectedIndex
        Dim arrStudSel As String() = Nothing
        Dim min_arr As Integer = 1
        If cbPun_Students.Items.Count = 1 Then min_arr = 0
        For i = min_arr To cbPun_Students.Items.Count - 1
            ReDim Preserve arrStudSel(Math.Max(i - 1, 0))
            RemoveHandler cbPun_Students.SelectedIndexChanged, AddressOf CbPun_Students_SelectedIndexChanged
            cbPun_Students.SelectedIndex = i
            AddHandler cbPun_Students.SelectedIndexChanged, AddressOf CbPun_Students_SelectedIndexChanged
            arrStudSel(Math.Max(i - 1, 0)) = cbPun_Students.SelectedValue
        Next
        RemoveHandler cbPun_Students.SelectedIndexChanged, AddressOf CbPun_Students_SelectedIndexChanged
        cbPun_Students.SelectedIndex = oldIndex
        AddHandler cbPun_Students.SelectedIndexChanged, AddressOf CbPun_Students_SelectedIndexChanged

        Dim sqlStr As String = "SELECT DISTINCT " & " ofPun_TeacherBD," & " ofPun_Comments," & " ofPun_Punishment," & " ofPun_SavedTemp," & " ofPun_Punished," & " ofPun_ContactParents," & " ofPun_ContactMeans," & " ofPun_ContactDate," & " ofPun_ContactTime" & " FROM tblOffences_Students" & " WHERE of_st_OffenceID=" & OffenceID & " AND ofStudentID IN (" & Join(arrStudSel, ",") & ");"
        Dim dt As DataTable = RunSqlAccessR(sqlStr, -10, 0)

        ' More than one DISTINCT row means the students' punishments differ, so no shared values
        ' can be shown. In that case, if "all" is selected, the first real student is selected
        ' instead, and that one student's row is reloaded.
        If dt.Rows.Count > 1 Then
            If cbPun_Students.SelectedIndex = 0 Then
                RemoveHandler cbPun_Students.SelectedIndexChanged, AddressOf CbPun_Students_SelectedIndexChanged
                cbPun_Students.SelectedIndex = 1
                AddHandler cbPun_Students.SelectedIndexChanged, AddressOf CbPun_Students_SelectedIndexChanged
            End If

            Dim stID As Integer = cbPun_Students.SelectedValue

            sqlStr = "SELECT DISTINCT " & " ofPun_TeacherBD," & " ofPun_Comments," & " ofPun_Punishment," & " ofPun_SavedTemp," & " ofPun_Punished," & " ofPun_ContactParents," & " ofPun_ContactMeans," & " ofPun_ContactDate," & " ofPun_ContactTime" & " FROM tblOffences_Students" & " WHERE of_st_OffenceID=" & OffenceID & " AND ofStudentID = " & stID & ";"
            dt = RunSqlAccessR(sqlStr, -10, 0)
        End If

        Dim viewOff As New frmViewEditOffences(-1)
        ' Editing can be unlocked by the teacher stored in ofPun_TeacherBD or by a user whose
        ' privilege level is 3 or lower. Anyone else sees who imposed the punishment.
        If (dt.Rows(0)("ofPun_TeacherBD") = TeacherName) Or UserPrivilages() <= 3 Then
            cmdPun_EnableEditing.Visible = True
            lblPun_TeacherBD.Visible = False
        Else
            cmdPun_EnableEditing.Visible = False
            lblPun_TeacherBD.Visible = True
            lblPun_TeacherBD.Text = "Το ΠΜ επιβλήθηκε από: " & dt.Rows(0)("ofPun_TeacherBD")
        End If

        cmdPun_PunishmentHistory.Visible = False
        ' The history button is shown only for a specific student. It requires the stored teacher,
        ' privilege 3 or lower, or an approved extra duty of type 2, 3 or 5 for this teacher on
        ' the student's class.
        If cbPun_Students.SelectedValue <> 0 Then
            Dim stID As Integer = cbPun_Students.SelectedValue
            sqlStr = "SELECT" & " tblExtraDuties.dtTeacherName" & " FROM [tblOffences_Students]" & " Join Students on ofStudentID=StudentID" & " Join tblExtraDuties on Class=dtClass" & " Join tblOffences ON OffenceID=of_st_OffenceID" & " WHERE dtApproved = 1" & " AND ofStudentID=" & stID & " and (dtType=3 or dtType=5 or dtType=2)" & " and dtTeacherName='" & Replace(TeacherName, "'", "''") & "'" & " AND OffenceID=" & OffenceID & ";"
            Dim dtD As DataTable = RunSqlAccessR(sqlStr, -10, 0)
            If (dt.Rows(0)("ofPun_TeacherBD") = TeacherName) Or (UserPrivilages() <= 3) Or (dtD.Rows.Count > 0) Then cmdPun_PunishmentHistory.Visible = True
        End If

        Dim comm As String = CStr(dt.Rows(0)("ofPun_Comments"))
        If Not auto Then txtPun_Comments.Text = comm

        ' The stored punishment is split on ";", the same separator SavePunishment joins with.
        Dim pArr As String() = Split(dt.Rows(0)("ofPun_Punishment"), ";")
        Dim ConPar As Boolean = dt.Rows(0)("ofPun_ContactParents")

        chkContactParents.Checked = ConPar
        If chkContactParents.Checked Then
            Dim cm As String = dt.Rows(0)("ofPun_ContactMeans")
            cbPun_ContactMeans.Text = cm

            Dim cd As String = dt.Rows(0)("ofPun_ContactDate")
            dtPun_ContactDate.Value = cd

            Dim ct As String = dt.Rows(0)("ofPun_ContactTime")
            ' The time picker gets the stored date and stored time joined with a space.
            dtPun_ContactTime.Value = cd & " " & ct
        End If

        For Each i In pArr
            ' A part that equals a list item exactly checks that item. Otherwise it is tested
            ' against the suspension layout: a number, a period/day word, "αποβολή", and
            ' optionally "με αναστολή" as two more tokens.
            If chklbPunishment.Items.Contains(i) Then
                chklbPunishment.SetItemCheckState(chklbPunishment.Items.IndexOf(i), CheckState.Checked)
            Else
                Dim found As Boolean = False

                Dim s1 As String() = Split(i, " ")
                If s1.Count >= 3 AndAlso IsNumeric(s1(0)) Then
                    If s1(2) = "αποβολή" Then
                        If s1(1) = "περίοδος" Or s1(1) = "περίοδοι" Or s1(1) = "μέρες" Or s1(1) = "μέρα" Then
                            If s1.Count = 5 Then
                                If s1(3) = "με" And s1(4) = "αναστολή" Then
                                    found = True
                                End If
                            Else
                                found = True
                            End If
                        End If
                    End If
                End If

                If found Then
                    chklbPunishment.SetItemCheckState(chklbPunishment.Items.IndexOf("Αποβολή"), CheckState.Checked)
                    ' The unit word is turned back into its "(οι)"/"(ες)" placeholder form so it
                    ' matches the combo text. The count is added to cbPun_No's items when no entry
                    ' starts with it. Without the optional two tokens, the "χωρίς αναστολή" option
                    ' is shown.
                    cbPun_No.Text = 1
                    If s1(1) = "περίοδος" Or s1(1) = "περίοδοι" Then s1(1) = "περίοδος(οι)"
                    If s1(1) = "μέρα" Or s1(1) = "μέρες" Then s1(1) = "μέρα(ες)"
                    cbPun_PerDay.Text = s1(1) & " " & s1(2)
                    If s1.Count = 5 Then
                        cbPun_SusPar.Text = s1(3) & " " & s1(4)
                    Else
                        cbPun_SusPar.Text = "χωρίς αναστολή"
                    End If
                    If cbPun_No.FindString(Val(s1(0))) = -1 Then cbPun_No.Items.Add(s1(0))
                    cbPun_No.Text = s1(0)
                Else
                    ' Any other non-empty part checks "Άλλο" and goes into txtPun_Other, so with
                    ' several such parts only the last one remains. An empty part, as stored when
                    ' nothing was checked, unchecks "Άλλο".
                    If Not i = "" Then
                        chklbPunishment.SetItemCheckState(chklbPunishment.Items.IndexOf("Άλλο"), CheckState.Checked)
                        txtPun_Other.Text = i
                    Else
                        chklbPunishment.SetItemCheckState(chklbPunishment.Items.IndexOf("Άλλο"), CheckState.Unchecked)
                        txtPun_Other.Text = ""
                    End If
                End If
            End If
        Next

        If cbPun_Students.SelectedValue = 0 Then
            sqlStr = "SELECT ofPun_SavedTemp" & " FROM tblOffences_Students" & " WHERE of_st_OffenceID = " & OffenceID & ";"
        Else
            sqlStr = "SELECT ofPun_SavedTemp" & " FROM tblOffences_Students" & " WHERE of_st_OffenceID = " & OffenceID & " AND ofStudentID = " & cbPun_Students.SelectedValue & ";"
        End If

        dt = RunSqlAccessR(sqlStr, -10, 0)

        ' Only the first returned row's ofPun_SavedTemp decides the mode. A set flag makes the
        ' panel editable, with the three suspension combos enabled only when "Αποβολή" is checked.
        ' Otherwise the panel is read-only, but cbPun_Students stays enabled so another student
        ' can still be chosen.
        If dt.Rows(0)("ofPun_SavedTemp") Then
            SetReadOnly(pnlPunishment, False)
            cbPun_No.Enabled = chklbPunishment.GetItemChecked(chklbPunishment.Items.IndexOf("Αποβολή"))
            cbPun_PerDay.Enabled = chklbPunishment.GetItemChecked(chklbPunishment.Items.IndexOf("Αποβολή"))
            cbPun_SusPar.Enabled = chklbPunishment.GetItemChecked(chklbPunishment.Items.IndexOf("Αποβολή"))
            cmdPun_Save.Enabled = True
            cmdPun_TempSave.Enabled = True
            cmdPun_EnableEditing.Visible = False
        Else
            cmdPun_Save.Enabled = False
            cmdPun_TempSave.Enabled = False
            SetReadOnly(pnlPunishment, True)
            cbPun_Students.Enabled = True
        End If

        ' The offence-assign link is usable only while saving is not possible.
        llblOffence_Assign.Enabled = Not cmdPun_Save.Enabled
    End Sub

    Private Sub CmdPun_EnableEditing_Click(sender As Object, e As EventArgs) Handles cmdPun_EnableEditing.Click
        EnableEditing(sender)
    End Sub
End Class
