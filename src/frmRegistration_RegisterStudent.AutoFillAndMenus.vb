' Fills empty registration fields from data already entered when they get focus, keeps four pairs
' of yes/no checkboxes mutually exclusive, and routes menu commands to the print, load and delete
' routines. Each autofill runs only while its target is empty, so anything the user has typed is
' never overwritten. The native-language grid can be seeded from the database, and the two
' parents' communication-language boxes then copy its first row. The checkbox handlers detach
' themselves while updating the partner box, then reattach. The delete routine removes rows whose
' AM is 0 from three tables after confirmation.
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

#Region "Print_A"
#End Region

    ''' <summary>
    ''' The Roman-letter name is offered as a GreekToRoman conversion of the matching Greek name
    ''' field. It appears only on first entry into an empty box, so the user can still correct it.
    ''' </summary>
    Private Sub TxtLastNameRoman_GotFocus(sender As Object, e As EventArgs) Handles txtLastNameRoman.GotFocus
        If txtLastNameRoman.Text = "" Then txtLastNameRoman.Text = GreekToRoman(txtLastName.Text)
    End Sub
    Private Sub TxtFirstNameRoman_GotFocus(sender As Object, e As EventArgs) Handles txtFirstNameRoman.GotFocus
        If txtFirstNameRoman.Text = "" Then txtFirstNameRoman.Text = GreekToRoman(txtFirstName.Text)
    End Sub
    ''' <summary>
    ''' The father's refugee fields copy the general txtRefFrom/txtRefID values only when those are
    ''' filled and cbFatherRefugee reads ΝΑΙ. Both conditions must hold, and the target must still
    ''' be empty.
    ''' </summary>
    Private Sub TxtFatherRefugee_From_GotFocus(sender As Object, e As EventArgs) Handles txtFatherRefugee_From.GotFocus
        If sender.Text = "" And txtRefFrom.Text <> "" And cbFatherRefugee.Text = "ΝΑΙ" Then sender.Text = txtRefFrom.Text
    End Sub
    Private Sub txtFatherRefugee_ID_GotFocus(sender As Object, e As EventArgs) Handles txtFatherRefugee_ID.GotFocus
        If sender.Text = "" And txtRefID.Text <> "" And cbFatherRefugee.Text = "ΝΑΙ" Then sender.Text = txtRefID.Text
    End Sub
    ''' <summary>
    ''' The mother's fields copy the same source only when cbFatherRefugee reads ΟΧΙ and
    ''' cbMotherRefugee reads ΝΑΙ. So if both combos read ΝΑΙ, only the father's fields are
    ''' autofilled this way.
    ''' </summary>
    Private Sub TxtMotherRefugee_From_GotFocus(sender As Object, e As EventArgs) Handles txtMotherRefugee_From.GotFocus
        If sender.Text = "" And txtRefFrom.Text <> "" And cbFatherRefugee.Text = "ΟΧΙ" And cbMotherRefugee.Text = "ΝΑΙ" Then sender.Text = txtRefFrom.Text
    End Sub
    Private Sub txtMotherRefugee_ID_GotFocus(sender As Object, e As EventArgs) Handles txtMotherRefugee_ID.GotFocus
        If sender.Text = "" And txtRefID.Text <> "" And cbFatherRefugee.Text = "ΟΧΙ" And cbMotherRefugee.Text = "ΝΑΙ" Then sender.Text = txtRefID.Text
    End Sub
    ''' <summary>
    ''' One handler serves both parents' language boxes. sender is late-bound, so .text resolves at
    ''' run time on whichever textbox fired.
    ''' </summary>
    Private Sub TxtCommunicationLanguage_GotFocus(sender As Object, e As EventArgs) Handles txtMotherCommunicationLanguage.GotFocus, txtFatherCommunicationLanguage.GotFocus
        If sender.text = "" Then
            If dgvStudentNativeLanguage.RowCount > 0 Then
                ' Row 0 can be the grid's blank new-row placeholder, which has no language value.
                ' That row is skipped, leaving the box empty rather than filling it from it.
                If Not dgvStudentNativeLanguage.Rows(0).IsNewRow Then
                    sender.text = dgvStudentNativeLanguage.Rows(0).Cells("StudentNativeLanguage").Value
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' HasRows becomes True as soon as any row that is not the new-row placeholder exists. A grid
    ''' showing only the placeholder therefore counts as empty.
    ''' </summary>
    Private Sub DgvStudentNativeLanguage_GotFocus(sender As Object, e As EventArgs) Handles dgvStudentNativeLanguage.GotFocus
        Dim HasRows As Boolean = False
        If dgvStudentNativeLanguage.RowCount > 0 Then
            For i = 0 To dgvStudentNativeLanguage.RowCount - 1
                If Not dgvStudentNativeLanguage.Rows(i).IsNewRow Then
                    HasRows = True
                    Exit For
                End If
            Next
        End If
        ' Seeding happens only for an empty grid with a nationality entered. This means it runs at
        ' most once per student, until the user deletes every row.
        If HasRows = False Then
            If txtNationality.Text <> "" Then
                ' The query ranks the non-empty native languages of stored students with the same
                ' nationality, joined on AM, by frequency. Apostrophes are doubled so a value such
                ' as O'Neil stays inside the SQL string literal.
                Dim sql As String = "SELECT StudentNativeLanguage ,COUNT(StudentNativeLanguage) AS cnt FROM [tblRegistration_Students] JOIN [tblRegistration_OtherInfo] ON [tblRegistration_Students].AM=[tblRegistration_OtherInfo].AM WHERE StudentNativeLanguage<>'' and Nationality='" & txtNationality.Text.Replace("'", "''") & "' GROUP BY StudentNativeLanguage ORDER BY cnt desc"
                Dim DT As DataTable = RunSqlAccessR(sql, -10, 0)
                If DT.Rows.Count > 0 Then
                    ' Because of ORDER BY cnt desc, row 0 is the most frequent language. For
                    ' example, counts of 5 and 2 add the language with 5. No rows means nothing is
                    ' added.
                    dgvStudentNativeLanguage.Rows.Add(New Object() {DT.Rows(0)("StudentNativeLanguage")})
                End If
            End If
        End If
    End Sub

    Private Sub ChkHelp_SocialServices_Yes_No_CheckedChanged(sender As Object, e As EventArgs) Handles chkHelp_SocialServices_No.CheckedChanged, chkHelp_SocialServices_Yes.CheckedChanged
        ' Setting the partner's Checked raises its CheckedChanged. Detaching both boxes first
        ' stops that from re-entering this handler and toggling back and forth.
        RemoveHandler chkHelp_SocialServices_Yes.CheckedChanged, AddressOf ChkHelp_SocialServices_Yes_No_CheckedChanged
        RemoveHandler chkHelp_SocialServices_No.CheckedChanged, AddressOf ChkHelp_SocialServices_Yes_No_CheckedChanged
        Select Case sender.Name
            Case "chkHelp_SocialServices_Yes"
                ' The partner always takes the opposite state. Checking Yes clears No, and
                ' unchecking Yes checks No, so after any click exactly one of the pair is checked.
                chkHelp_SocialServices_No.Checked = Not chkHelp_SocialServices_Yes.Checked
            Case "chkHelp_SocialServices_No"
                chkHelp_SocialServices_Yes.Checked = Not chkHelp_SocialServices_No.Checked
        End Select
        ' Reattaching restores normal handling for the next user click. Without it, the pair would
        ' stop syncing after the first change.
        AddHandler chkHelp_SocialServices_Yes.CheckedChanged, AddressOf ChkHelp_SocialServices_Yes_No_CheckedChanged
        AddHandler chkHelp_SocialServices_No.CheckedChanged, AddressOf ChkHelp_SocialServices_Yes_No_CheckedChanged
    End Sub
    Private Sub ChkLeaveAfter6_Yes_No_CheckedChanged(sender As Object, e As EventArgs) Handles chkLeaveAfter6_No.CheckedChanged, chkLeaveAfter6_Yes.CheckedChanged
        RemoveHandler chkLeaveAfter6_Yes.CheckedChanged, AddressOf ChkLeaveAfter6_Yes_No_CheckedChanged
        RemoveHandler chkLeaveAfter6_No.CheckedChanged, AddressOf ChkLeaveAfter6_Yes_No_CheckedChanged
        Select Case sender.Name
            Case "chkLeaveAfter6_Yes"
                chkLeaveAfter6_No.Checked = Not chkLeaveAfter6_Yes.Checked
            Case "chkLeaveAfter6_No"
                chkLeaveAfter6_Yes.Checked = Not chkLeaveAfter6_No.Checked
        End Select
        AddHandler chkLeaveAfter6_Yes.CheckedChanged, AddressOf ChkLeaveAfter6_Yes_No_CheckedChanged
        AddHandler chkLeaveAfter6_No.CheckedChanged, AddressOf ChkLeaveAfter6_Yes_No_CheckedChanged
    End Sub
    Private Sub ChkPublishPhotos_Yes_No_CheckedChanged(sender As Object, e As EventArgs) Handles chkPublishPhotos_No.CheckedChanged, chkPublishPhotos_Yes.CheckedChanged
        RemoveHandler chkPublishPhotos_Yes.CheckedChanged, AddressOf ChkPublishPhotos_Yes_No_CheckedChanged
        RemoveHandler chkPublishPhotos_No.CheckedChanged, AddressOf ChkPublishPhotos_Yes_No_CheckedChanged
        Select Case sender.Name
            Case "chkPublishPhotos_Yes"
                chkPublishPhotos_No.Checked = Not chkPublishPhotos_Yes.Checked
            Case "chkPublishPhotos_No"
                chkPublishPhotos_Yes.Checked = Not chkPublishPhotos_No.Checked
        End Select
        AddHandler chkPublishPhotos_Yes.CheckedChanged, AddressOf ChkPublishPhotos_Yes_No_CheckedChanged
        AddHandler chkPublishPhotos_No.CheckedChanged, AddressOf ChkPublishPhotos_Yes_No_CheckedChanged
    End Sub
    Private Sub chklblOutOfSchoolActivities_Yes_No_CheckedChanged(sender As Object, e As EventArgs) Handles chklblOutOfSchoolActivities_No.CheckedChanged, chklblOutOfSchoolActivities_Yes.CheckedChanged
        RemoveHandler chklblOutOfSchoolActivities_Yes.CheckedChanged, AddressOf chklblOutOfSchoolActivities_Yes_No_CheckedChanged
        RemoveHandler chklblOutOfSchoolActivities_No.CheckedChanged, AddressOf chklblOutOfSchoolActivities_Yes_No_CheckedChanged
        Select Case sender.Name
            Case "chklblOutOfSchoolActivities_Yes"
                chklblOutOfSchoolActivities_No.Checked = Not chklblOutOfSchoolActivities_Yes.Checked
            Case "chklblOutOfSchoolActivities_No"
                chklblOutOfSchoolActivities_Yes.Checked = Not chklblOutOfSchoolActivities_No.Checked
        End Select
        AddHandler chklblOutOfSchoolActivities_Yes.CheckedChanged, AddressOf chklblOutOfSchoolActivities_Yes_No_CheckedChanged
        AddHandler chklblOutOfSchoolActivities_No.CheckedChanged, AddressOf chklblOutOfSchoolActivities_Yes_No_CheckedChanged
    End Sub

    ''' <summary>
    ''' The flags are assigned before the call, which runs with them already set. This entry sets
    ''' PrintPrevYear to False, while the Prev entry below sets it to True. Both set PrintAll_A,
    ''' reset prevID to -1 and pass 1.
    ''' </summary>
    Private Sub MnuFile_PrintAllReg_ClassA_This_Click(sender As Object, e As EventArgs) Handles mnuFile_PrintAllReg_ClassA_This.Click
        PrintAll_A = True
        PrintPrevYear = False
        prevID = -1
        Clicked_PrintCard2018(1)
    End Sub
    Private Sub MnuFile_PrintAllReg_ClassA_Prev_Click(sender As Object, e As EventArgs) Handles mnuFile_PrintAllReg_ClassA_Prev.Click
        PrintAll_A = True
        PrintPrevYear = True
        prevID = -1
        Clicked_PrintCard2018(1)
    End Sub

    ''' <summary>
    ''' The two load commands differ only in which of the two Boolean arguments is True.
    ''' </summary>
    Private Sub mnuSettings_LoadData_MySchool_Click(sender As Object, e As EventArgs) Handles mnuSettings_LoadData_MySchool.Click
        LoadExistingData(True, False)
    End Sub

    Private Sub mnuSettings_LoadData_OtherSchool_Click(sender As Object, e As EventArgs) Handles mnuSettings_LoadData_OtherSchool.Click
        LoadExistingData(False, True)
    End Sub

    Private Sub mnuSettings_Delete_NotRegistered_Click(sender As Object, e As EventArgs) Handles mnuSettings_Delete_NotRegistered.Click
        DeleteNotRegiteredStudents()
    End Sub
    ''' <summary>
    ''' Runs only after the user answers Yes. An AM of 0 marks the rows treated here as students not
    ''' yet registered. All three tables are cleared of those rows, and AM is also the key the grid
    ''' query above joins on.
    ''' </summary>
    Private Sub DeleteNotRegiteredStudents()
        If MsgBox("Θέλετε να διαγραφούν από τη βάση δεδομένων οι μαθητές που δεν έχουν ακόμα πραγματοποιήσει εγγραφή;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "ΠΡΟΣΟΧΗ") = vbYes Then
            Dim sql As String
            ' The three DELETE statements run one after another in separate calls. A failure
            ' partway through can leave some tables cleared and others not.
            sql = "DELETE FROM tblRegistration_Students WHERE AM =0"
            RunSqlAccessR(sql, -10, 0)
            sql = "DELETE FROM tblRegistration_OtherInfo WHERE AM =0"
            RunSqlAccessR(sql, -10, 0)
            sql = "DELETE FROM tblRegistration_Registration WHERE AM =0"
            RunSqlAccessR(sql, -10, 0)
            MsgBox("Η διαγραφή ολοκληρώθηκε.", MsgBoxStyle.OkOnly, "Διαγραφή")
        End If
    End Sub

End Class
