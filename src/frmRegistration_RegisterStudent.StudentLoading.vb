' Fills the student registration form from the database for the record in _StudentID, after first
' letting the user save, discard or keep pending edits. One base row from tblRegistration_Students
' drives most controls. Its AM value keys the multi-row tblRegistration_OtherInfo table, which
' feeds the grids, the yes/no boxes and the numbered custom fields, while
' tblRegistration_Registration supplies the first matching record for each of the three year tabs.
' Three paths set those year tabs: a missing base row blanks the whole form, an AM of zero gives
' every year fresh current-year defaults, and any other AM loads the history and enables only the
' boxes its rules allow. Shared form state read here includes is_Dirty, _StudentID and
' TeacherName, and dirty tracking is reset and reattached only at the end, after all the
' assignments.
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole load in one pass: save prompt, lookups of the school and teacher names used
    ''' as defaults, the base student row, its other-info rows, custom fields, and finally the three
    ''' year tabs. Answering No to the prompt keeps going, so unsaved edits are replaced by the
    ''' reloaded values.
    ''' </summary>
    Private Sub LoadStudent()
        ' The wait cursor is set back to the default both on the Cancel return and at the end of
        ' the method.
        Me.Cursor = Cursors.WaitCursor
        Dim sql As String
        Dim sqlAllLevels As DataTable
        Dim sqlBasicInfo, sqlSchoolLevels, SchoolYearDetails As DataTable
        Dim SchoolIs, TeacherIs As String
        Dim Answer As DialogResult
        If is_Dirty Then
            ' Button1 of a YesNoCancel box is Yes, so pressing Enter saves before reloading.
            Answer = MessageBox.Show("Υπάρχουν αλλαγές που δεν έχουν αποθηκευτεί." & vbCrLf & "Θέλετε να αποθηκεύσετε τις αλλαγές;", "Αποθήκευση αλλαγών", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            If Answer = DialogResult.Yes Then
                ' SaveChanges runs before any control is overwritten, so it still sees the values
                ' the user edited.
                SaveChanges()
            ElseIf Answer = DialogResult.Cancel Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End If
        ' Autocomplete lists are refreshed on every load, ahead of filling the text boxes.
        LoadAutoComplete()
        sql = "SELECT SchoolName FROM Settings"
        ' Settings must hold at least one row, because Rows(0) on an empty table throws. This
        ' school name later becomes the default school of origin for a newly prefilled year.
        SchoolIs = RunSqlAccessR(sql).Rows(0).Item("SchoolName")
        'Τράβα το όνομα του δασκάλου
        sql = "SELECT userFirstName, userLastName FROM tblUsers WHERE userPMP IN (SELECT PMP FROM Teachers WHERE FullName='" & Replace(TeacherName, "'", "''") & "')"
        ' Apostrophes in TeacherName are doubled so the name stays a single quoted SQL literal; a
        ' name containing one apostrophe gets a second one beside it. The sqlSchoolLevels table is
        ' reused here only to carry this teacher lookup.
        sqlSchoolLevels = RunSqlAccessR(sql)
        ' TeacherIs falls back to the raw TeacherName. When a user record matches, the first row's
        ' first and last names, joined by a space, replace it. This text is written as the
        ' registrant on every prefilled year.
        TeacherIs = TeacherName
        If sqlSchoolLevels.Rows.Count > 0 Then
            TeacherIs = sqlSchoolLevels.Rows(0)("userFirstName") & " " & sqlSchoolLevels.Rows(0)("userLastName")
        End If
        ' _StudentID is appended without quotes, so it must be numeric text.
        sql = "SELECT * FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        sqlBasicInfo = RunSqlAccessR(sql)
        ' Rows.Count is used as a Boolean: any non-zero count loads the row, and zero goes to the
        ' Else branch that blanks the form.
        If sqlBasicInfo.Rows.Count Then
            With sqlBasicInfo.Rows(0)
                ' AM is kept as text for the later queries and for the zero test. A null AM cannot
                ' be assigned to a String, so the base row must carry one.
                Dim AM As String = .Item("AM")
                txtStudentAM.Text = .Item("AM")
                cmbSex.Text = .Item("Sex").ToString
                txtLastName.Text = .Item("LastName").ToString
                txtFirstName.Text = .Item("FirstName").ToString
                txtFatherName.Text = .Item("FatherName").ToString
                txtMotherName.Text = .Item("MotherName").ToString
                txtBirthPlace.Text = .Item("BirthPlace").ToString
                ' A null birth date shows the server's current date rather than an empty picker,
                ' since a DateTimePicker always holds a value.
                dtpDateOfBirth.Value = If(IsDBNull(.Item("DateOfBirth")), GetDateTimeFromSQLServer(), .Item("DateOfBirth"))
                txtStEmail.Text = .Item("stEmail").ToString
                txtOMP.Text = .Item("OMP").ToString
                txtCitizenship.Text = .Item("Citizenship").ToString
                txtNationality.Text = .Item("Nationality").ToString
                txtReligion.Text = .Item("ReligiousStatus").ToString
                ' Null flags count as False, and the No button is set as the complement, so
                ' exactly one button of the pair ends checked. The same pattern is used for the
                ' other yes/no radio pairs below.
                rbRefYes.Checked = If(IsDBNull(.Item("Refugee")), False, .Item("Refugee"))
                rbRefNo.Checked = Not rbRefYes.Checked
                txtRefFrom.Text = .Item("RefFrom").ToString
                txtRefID.Text = .Item("RefID").ToString
                txtStMobNo.Text = .Item("StMobNo").ToString
                txtID.Text = .Item("ID").ToString
                txtHomeAddress.Text = .Item("HomeAddress").ToString
                txtPostCode.Text = .Item("PostalCode").ToString
                txtTownVillage.Text = .Item("TownVillage").ToString
                txtHomeLandLine.Text = .Item("HomeLandLine").ToString
                txtF_Profession.Text = .Item("F_Profession").ToString
                ' The stored education text is passed through RemoveDiacritics and upper-cased
                ' before matching, and the four known level words map onto three combo entries,
                ' with two sharing Μέση Εκπαίδευση. For example, a stored ΛΥΚΕΙΟ shows Μέση
                ' Εκπαίδευση. Any other text is shown only if it is already one of the combo's
                ' items, compared as originally stored; otherwise the combo is blanked.
                Select Case frmSelectTeacher.RemoveDiacritics(.Item("F_Education").ToString).ToString.ToUpper
                    Case "ΔΗΜΟΤΙΚΟ" : cbF_Education.Text = "Δημοτική Εκπαίδευση"
                    Case "ΓΥΜΝΑΣΙΟ" : cbF_Education.Text = "Μέση Εκπαίδευση"
                    Case "ΛΥΚΕΙΟ" : cbF_Education.Text = "Μέση Εκπαίδευση"
                    Case "ΜΕΤΑΓΥΜΝΑΣΙΑΚΗ" : cbF_Education.Text = "Ανώτερη Εκπαίδευση"
                    Case Else
                        If cbF_Education.Items.Contains(.Item("F_Education").ToString) Then
                            cbF_Education.Text = .Item("F_Education").ToString
                        Else
                            cbF_Education.Text = ""
                        End If
                End Select
                txtF_Origin.Text = .Item("F_Origin").ToString
                txtF_Origin_Town.Text = .Item("F_Origin_Town").ToString
                txtF_WorkAddress.Text = .Item("F_WorkAddress").ToString
                txtF_WorkPhone.Text = .Item("F_WorkPhone").ToString
                txtF_Email.Text = .Item("F_Email").ToString
                txtF_MobPhone.Text = .Item("F_MobPhone").ToString
                txtM_Profession.Text = .Item("M_Profession").ToString
                ' Same mapping as for the father, so a change to one list of cases has to be
                ' copied to the other.
                Select Case frmSelectTeacher.RemoveDiacritics(.Item("M_Education").ToString).ToString.ToUpper
                    Case "ΔΗΜΟΤΙΚΟ" : cbM_Education.Text = "Δημοτική Εκπαίδευση"
                    Case "ΓΥΜΝΑΣΙΟ" : cbM_Education.Text = "Μέση Εκπαίδευση"
                    Case "ΛΥΚΕΙΟ" : cbM_Education.Text = "Μέση Εκπαίδευση"
                    Case "ΜΕΤΑΓΥΜΝΑΣΙΑΚΗ" : cbM_Education.Text = "Ανώτερη Εκπαίδευση"
                    Case Else
                        If cbM_Education.Items.Contains(.Item("M_Education").ToString) Then
                            cbM_Education.Text = .Item("M_Education").ToString
                        Else
                            cbM_Education.Text = ""
                        End If
                End Select
                txtM_Origin.Text = .Item("M_Origin").ToString
                txtM_Origin_Town.Text = .Item("M_Origin_Town").ToString
                txtM_WorkAddress.Text = .Item("M_WorkAddress").ToString
                txtM_WorkPhone.Text = .Item("M_WorkPhone").ToString
                txtM_Email.Text = .Item("M_Email").ToString
                txtM_MobPhone.Text = .Item("M_MobPhone").ToString
                ' The children counts are set as combo text, so a stored number not in the list
                ' still shows as typed text.
                cmbNoOfChildren.Text = .Item("NoOfChildren").ToString
                cmbNoOfMarriedChildren.Text = .Item("NoOfMarriedChildren").ToString
                ' DefaultTel is a code: 2 ticks the father, 3 the mother, 5 both, and 0 ticks
                ' no-SMS. Val of an empty or null value is 0, so a missing code ticks cbNoSMS. For
                ' example, 5 gives cbFather and cbMother checked and cbNoSMS unchecked, while 4
                ' leaves all three unchecked.
                cbFather.Checked = (Val(.Item("DefaultTel").ToString) = 2) Or (Val(.Item("DefaultTel").ToString) = 5)
                cbMother.Checked = (Val(.Item("DefaultTel").ToString) = 3) Or (Val(.Item("DefaultTel").ToString) = 5)
                cbNoSMS.Checked = (Val(.Item("DefaultTel").ToString) = 0)
                txtHomeAddress.Text = .Item("HomeAddress").ToString
                txtPostCode.Text = .Item("PostalCode").ToString
                txtTownVillage.Text = .Item("TownVillage").ToString
                rbStudentWorks_Yes.Checked = If(IsDBNull(.Item("StudentWorks")), False, .Item("StudentWorks"))
                rbStudentWorks_No.Checked = Not rbStudentWorks_Yes.Checked
                txtStudentWorks.Text = .Item("StudentWorkInfo").ToString
                rbPrivateLessonsInfo_Yes.Checked = If(IsDBNull(.Item("PrivateLessons")), False, .Item("PrivateLessons"))
                rbPrivateLessonsInfo_No.Checked = Not rbPrivateLessonsInfo_Yes.Checked
                rbRoomMates_Yes.Checked = If(IsDBNull(.Item("HasHisOwnRoom")), False, .Item("HasHisOwnRoom"))
                rbRoomMates_No.Checked = Not rbRoomMates_Yes.Checked
                txtFatherLastName.Text = .Item("FatherLastName").ToString
                txtMotherLastName.Text = .Item("MotherLastName").ToString
                txtPassport.Text = .Item("Passport").ToString
                txtGuardianName.Text = .Item("GuardianName").ToString
                txtGuardianLastname.Text = .Item("GuardianLastName").ToString
                chkLargeFamily.Checked = If(IsDBNull(.Item("LargeFamily")), False, .Item("LargeFamily"))
                txtARC.Text = .Item("ARC").ToString
                txtPoliticalRefugeeNo.Text = .Item("PoliticalRefugeeNo").ToString
                txtFatherRefugee_From.Text = .Item("FatherRefugee_From").ToString
                txtFatherRefugee_ID.Text = .Item("FatherRefugee_ID").ToString
                txtMotherRefugee_From.Text = .Item("MotherRefugee_From").ToString
                txtMotherRefugee_ID.Text = .Item("MotherRefugee_ID").ToString
                ' DefaultEmail uses the same codes as DefaultTel: 2 father, 3 mother, 5 both, 0
                ' none.
                chkEmailFather.Checked = (Val(.Item("DefaultEmail").ToString) = 2) Or (Val(.Item("DefaultEmail").ToString) = 5)
                chkEmailMother.Checked = (Val(.Item("DefaultEmail").ToString) = 3) Or (Val(.Item("DefaultEmail").ToString) = 5)
                chkNoEmail.Checked = (Val(.Item("DefaultEmail").ToString) = 0)
                ' Other-info rows are keyed by AM, not by the student ID, and AM goes in unquoted,
                ' so it has to be numeric. For each kind of data, the filters below pick the rows
                ' whose column for it is not empty.
                sql = "SELECT * FROM tblRegistration_OtherInfo WHERE AM=" & AM
                sqlAllLevels = RunSqlAccessR(sql)
                ' Val returns 0 for empty, null or non-numeric text, so any of those leaves the
                ' arrival year box empty, as does a stored 0.
                txtArrivalYear.Text = If(Val(.Item("ArrivalYear").ToString) = 0, "", .Item("ArrivalYear"))
                txtStayPermitNumber.Text = .Item("StayPermitNumber").ToString
                txtLastNameRoman.Text = .Item("LastNameRoman").ToString
                txtFirstNameRoman.Text = .Item("FirstNameRoman").ToString
                ' Each row with a native language is appended to the grid in table order.
                Dim row1 = sqlAllLevels.Select("StudentNativeLanguage<>''")
                For Each row As DataRow In row1
                    dgvStudentNativeLanguage.Rows.Add(row("StudentNativeLanguage"))
                Next
                txtFatherCommunicationLanguage.Text = .Item("FatherCommunicationLanguage").ToString
                txtMotherCommunicationLanguage.Text = .Item("MotherCommunicationLanguage").ToString
                ' The refugee flag is compared as text against True and False. True shows ΝΑΙ and
                ' enables the origin and ID boxes, False shows ΟΧΙ, and any other value blanks the
                ' combo. In both non-True cases the origin and ID boxes filled above are cleared
                ' and disabled, which is why this step comes after them.
                Select Case .Item("FatherRefugee").ToString
                    Case True
                        cbFatherRefugee.Text = "ΝΑΙ"
                        txtFatherRefugee_From.Enabled = True
                        txtFatherRefugee_ID.Enabled = True
                    Case False
                        cbFatherRefugee.Text = "ΟΧΙ"
                        txtFatherRefugee_From.Text = ""
                        txtFatherRefugee_ID.Text = ""
                        txtFatherRefugee_From.Enabled = False
                        txtFatherRefugee_ID.Enabled = False
                    Case Else
                        cbFatherRefugee.Text = ""
                        txtFatherRefugee_From.Text = ""
                        txtFatherRefugee_ID.Text = ""
                        txtFatherRefugee_From.Enabled = False
                        txtFatherRefugee_ID.Enabled = False
                End Select
                ' Mirrors the father's refugee handling for the mother's boxes.
                Select Case .Item("MotherRefugee").ToString
                    Case True
                        cbMotherRefugee.Text = "ΝΑΙ"
                        txtMotherRefugee_From.Enabled = True
                        txtMotherRefugee_ID.Enabled = True
                    Case False
                        cbMotherRefugee.Text = "ΟΧΙ"
                        txtMotherRefugee_From.Text = ""
                        txtMotherRefugee_ID.Text = ""
                        txtMotherRefugee_From.Enabled = False
                        txtMotherRefugee_ID.Enabled = False
                    Case Else
                        cbMotherRefugee.Text = ""
                        txtMotherRefugee_From.Text = ""
                        txtMotherRefugee_ID.Text = ""
                        txtMotherRefugee_From.Enabled = False
                        txtMotherRefugee_ID.Enabled = False
                End Select
                txtFatherHomeAddress.Text = .Item("FatherHomeAddress").ToString
                txtFatherTownVillage.Text = .Item("FatherTownVillage").ToString
                txtFatherpostalCode.Text = .Item("FatherPostalCode").ToString
                txtFatherHomePhone.Text = .Item("FatherHomePhone").ToString
                txtMotherHomeAddress.Text = .Item("MotherHomeAddress").ToString
                txtMotherTownVillage.Text = .Item("MotherTownVillage").ToString
                txtMotherPostalCode.Text = .Item("MotherPostalCode").ToString
                txtMotherHomePhone.Text = .Item("MotherHomePhone").ToString
                ' The null test comes first because Val of an empty string is 0, which would
                ' otherwise pick Απεβίωσε for a missing value. Codes 0, 1 and 2 select the three
                ' combo texts, and any other number blanks it.
                If IsDBNull(.Item("FatherLivingStatus")) Then
                    cbFatherLivingStatus.Text = ""
                Else
                    Select Case Val(.Item("FatherLivingStatus").ToString)
                        Case 0 : cbFatherLivingStatus.Text = "Απεβίωσε"
                        Case 1 : cbFatherLivingStatus.Text = "Μένει με την οικογένεια"
                        Case 2 : cbFatherLivingStatus.Text = "Δεν Μένει με την οικογένεια"
                        Case Else : cbFatherLivingStatus.Text = ""
                    End Select
                End If
                ' Same decoding as the father's living status.
                If IsDBNull(.Item("MotherLivingStatus")) Then
                    cbMotherLivingStatus.Text = ""
                Else
                    Select Case Val(.Item("MotherLivingStatus").ToString)
                        Case 0 : cbMotherLivingStatus.Text = "Απεβίωσε"
                        Case 1 : cbMotherLivingStatus.Text = "Μένει με την οικογένεια"
                        Case 2 : cbMotherLivingStatus.Text = "Δεν Μένει με την οικογένεια"
                        Case Else : cbMotherLivingStatus.Text = ""
                    End Select
                End If
                txtGuardianProperty.Text = .Item("GuardianProperty").ToString
                txtGuardianPhoneNumber.Text = .Item("GuardianPhoneNumber").ToString
                ' The guardian and child keeper grids each take one column from every row that has
                ' a value.
                Dim r1 = sqlAllLevels.Select("Guardian<>''")
                For Each row As DataRow In r1
                    dgvGuardian.Rows.Add(row("Guardian"))
                Next
                Dim r2 = sqlAllLevels.Select("ChildKeeper<>''")
                For Each row As DataRow In r2
                    dgvChildKeeper.Rows.Add(row("ChildKeeper"))
                Next
                Dim r3 = sqlAllLevels.Select("ContactPerson<>''")
                For Each row As DataRow In r3
                    ' Name, number and relationship are taken from the same other-info row, so one
                    ' row describes one emergency contact.
                    dgvEmergencyContact.Rows.Add(row("ContactPerson"), row("ContactNumber"), row("ContactRelationship"))
                Next
                Dim r4 = sqlAllLevels.Select("StudentHealthProblems<>''")
                ' Any matching row ticks the Yes box. The loop then writes each match to the text
                ' box in turn, so the last matching row is the one shown. The No box is not set
                ' here.
                If r4.Count > 0 Then chkStudentHealthProblems_Yes.Checked = True
                For Each row As DataRow In r4
                    txtStudentHealthProblems.Text = row("StudentHealthProblems")
                Next
                Dim r5 = sqlAllLevels.Select("StudentHealthProblems_Contact<>''")
                ' Same pattern for the health contact: any match ticks Yes, and the last match
                ' fills the text.
                If r5.Count > 0 Then chkStudentHealthProblems_Contact_Yes.Checked = True
                For Each row As DataRow In r5
                    txtStudentHealthProblems_Contact.Text = row("StudentHealthProblems_Contact")
                Next
                Dim r6 = sqlAllLevels.Select("PublicHelp_Any<>''")
                If r6.Count > 0 Then chkPublicHelp_Any_Yes.Checked = True
                For Each row As DataRow In r6
                    txtPublicHelp_Any.Text = row("PublicHelp_Any")
                Next
                Dim r7 = sqlAllLevels.Select("PublicHelp_EEE<>''")
                ' Only the first matching row is checked, and only the exact text ΝΑΙ ticks Yes;
                ' any other value leaves the box as it was.
                If r7.Count > 0 Then
                    If r7(0)("PublicHelp_EEE") = "ΝΑΙ" Then chkPublicHelp_EEE_Yes.Checked = True
                End If
                Dim r8 = sqlAllLevels.Select("Facilities<>''")
                ' Facilities and other problems follow the tick-Yes, last-match-wins pattern used
                ' above.
                If r8.Count > 0 Then chkFacilities_Yes.Checked = True
                For Each row As DataRow In r8
                    txtFacilities.Text = row("Facilities")
                Next
                Dim r9 = sqlAllLevels.Select("OtherProblems<>''")
                If r9.Count > 0 Then chkOtherProblems_Yes.Checked = True
                For Each row As DataRow In r9
                    txtOtherProblems.Text = row("OtherProblems")
                Next
                Dim r10 = sqlAllLevels.Select("Psycho<>''")
                ' As with the other text fields, the last row with a Psycho value wins, but no
                ' yes/no box is tied to it.
                For Each row As DataRow In r10
                    txtPsycho.Text = row("Psycho")
                Next
                Dim r11 = sqlAllLevels.Select("Help_SocialServices<>''")
                ' Social services, leaving after 6, photo publishing and outside activities all
                ' use the first-row ΝΑΙ test.
                If r11.Count > 0 Then
                    If r11(0)("Help_SocialServices") = "ΝΑΙ" Then chkHelp_SocialServices_Yes.Checked = True
                End If
                Dim r12 = sqlAllLevels.Select("LeaveAfter6<>''")
                If r12.Count > 0 Then
                    If r12(0)("LeaveAfter6") = "ΝΑΙ" Then chkLeaveAfter6_Yes.Checked = True
                End If
                Dim r13 = sqlAllLevels.Select("PublishPhotos<>''")
                If r13.Count > 0 Then
                    If r13(0)("PublishPhotos") = "ΝΑΙ" Then chkPublishPhotos_Yes.Checked = True
                End If
                Dim r14 = sqlAllLevels.Select("OutOfSchoolActivities<>''")
                If r14.Count > 0 Then
                    If r14(0)("OutOfSchoolActivities") = "ΝΑΙ" Then chklblOutOfSchoolActivities_Yes.Checked = True
                End If
                Dim row27 = sqlAllLevels.Select("CustomFieldCode>0")
                Dim sqlCustomFields As DataTable
                ' Custom answers come from a join that keeps only this AM's rows whose field has
                ' CustomFieldEnabled=1, sorted by CustomFieldOrder. The order number picks the
                ' label and Yes box on TabPage10; for example, an order of 3 uses lblCustomField3
                ' and chkCustomField3_Yes.
                sql = "SELECT [tblRegistration_OtherInfo].[CustomFieldCode],[CustomFieldAns],[CustomFieldOrder] FROM tblRegistration_OtherInfo JOIN tblRegistration_CustomFields on [tblRegistration_OtherInfo].CustomFieldCode=tblRegistration_CustomFields.CustomFieldCode WHERE [tblRegistration_OtherInfo].[CustomFieldCode]>0 AND AM=" & AM & " AND CustomFieldEnabled=1  ORDER BY CustomFieldOrder"
                sqlCustomFields = RunSqlAccessR(sql)
                row27 = sqlCustomFields.Select("CustomFieldCode>0")
                For Each row In row27
                    Dim lbl As Label
                    ' Controls.Item returns Nothing for an unknown name, so every CustomFieldOrder
                    ' in the data needs a matching label and Yes box on TabPage10. The blank-form
                    ' branch resets the ones numbered 1 to 5.
                    lbl = TabControl1.TabPages("TabPage10").Controls.Item("lblCustomField" & row("CustomFieldOrder"))
                    Dim chkYes As CheckBox = TabControl1.TabPages("TabPage10").Controls.Item("chkCustomField" & row("CustomFieldOrder") & "_Yes")
                    Dim sqlCustomFieldName As DataTable
                    ' The label text is looked up per field by matching
                    ' tblRegistration_CustomFieldsID to this row's CustomFieldCode. No match
                    ' leaves the label empty.
                    sql = "SELECT * FROM tblRegistration_CustomFields WHERE tblRegistration_CustomFieldsID=" & row("CustomFieldCode")
                    sqlCustomFieldName = RunSqlAccessR(sql) ' Find
                    If sqlCustomFieldName.Rows.Count > 0 Then lbl.Text = sqlCustomFieldName.Rows(0)("CustomFieldLongText") Else lbl.Text = ""
                    ' The stored answer is converted to Boolean for the Yes box, and the paired No
                    ' box is left as it was.
                    chkYes.Checked = row("CustomFieldAns")
                Next
                ' With an AM equal to zero, no registration history is queried. Each of the three
                ' year tabs gets fresh defaults for the current school year with both its group
                ' boxes enabled, and the sibling, private lesson and room-mate grids are not
                ' filled.
                If CDbl(AM) = 0 Then
                    ' The school year text is built from the server's year: a year Y gives Y, a
                    ' hyphen, then Y+1.
                    Dim yr = GetDateTimeFromSQLServer.Year, schoolyear = CStr(yr) & "-" & CStr(yr + 1)
                    Dim sqlSegment() = {"Α", "Β", "Γ"}
                    Dim GroupBox12, GroupBox13 As String
                    Dim RowNo As String = ""
                    Dim mnTP As TabPage
                    Dim Flag As Boolean = False
                    ' Years are walked from the third down to the first. Index 1 maps to TabPage4
                    ' with GroupBox12 and GroupBox13 and unsuffixed control names, index 2 to
                    ' TabPage5 with GroupBox16 and GroupBox15 and the suffix 2, and index 3 to
                    ' TabPage6 with GroupBox18 and GroupBox17 and the suffix 3.
                    For index = 3 To 1 Step -1
                        RowNo = index
                        Select Case index
                            Case 1
                                ' The first year's controls carry no number, so the suffix taken
                                ' from the index is replaced with an empty string.
                                RowNo = ""
                                GroupBox12 = "GroupBox12"
                                GroupBox13 = "GroupBox13"
                                mnTP = TabControl1.TabPages("TabPage4")
                            Case 2
                                RowNo = index
                                GroupBox12 = "GroupBox16"
                                GroupBox13 = "GroupBox15"
                                mnTP = TabControl1.TabPages("TabPage5")
                            Case 3
                                RowNo = index
                                GroupBox12 = "GroupBox18"
                                GroupBox13 = "GroupBox17"
                                mnTP = TabControl1.TabPages("TabPage6")
                        End Select
                        ' Each control is found by name inside its group box. A missing name gives
                        ' Nothing and the assignments below would throw, so the designer names
                        ' must match these patterns exactly.
                        Dim cmbClass = CType(mnTP.Controls(GroupBox12).Controls.Item("cmbClass" & RowNo), ComboBox)
                        Dim cmbSegment = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("cmbSegment" & RowNo), ComboBox)
                        Dim txtSchoolYear = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtSchoolYear" & RowNo), TextBox)
                        Dim txtRegistrationNumber = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtRegistrationNumber" & RowNo), TextBox)
                        Dim txtSchoolOfOrigin = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtSchoolOfOrigin" & RowNo), TextBox)
                        Dim rbPromoted_Yes = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("rbPromoted_Yes" & RowNo), RadioButton)
                        Dim rbKatetaxthi = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("rbKatetaxthi" & RowNo), RadioButton)
                        Dim txtTransferSubjects = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtTransferSubjects" & RowNo), TextBox)
                        Dim rbPromoted_No = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("rbPromoted_No" & RowNo), RadioButton)
                        Dim txtComments = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtComments" & RowNo), TextBox)
                        Dim txtReceiptNo = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtReceiptNo" & RowNo), TextBox)
                        Dim ParentTRN = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtParentReceiptNo" & RowNo), TextBox)
                        Dim lblRegistrant = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("lblRegistrant" & RowNo), Label)
                        Dim dtpRegDate = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("dtpRegDate" & RowNo), DateTimePicker)
                        Dim txtFinalGrade = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtFinalGrade" & RowNo), TextBox)
                        Dim txtresSchoolYear = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("txtreSchoolYear" & RowNo), TextBox)
                        Dim cmbresegment = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("cmbreSegment" & RowNo), ComboBox)
                        Dim dtereRegDate = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("dtereRegDate" & RowNo), DateTimePicker)
                        Dim txtreReceiptNo = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("txtreReceiptNo" & RowNo), TextBox)
                        Dim ParentreTRN = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("txtParentreReceiptNo" & RowNo), TextBox)
                        Dim lblreRegistrant = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("lblreRegistrant" & RowNo), Label)
                        ' The class combo gets the year's letter from sqlSegment: index 1 gives Α,
                        ' 2 gives Β and 3 gives Γ.
                        cmbClass.Text = sqlSegment(index - 1)
                        cmbSegment.Text = ""
                        txtSchoolYear.Text = schoolyear
                        txtRegistrationNumber.Text = ""
                        ' In this branch the school of origin comes from the student's
                        ' OriginatingSchool column; the blank-form branch leaves it empty instead.
                        txtSchoolOfOrigin.Text = .Item("OriginatingSchool")
                        rbPromoted_Yes.Checked = True
                        rbKatetaxthi.Checked = False
                        txtTransferSubjects.Text = ""
                        rbPromoted_No.Checked = False
                        txtComments.Text = ""
                        txtReceiptNo.Text = ""
                        ParentTRN.Text = ""
                        lblRegistrant.Text = TeacherIs
                        ' Formatting to yyyy/MM/dd and converting back drops the time of day, so
                        ' the picker holds the server date at midnight.
                        dtpRegDate.Value = CDate(GetDateTimeFromSQLServer.ToString("yyyy/MM/dd"))
                        txtresSchoolYear.Text = schoolyear
                        cmbresegment.Text = ""
                        dtereRegDate.Value = CDate(GetDateTimeFromSQLServer.ToString("yyyy/MM/dd"))
                        lblreRegistrant.Text = TeacherIs
                        txtreReceiptNo.Text = ""
                        ParentreTRN.Text = ""
                        txtFinalGrade.Text = ""
                        Dim GB12 = CType(mnTP.Controls(GroupBox12), GroupBox)
                        Dim GB13 = CType(mnTP.Controls(GroupBox13), GroupBox)
                        GB12.Enabled = True
                        GB13.Enabled = True
                    Next
                Else
                    ' Sibling rows overwrite dgvChildDetails row by row instead of adding rows,
                    ' and stop once the grid's existing rows are used up. For example, a grid with
                    ' 3 rows and 5 sibling records shows the first 3.
                    Dim row28 = sqlAllLevels.Select("BrotherName<>''")
                    Dim i1 As Integer = 0
                    'dgvChildDetails
                    For Each brotherRow In row28
                        If i1 < dgvChildDetails.RowCount Then
                            dgvChildDetails.Rows(i1).Cells(0).Value = brotherRow("BrotherName")
                            dgvChildDetails.Rows(i1).Cells(1).Value = brotherRow("YearOfBirth")
                            dgvChildDetails.Rows(i1).Cells(2).Value = brotherRow("Occupation")
                            i1 += 1
                        End If
                    Next
                    Dim row29 = sqlAllLevels.Select("Lesson<>''")
                    ' Private lessons and room-mates are appended as new grid rows, one per
                    ' matching other-info row.
                    For Each row In row29
                        dgvPrivateLessonsInfo.Rows.Add(row("Lesson"), row("Purpose"))
                    Next
                    Dim row30 = sqlAllLevels.Select("RoomMateName<>''")
                    For Each row In row30
                        'dgvRoomMates
                        dgvRoomMates.Rows.Add(row("RoomMateName"))
                    Next
                    ' The whole registration history for this AM is read once, ordered by
                    ' SchoolYear, and searched per year below.
                    sql = "SELECT * FROM tblRegistration_Registration WHERE AM=" & AM & " ORDER BY SchoolYear"
                    SchoolYearDetails = RunSqlAccessR(sql) ' Load All
                    Dim yr = GetDateTimeFromSQLServer.Year, schoolyear2 = CStr(yr) & "-" & CStr(yr + 1)
                    ' Four lists, indexed by year minus one, are tried in turn to find a year's
                    ' record: Class starting with the sqlSegment letter, then starting with the
                    ' sqlClass letter, then ending with the sqlClass2 digit, then ending with the
                    ' sqlClass3 letter. Flag marks that the deciding year has been found. Flag2
                    ' carries over from a pass that enabled a registration box to the next pass.
                    Dim sqlSegment() = {"Α", "Β", "Γ"}, sqlClass() = {"A", "B", "Γ"}, sqlClass2() = {"1", "2", "3"}, sqlClass3() = {"Δ", "Ε", "ΣΤ"}
                    Dim GroupBox12, GroupBox13 As String
                    Dim RowNo As String = ""
                    Dim mnTP As TabPage
                    Dim Flag As Boolean = False
                    Dim Flag2 As Boolean = False
                    ' Uses the same tab, group box and suffix mapping as the zero-AM loop, again
                    ' from year 3 down to year 1.
                    For index = 3 To 1 Step -1
                        RowNo = index
                        Select Case index
                            Case 1
                                RowNo = ""
                                GroupBox12 = "GroupBox12"
                                GroupBox13 = "GroupBox13"
                                mnTP = TabControl1.TabPages("TabPage4")
                            Case 2
                                RowNo = index
                                GroupBox12 = "GroupBox16"
                                GroupBox13 = "GroupBox15"
                                mnTP = TabControl1.TabPages("TabPage5")
                            Case 3
                                RowNo = index
                                GroupBox12 = "GroupBox18"
                                GroupBox13 = "GroupBox17"
                                mnTP = TabControl1.TabPages("TabPage6")
                        End Select
                        Dim cmbClass = CType(mnTP.Controls(GroupBox12).Controls.Item("cmbClass" & RowNo), ComboBox)
                        Dim cmbSegment = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("cmbSegment" & RowNo), ComboBox)
                        Dim txtSchoolYear = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtSchoolYear" & RowNo), TextBox)
                        ' Cleared before the lookup so that a year with no record reads as empty
                        ' in the enabling rules further down.
                        txtSchoolYear.Text = ""
                        Dim txtRegistrationNumber = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtRegistrationNumber" & RowNo), TextBox)
                        Dim txtSchoolOfOrigin = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtSchoolOfOrigin" & RowNo), TextBox)
                        Dim rbPromoted_Yes = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("rbPromoted_Yes" & RowNo), RadioButton)
                        Dim rbKatetaxthi = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("rbKatetaxthi" & RowNo), RadioButton)
                        Dim txtTransferSubjects = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtTransferSubjects" & RowNo), TextBox)
                        Dim rbPromoted_No = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("rbPromoted_No" & RowNo), RadioButton)
                        Dim txtComments = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtComments" & RowNo), TextBox)
                        Dim txtReceiptNo = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtReceiptNo" & RowNo), TextBox)
                        Dim ParentTRN = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtParentReceiptNo" & RowNo), TextBox)
                        Dim lblRegistrant = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("lblRegistrant" & RowNo), Label)
                        Dim dtpRegDate = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("dtpRegDate" & RowNo), DateTimePicker)
                        Dim txtFinalGrade = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtFinalGrade" & RowNo), TextBox)
                        Dim txtresSchoolYear = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("txtreSchoolYear" & RowNo), TextBox)
                        ' Cleared for the same reason: the re-registration tests below treat an
                        ' empty year as no record.
                        txtresSchoolYear.Text = ""
                        Dim cmbresegment = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("cmbreSegment" & RowNo), ComboBox)
                        Dim dtereRegDate = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("dtereRegDate" & RowNo), DateTimePicker)
                        Dim txtreReceiptNo = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("txtreReceiptNo" & RowNo), TextBox)
                        Dim ParentreTRN = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("txtParentreReceiptNo" & RowNo), TextBox)
                        Dim lblreRegistrant = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("lblreRegistrant" & RowNo), Label)
                        ' The first filter that returns rows wins, and only its first row is used.
                        ' For example, for year 2 a Class of Β1 matches the first filter, while a
                        ' Class merely ending in 2 is reached only when neither starting-letter
                        ' filter matches.
                        Dim schoolyear = SchoolYearDetails.Select("Class Like '" & sqlSegment(index - 1) & "%'")
                        If schoolyear.Count = 0 Then schoolyear = SchoolYearDetails.Select("Class Like '" & sqlClass(index - 1) & "%'")
                        If schoolyear.Count = 0 Then schoolyear = SchoolYearDetails.Select("Class Like '%" & sqlClass2(index - 1) & "'")
                        If schoolyear.Count = 0 Then schoolyear = SchoolYearDetails.Select("Class Like '%" & sqlClass3(index - 1) & "'")
                        cmbClass.Text = sqlSegment(index - 1)
                        ' Without a match, the tab keeps the default letter and the cleared year
                        ' fields. With one, the fields of that first row are copied in.
                        If schoolyear.Count > 0 Then
                            cmbClass.Text = schoolyear(0)("Class")
                            cmbSegment.Text = schoolyear(0)("Segment")
                            txtSchoolYear.Text = schoolyear(0)("SchoolYear")
                            txtRegistrationNumber.Text = schoolyear(0)("RegistrationNumber")
                            txtSchoolOfOrigin.Text = schoolyear(0)("SchoolOfOrigin")
                            rbPromoted_Yes.Checked = schoolyear(0)("Promoted")
                            rbKatetaxthi.Checked = schoolyear(0)("Katetaxthi")
                            txtTransferSubjects.Text = schoolyear(0)("TransferSubjects")
                            rbPromoted_No.Checked = False
                            txtComments.Text = schoolyear(0)("Comments")
                            txtReceiptNo.Text = schoolyear(0)("ReceiptNo")
                            ParentTRN.Text = schoolyear(0)("ExcursionReceiptNo")
                            lblRegistrant.Text = schoolyear(0)("Registrant")
                            dtpRegDate.Value = CDate(schoolyear(0)("RegDate"))
                            txtresSchoolYear.Text = schoolyear(0)("reSchoolYear")
                            cmbresegment.Text = schoolyear(0)("reSegment")
                            ' The re-registration date is copied only when a re-registration
                            ' receipt exists; otherwise the picker keeps the value it had.
                            If schoolyear(0)("reReceiptNo") <> "" Then
                                dtereRegDate.Value = schoolyear(0)("reRegDate")
                            End If
                            lblreRegistrant.Text = schoolyear(0)("reRegistrant")
                            txtreReceiptNo.Text = schoolyear(0)("reReceiptNo")
                            ParentreTRN.Text = schoolyear(0)("ExcursionreReceiptNo")
                            txtFinalGrade.Text = schoolyear(0)("FinalGrade")
                        End If
                        Dim GB12 = CType(mnTP.Controls(GroupBox12), GroupBox)
                        Dim GB13 = CType(mnTP.Controls(GroupBox13), GroupBox)
                        ' Both boxes start disabled, and the rules below enable only the ones this
                        ' year needs.
                        GB12.Enabled = False
                        GB13.Enabled = False
                        ' Flag2 is still set from the previous pass, that is the year above, when
                        ' that year had its registration box enabled. The OMP box then takes this
                        ' lower year's reOMP when present, else its OMP, so the value comes from
                        ' the year just below the one being registered.
                        If Flag2 Then
                            If schoolyear.Length > 0 Then
                                If Not IsDBNull(schoolyear(0)("reOMP")) AndAlso schoolyear(0)("reOMP") <> "" Then
                                    txtOMP.Text = schoolyear(0)("reOMP")
                                Else
                                    txtOMP.Text = schoolyear(0)("OMP").ToString
                                End If
                            End If
                        End If
                        Flag2 = False
                        ' Until the deciding year is found, a year with no record or one in the
                        ' current school year gets its registration box enabled. A current-year
                        ' record ends the search. An empty year is prefilled with the current
                        ' year, the teacher as registrant, AM as registration number and the
                        ' school name as origin, and the search goes on downward.
                        If (Not Flag) And ((txtSchoolYear.Text = schoolyear2) Or (txtSchoolYear.Text = "")) Then
                            GB12.Enabled = True
                            Flag2 = True
                            If txtSchoolYear.Text = schoolyear2 Then Flag = True
                            If txtSchoolYear.Text = "" Then
                                txtSchoolYear.Text = schoolyear2
                                lblRegistrant.Text = TeacherIs
                                txtRegistrationNumber.Text = AM
                                txtSchoolOfOrigin.Text = SchoolIs
                            End If
                        End If
                        ' The first year found with an older record ends the search and may open
                        ' its re-registration box: when it has no re-registration receipt yet
                        ' (filling in the current year and teacher if its re-registration year is
                        ' empty), or when its re-registration year is already the current one. For
                        ' example, with only an older first-year record and no re-registration
                        ' receipt, years 3 and 2 get prefilled, enabled registration boxes, and
                        ' year 1 gets an enabled re-registration box for the current year.
                        If (Not Flag) And ((txtSchoolYear.Text <> schoolyear2) And (txtSchoolYear.Text <> "")) Then
                            If txtreReceiptNo.Text = "" Then
                                GB13.Enabled = True
                                If txtresSchoolYear.Text = "" Then
                                    txtresSchoolYear.Text = schoolyear2
                                    lblreRegistrant.Text = TeacherIs
                                End If
                            End If
                            If txtresSchoolYear.Text = schoolyear2 Then
                                GB13.Enabled = True
                            End If
                            Flag = True
                        End If
                    Next
                End If
            End With
        Else
            ' With no base row for _StudentID, every control is reset to blank defaults, with the
            ' birth date 15 years before the server date and children counts of 1 and 0.
            cmbSex.Text = ""
            txtLastName.Text = ""
            txtFirstName.Text = ""
            txtFatherName.Text = ""
            txtMotherName.Text = ""
            txtBirthPlace.Text = ""
            dtpDateOfBirth.Value = CDate(GetDateTimeFromSQLServer.AddYears(-15))
            txtStEmail.Text = ""
            txtOMP.Text = ""
            txtCitizenship.Text = ""
            txtNationality.Text = ""
            txtReligion.Text = ""
            rbRefYes.Checked = False
            rbRefNo.Checked = Not rbRefYes.Checked
            txtRefFrom.Text = ""
            txtRefID.Text = ""
            txtStMobNo.Text = ""
            txtID.Text = ""
            txtHomeAddress.Text = ""
            txtPostCode.Text = ""
            txtTownVillage.Text = ""
            txtHomeLandLine.Text = ""
            txtF_Profession.Text = ""
            cbF_Education.Text = ""
            txtF_Origin.Text = ""
            txtF_Origin_Town.Text = ""
            txtF_WorkAddress.Text = ""
            txtF_WorkPhone.Text = ""
            txtF_Email.Text = ""
            txtF_MobPhone.Text = ""
            txtM_Profession.Text = ""
            cbM_Education.Text = ""
            txtM_Origin.Text = ""
            txtM_Origin_Town.Text = ""
            txtM_WorkAddress.Text = ""
            txtM_WorkPhone.Text = ""
            txtM_Email.Text = ""
            txtM_MobPhone.Text = ""
            cmbNoOfChildren.Text = "1"
            cmbNoOfMarriedChildren.Text = "0"
            cbFather.Checked = False
            cbMother.Checked = False
            cbNoSMS.Checked = False
            txtHomeAddress.Text = ""
            txtPostCode.Text = ""
            txtTownVillage.Text = ""
            rbStudentWorks_Yes.Checked = False
            rbStudentWorks_No.Checked = Not rbStudentWorks_Yes.Checked
            txtStudentWorks.Text = ""
            rbPrivateLessonsInfo_Yes.Checked = False
            rbPrivateLessonsInfo_No.Checked = Not rbPrivateLessonsInfo_Yes.Checked
            rbRoomMates_No.Checked = False
            rbRoomMates_Yes.Checked = Not rbRoomMates_No.Checked
            txtFatherLastName.Text = ""
            txtMotherLastName.Text = ""
            txtPassport.Text = ""
            txtGuardianName.Text = ""
            txtGuardianLastname.Text = ""
            chkLargeFamily.Checked = False
            txtARC.Text = ""
            txtPoliticalRefugeeNo.Text = ""
            txtFatherRefugee_From.Text = ""
            txtFatherRefugee_ID.Text = ""
            txtMotherRefugee_From.Text = ""
            txtMotherRefugee_ID.Text = ""
            chkEmailFather.Checked = False
            chkEmailMother.Checked = False
            chkNoEmail.Checked = False
            ' Row 0 is removed as many times as the grid had rows when the loop began.
            For i1 = 0 To dgvChildDetails.RowCount - 1
                dgvChildDetails.Rows.RemoveAt(0)
            Next
            ' The IsNewRow test skips the uncommitted new-row placeholder, which a DataGridView
            ' does not allow to be removed. The same guard is used for the grids further down.
            For i1 = 0 To dgvPrivateLessonsInfo.RowCount - 1
                If Not dgvPrivateLessonsInfo.Rows(0).IsNewRow Then dgvPrivateLessonsInfo.Rows.RemoveAt(0)
            Next
            For i1 = 0 To dgvRoomMates.RowCount - 1
                If Not dgvRoomMates.Rows(0).IsNewRow Then dgvRoomMates.Rows.RemoveAt(0)
            Next
            txtArrivalYear.Text = ""
            txtStayPermitNumber.Text = ""
            txtLastNameRoman.Text = ""
            txtFirstNameRoman.Text = ""
            For i1 = 0 To dgvStudentNativeLanguage.RowCount - 1
                If Not dgvStudentNativeLanguage.Rows(0).IsNewRow Then dgvStudentNativeLanguage.Rows.RemoveAt(0)
            Next
            txtFatherCommunicationLanguage.Text = ""
            txtMotherCommunicationLanguage.Text = ""
            cbFatherRefugee.Text = ""
            txtFatherRefugee_From.Enabled = False
            txtFatherRefugee_ID.Enabled = False
            cbMotherRefugee.Text = ""
            txtMotherRefugee_From.Enabled = False
            txtMotherRefugee_ID.Enabled = False
            txtFatherHomeAddress.Text = ""
            txtFatherTownVillage.Text = ""
            txtFatherpostalCode.Text = ""
            txtFatherHomePhone.Text = ""
            txtMotherHomeAddress.Text = ""
            txtMotherTownVillage.Text = ""
            txtMotherPostalCode.Text = ""
            txtMotherHomePhone.Text = ""
            cbFatherLivingStatus.Text = ""
            cbMotherLivingStatus.Text = ""
            txtGuardianProperty.Text = ""
            txtGuardianPhoneNumber.Text = ""
            For i1 = 0 To dgvGuardian.RowCount - 1
                If Not dgvGuardian.Rows(0).IsNewRow Then dgvGuardian.Rows.RemoveAt(0)
            Next
            For i1 = 0 To dgvChildKeeper.RowCount - 1
                If Not dgvChildKeeper.Rows(0).IsNewRow Then dgvChildKeeper.Rows.RemoveAt(0)
            Next
            For i1 = 0 To dgvEmergencyContact.RowCount - 1
                If Not dgvEmergencyContact.Rows(0).IsNewRow Then dgvEmergencyContact.Rows.RemoveAt(0)
            Next
            ' Each text-backed yes/no item is reset to No with its text emptied.
            txtStudentHealthProblems.Text = ""
            chkStudentHealthProblems_Yes.Checked = False
            chkStudentHealthProblems_No.Checked = True
            txtStudentHealthProblems_Contact.Text = ""
            chkStudentHealthProblems_Contact_Yes.Checked = False
            chkStudentHealthProblems_Contact_No.Checked = True
            txtPublicHelp_Any.Text = ""
            chkPublicHelp_Any_Yes.Checked = False
            chkPublicHelp_Any_No.Checked = True
            chkPublicHelp_EEE_Yes.Checked = False
            chkPublicHelp_EEE_No.Checked = True
            txtFacilities.Text = ""
            chkFacilities_Yes.Checked = False
            chkFacilities_No.Checked = True
            txtOtherProblems.Text = ""
            chkOtherProblems_Yes.Checked = False
            chkOtherProblems_No.Checked = True
            txtPsycho.Text = ""
            chkHelp_SocialServices_Yes.Checked = False
            chkHelp_SocialServices_No.Checked = True
            chkLeaveAfter6_Yes.Checked = False
            chkLeaveAfter6_No.Checked = True
            chkPublishPhotos_Yes.Checked = False
            chkPublishPhotos_No.Checked = True
            chklblOutOfSchoolActivities_Yes.Checked = False
            chklblOutOfSchoolActivities_No.Checked = True
            txtStudentAM.Text = ""
            dtpDateOfBirth.Value = CDate(GetDateTimeFromSQLServer.AddYears(-15))
            ' custom fields
            For index = 1 To 5
                ' The custom field reset runs only when TabPage10 is present. It covers fields 1
                ' to 5, clears Yes, ticks No, and leaves the label texts as they were.
                If Not IsNothing(TabControl1.TabPages("TabPage10")) Then
                    Dim lbl As Label
                    Dim chkYes, chkNo As CheckBox
                    lbl = TabControl1.TabPages("TabPage10").Controls.Item("lblCustomField" & index)
                    chkYes = TabControl1.TabPages("TabPage10").Controls.Item("chkCustomField" & index & "_Yes")
                    chkNo = TabControl1.TabPages("TabPage10").Controls.Item("chkCustomField" & index & "_No")
                    chkYes.Checked = False
                    chkNo.Checked = True
                End If
            Next
            ' Same year-tab defaults as the zero-AM branch, except that the school of origin is
            ' left empty.
            Dim yr = GetDateTimeFromSQLServer.Year, schoolyear = CStr(yr) & "-" & CStr(yr + 1)
            Dim sqlSegment() = {"Α", "Β", "Γ"}
            Dim GroupBox12, GroupBox13 As String
            Dim RowNo As String = ""
            Dim mnTP As TabPage
            Dim Flag As Boolean = False
            For index = 3 To 1 Step -1
                RowNo = index
                Select Case index
                    Case 1
                        RowNo = ""
                        GroupBox12 = "GroupBox12"
                        GroupBox13 = "GroupBox13"
                        mnTP = TabControl1.TabPages("TabPage4")
                    Case 2
                        RowNo = index
                        GroupBox12 = "GroupBox16"
                        GroupBox13 = "GroupBox15"
                        mnTP = TabControl1.TabPages("TabPage5")
                    Case 3
                        RowNo = index
                        GroupBox12 = "GroupBox18"
                        GroupBox13 = "GroupBox17"
                        mnTP = TabControl1.TabPages("TabPage6")
                End Select
                Dim cmbClass = CType(mnTP.Controls(GroupBox12).Controls.Item("cmbClass" & RowNo), ComboBox)
                Dim cmbSegment = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("cmbSegment" & RowNo), ComboBox)
                Dim txtSchoolYear = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtSchoolYear" & RowNo), TextBox)
                Dim txtRegistrationNumber = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtRegistrationNumber" & RowNo), TextBox)
                Dim txtSchoolOfOrigin = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtSchoolOfOrigin" & RowNo), TextBox)
                Dim rbPromoted_Yes = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("rbPromoted_Yes" & RowNo), RadioButton)
                Dim rbKatetaxthi = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("rbKatetaxthi" & RowNo), RadioButton)
                Dim txtTransferSubjects = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtTransferSubjects" & RowNo), TextBox)
                Dim rbPromoted_No = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("rbPromoted_No" & RowNo), RadioButton)
                Dim txtComments = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtComments" & RowNo), TextBox)
                Dim txtReceiptNo = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtReceiptNo" & RowNo), TextBox)
                Dim ParentTRN = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtParentReceiptNo" & RowNo), TextBox)
                Dim lblRegistrant = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("lblRegistrant" & RowNo), Label)
                Dim dtpRegDate = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("dtpRegDate" & RowNo), DateTimePicker)
                Dim txtFinalGrade = CType(mnTP.Controls.Item(GroupBox12).Controls.Item("txtFinalGrade" & RowNo), TextBox)
                Dim txtresSchoolYear = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("txtreSchoolYear" & RowNo), TextBox)
                Dim cmbresegment = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("cmbreSegment" & RowNo), ComboBox)
                Dim dtereRegDate = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("dtereRegDate" & RowNo), DateTimePicker)
                Dim txtreReceiptNo = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("txtreReceiptNo" & RowNo), TextBox)
                Dim ParentreTRN = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("txtParentreReceiptNo" & RowNo), TextBox)
                Dim lblreRegistrant = CType(mnTP.Controls.Item(GroupBox13).Controls.Item("lblreRegistrant" & RowNo), Label)
                cmbClass.Text = sqlSegment(index - 1)
                cmbSegment.Text = ""
                txtSchoolYear.Text = schoolyear
                txtRegistrationNumber.Text = ""
                txtSchoolOfOrigin.Text = ""
                rbPromoted_Yes.Checked = True
                rbKatetaxthi.Checked = False
                txtTransferSubjects.Text = ""
                rbPromoted_No.Checked = False
                txtComments.Text = ""
                txtReceiptNo.Text = ""
                ParentTRN.Text = ""
                lblRegistrant.Text = TeacherIs
                dtpRegDate.Value = CDate(GetDateTimeFromSQLServer.ToString("yyyy/MM/dd"))
                txtresSchoolYear.Text = schoolyear
                cmbresegment.Text = ""
                dtereRegDate.Value = CDate(GetDateTimeFromSQLServer.ToString("yyyy/MM/dd"))
                lblreRegistrant.Text = TeacherIs
                txtreReceiptNo.Text = ""
                ParentreTRN.Text = ""
                txtFinalGrade.Text = ""
                Dim GB12 = CType(mnTP.Controls(GroupBox12), GroupBox)
                Dim GB13 = CType(mnTP.Controls(GroupBox13), GroupBox)
                GB12.Enabled = True
                GB13.Enabled = True
            Next
        End If
        ' Each completed load returns to the first tab with focus on the sex combo.
        TabControl1.SelectedTab = TabPage1
        cmbSex.Select()
        ' Dirty tracking is reset and reattached last, after all the programmatic assignments
        ' above.
        Call ClearSetIsDirty()
        AddDirtyEvent(Me)
        Me.Cursor = Cursors.Default
    End Sub
End Class
