' Rebuilds one student's stored records from the registration form. After ValidateDataBeforeSaving
' passes, it reads the stored AM and OriginatingSchool for _StudentID, deletes and reinserts the
' student's tblRegistration_OtherInfo rows, then the tblRegistration_Registration rows, and
' finally the tblRegistration_Students row. Every statement is built as SQL text and sent through
' RunSqlAccessR, and free-text values pass through SqlText so that embedded single quotes are
' doubled. The order matters: the old registration rows are read before they are deleted, so
' past-year OMP and reOMP values can be written back. Up to three registration panels share one
' set of local variables, and each panel yields at most one registration row.
Imports System.Data.SqlClient

Partial Public Class frmRegistration_RegisterStudent
    Inherits Form

    ''' <summary>
    ''' Escapes a value for use between single quotes in the SQL text built below. Each ' becomes
    ''' '', so O'Neil is written as 'O''Neil' and the quote does not end the literal early. A
    ''' Nothing value becomes an empty string rather than reaching value.Replace, which would throw
    ''' on Nothing; grid cells that were never filled arrive here as Nothing.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Saves by deleting and re-inserting rather than updating in place. Each table's rows for the
    ''' student are removed and written again from the form, so any column that these INSERT
    ''' statements do not list gets whatever the table gives an omitted column on every save. The
    ''' wait cursor is shown while this runs and is reset on both exit paths.
    ''' </summary>
    Private Sub SaveChanges()
        Me.Cursor = Cursors.WaitCursor

        ' Validation runs before anything is read or deleted, so a rejected form leaves the
        ' database as it was. The cursor must be reset here because Exit Sub skips the reset at
        ' the end of the method.
        If Not ValidateDataBeforeSaving() Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' A holds the SQL text of each statement in turn; every assignment replaces the previous
        ' statement completely before it is sent.
        Dim A As String
        Dim dtStudent As DataTable
        ' The registration-panel variables declared here are shared by the three panels processed
        ' further down. Each panel overwrites them in turn before writing its own row.
        Dim regNumber, className, segment, schoolYear, registrationNumber, schoolOfOrigin As String
        Dim promoted, katetaxthi As Boolean
        Dim transferSubjects, comments, receiptNo, regDate, registrant, reSchoolYear, reSegment, reRegDate, reRegistrant, reReceiptNo, excursionReceiptNo, excursionReReceiptNo, finalGrade As String
        Dim stasimos As Boolean
        Dim reOMP, idNumber, sex, lastName, firstName, fatherName, motherName, birthPlace, dateOfBirth, citizenship, religiousStatus As String
        Dim refugee As Boolean
        Dim refFrom, refID, stMobNo, stEmail, nationality, omp, homeAddress, postalCode, townVillage, homeLandLine As String
        Dim fProfession, fEducation, fOrigin, fOriginTown, fWorkAddress, fWorkPhone, fEmail, fMobPhone As String
        Dim mProfession, mEducation, mOrigin, mOriginTown, mWorkAddress, mWorkPhone, mEmail, mMobPhone As String
        Dim noOfChildren, noOfMarriedChildren As String
        Dim defaultTel As Integer
        Dim studentWorks As Boolean
        Dim studentWorkInfo As String
        Dim privateLessons, hasHisOwnRoom As Boolean
        Dim exclude, fatherLastName, motherLastName, passport, guardianName, guardianLastName As String
        Dim largeFamily As Boolean
        Dim arrivalYear As Integer
        Dim stayPermitNumber, lastNameRoman, firstNameRoman, fatherCommunicationLanguage, motherCommunicationLanguage As String
        Dim fatherRefugee, motherRefugee As Boolean
        Dim fatherHomeAddress, fatherTownVillage, fatherPostalCode, fatherHomePhone As String
        Dim motherHomeAddress, motherTownVillage, motherPostalCode, motherHomePhone As String
        Dim fatherLivingStatus, motherLivingStatus As String
        Dim guardianProperty, guardianPhoneNumber, arc, politicalRefugeeNo As String
        Dim fatherRefugeeFrom, fatherRefugeeID, motherRefugeeFrom, motherRefugeeID As String
        Dim defaultEmail As Integer
        ' The AM written to every new row is the first non-empty registration number among the
        ' three panels. For example, panel 1 empty, panel 2 "1234" and panel 3 "5678" gives
        ' "1234"; if all three are empty, the result is panel 3's empty text.
        regNumber = If(txtRegistrationNumber.Text <> "", txtRegistrationNumber.Text, If(txtRegistrationNumber2.Text <> "", txtRegistrationNumber2.Text, txtRegistrationNumber3.Text))
        ' These are the defaults for panel 1's main-registration fields. Panel 1 has no Else
        ' branch that resets them, so when only its re-registration receipt is filled, its row
        ' receives these values: empty text, promoted True, the other flags False and regDate from
        ' the server.
        className = ""
        segment = ""
        schoolYear = ""
        registrationNumber = ""
        schoolOfOrigin = ""
        promoted = True
        katetaxthi = False
        transferSubjects = ""
        comments = ""
        receiptNo = ""
        ' Whatever GetDateTimeFromSQLServer returns is stored in a String as it is, not
        ' reformatted to yyyy/MM/dd as the dates taken from the panels are.
        regDate = GetDateTimeFromSQLServer()
        registrant = ""
        reSchoolYear = ""
        reSegment = ""
        reRegDate = ""
        reRegistrant = ""
        reReceiptNo = ""
        excursionReceiptNo = ""
        excursionReReceiptNo = ""
        finalGrade = ""
        stasimos = False
        idNumber = txtID.Text
        sex = cmbSex.Text
        lastName = txtLastName.Text
        firstName = txtFirstName.Text
        fatherName = txtFatherName.Text
        motherName = txtMotherName.Text
        birthPlace = txtBirthPlace.Text
        ' The custom format gives year, month and day with leading zeros, so 5 March 2010 becomes
        ' 2010/03/05. In a .NET custom format the "/" is the current culture's date separator, so
        ' the text depends on the machine's regional settings.
        dateOfBirth = dtpDateOfBirth.Value.ToString("yyyy/MM/dd")
        citizenship = txtCitizenship.Text
        religiousStatus = txtReligion.Text
        ' Refugee status comes from the yes radio button only. When it is not checked, the origin
        ' and ID boxes are ignored and empty strings are stored, even if those boxes still hold
        ' text.
        refugee = rbRefYes.Checked
        refFrom = If(refugee = True, txtRefFrom.Text, "")
        refID = If(refugee = True, txtRefID.Text, "")
        stMobNo = txtStMobNo.Text
        stEmail = txtStEmail.Text
        nationality = txtNationality.Text
        omp = txtOMP.Text
        homeAddress = txtHomeAddress.Text
        postalCode = txtPostCode.Text
        townVillage = txtTownVillage.Text
        homeLandLine = txtHomeLandLine.Text
        fProfession = txtF_Profession.Text
        fEducation = cbF_Education.Text
        fOrigin = txtF_Origin.Text
        fOriginTown = txtF_Origin_Town.Text
        fWorkAddress = txtF_WorkAddress.Text
        fWorkPhone = txtF_WorkPhone.Text
        fEmail = txtF_Email.Text
        fMobPhone = txtF_MobPhone.Text
        mProfession = txtM_Profession.Text
        mEducation = cbM_Education.Text
        mOrigin = txtM_Origin.Text
        mOriginTown = txtM_Origin_Town.Text
        mWorkAddress = txtM_WorkAddress.Text
        mWorkPhone = txtM_WorkPhone.Text
        mEmail = txtM_Email.Text
        mMobPhone = txtM_MobPhone.Text
        noOfChildren = cmbNoOfChildren.Text
        noOfMarriedChildren = cmbNoOfMarriedChildren.Text
        ' First choice from the tick boxes: 5 when both father and mother are ticked, 2 for father
        ' only, 3 for mother only, 0 for neither.
        If cbFather.Checked = True And cbMother.Checked = True Then
            defaultTel = 5
        ElseIf cbFather.Checked = True Then
            defaultTel = 2
        ElseIf cbMother.Checked = True Then
            defaultTel = 3
        Else
            defaultTel = 0
        End If
        ' The first choice is then corrected against the mobile numbers actually entered, so the
        ' stored code never points at an empty mobile box. Father ticked with an empty father
        ' mobile and a filled mother mobile gives 3. Both ticked with only the mother mobile
        ' filled drops 5 to 3. Both ticked with both mobiles empty gives 0. Code 0 is never
        ' raised, even when mobiles are filled.
        Select Case defaultTel
            Case 2
                If txtF_MobPhone.Text = "" Then
                    If Not txtM_MobPhone.Text = "" Then
                        defaultTel = 3
                    Else
                        defaultTel = 0
                    End If
                End If
            Case 3
                If txtM_MobPhone.Text = "" Then
                    If Not txtF_MobPhone.Text = "" Then
                        defaultTel = 2
                    Else
                        defaultTel = 0
                    End If
                End If
            Case 5
                ' Or evaluates both sides, which does no harm here. The block runs when at least
                ' one mobile is missing and falls back to whichever one is present, testing the
                ' father first; with both filled, code 5 stays.
                If txtF_MobPhone.Text = "" Or txtM_MobPhone.Text = "" Then
                    If Not txtF_MobPhone.Text = "" Then
                        defaultTel = 2
                    ElseIf Not txtM_MobPhone.Text = "" Then
                        defaultTel = 3
                    Else
                        defaultTel = 0
                    End If
                End If
        End Select
        ' These three answers are read from the yes radio buttons alone, so an unanswered question
        ' is stored as False, the same as an explicit no.
        studentWorks = rbStudentWorks_Yes.Checked
        studentWorkInfo = txtStudentWorks.Text
        privateLessons = rbPrivateLessonsInfo_Yes.Checked
        hasHisOwnRoom = rbRoomMates_Yes.Checked
        ' exclude is a String, so False is stored as the text "False", and every save writes that
        ' value whatever was stored before.
        exclude = False
        fatherLastName = txtFatherLastName.Text
        motherLastName = txtMotherLastName.Text
        passport = txtPassport.Text
        guardianName = txtGuardianName.Text
        guardianLastName = txtGuardianLastname.Text
        largeFamily = chkLargeFamily.Checked
        ' Val reads the leading numeric part and ignores the rest: "2015" and "2015 approx" both
        ' give 2015, and an empty or non-numeric box gives 0. The result is inserted unquoted into
        ' the student row.
        arrivalYear = CInt(Val(txtArrivalYear.Text))
        stayPermitNumber = txtStayPermitNumber.Text
        lastNameRoman = txtLastNameRoman.Text
        firstNameRoman = txtFirstNameRoman.Text
        fatherCommunicationLanguage = txtFatherCommunicationLanguage.Text
        motherCommunicationLanguage = txtMotherCommunicationLanguage.Text
        ' The 1 or 0 chosen here is converted to the Boolean variable, so the student row receives
        ' the text 'True' or 'False'. Only an exact match on ΝΑΙ counts as set; any other text, or
        ' an empty combo box, gives False.
        fatherRefugee = If(cbFatherRefugee.Text = "ΝΑΙ", 1, 0)
        motherRefugee = If(cbMotherRefugee.Text = "ΝΑΙ", 1, 0)
        fatherHomeAddress = txtFatherHomeAddress.Text
        fatherTownVillage = txtFatherTownVillage.Text
        fatherPostalCode = txtFatherpostalCode.Text
        fatherHomePhone = txtFatherHomePhone.Text
        motherHomeAddress = txtMotherHomeAddress.Text
        motherTownVillage = txtMotherTownVillage.Text
        motherPostalCode = txtMotherPostalCode.Text
        motherHomePhone = txtMotherHomePhone.Text
        ' The living-status combo text is mapped to a number by exact match: the first listed
        ' option gives 1, the second 2 and the third 0. Any other text, including an empty
        ' selection, also gives 1. The number is kept as text and later inserted unquoted, so the
        ' column receives a numeric literal.
        fatherLivingStatus = If(cbFatherLivingStatus.Text = "Μένει με την οικογένεια", 1, If(cbFatherLivingStatus.Text = "Δεν Μένει με την οικογένεια", 2, If(cbFatherLivingStatus.Text = "Απεβίωσε", 0, 1)))
        motherLivingStatus = If(cbMotherLivingStatus.Text = "Μένει με την οικογένεια", 1, If(cbMotherLivingStatus.Text = "Δεν Μένει με την οικογένεια", 2, If(cbMotherLivingStatus.Text = "Απεβίωσε", 0, 1)))
        guardianProperty = txtGuardianProperty.Text
        guardianPhoneNumber = txtGuardianPhoneNumber.Text
        arc = txtARC.Text
        politicalRefugeeNo = txtPoliticalRefugeeNo.Text
        fatherRefugeeFrom = txtFatherRefugee_From.Text
        fatherRefugeeID = txtFatherRefugee_ID.Text
        motherRefugeeFrom = txtMotherRefugee_From.Text
        motherRefugeeID = txtMotherRefugee_ID.Text
        ' Same scheme as defaultTel, applied to the email tick boxes and the father and mother
        ' email boxes: 5 for both, 2 for father, 3 for mother, 0 for neither. The Select below
        ' then corrects the code so it never points at an empty email box.
        If chkEmailFather.Checked = True And chkEmailMother.Checked = True Then
            defaultEmail = 5
        ElseIf chkEmailFather.Checked = True Then
            defaultEmail = 2
        ElseIf chkEmailMother.Checked = True Then
            defaultEmail = 3
        Else
            defaultEmail = 0
        End If
        Select Case defaultEmail
            Case 2
                If txtF_Email.Text = "" Then
                    If Not txtM_Email.Text = "" Then
                        defaultEmail = 3
                    Else
                        defaultEmail = 0
                    End If
                End If
            Case 3
                If txtM_Email.Text = "" Then
                    If Not txtF_Email.Text = "" Then
                        defaultEmail = 2
                    Else
                        defaultEmail = 0
                    End If
                End If
            Case 5
                ' For example, with both ticked, the father email filled and the mother email
                ' empty, the Or is true and the father box is non-empty, so the code becomes 2.
                If txtF_Email.Text = "" Or txtM_Email.Text = "" Then
                    If Not txtF_Email.Text = "" Then
                        defaultEmail = 2
                    ElseIf Not txtM_Email.Text = "" Then
                        defaultEmail = 3
                    Else
                        defaultEmail = 0
                    End If
                End If
        End Select


        ' The stored AM and OriginatingSchool are read before anything is deleted. AM identifies
        ' the existing extra-information and registration rows to remove. OriginatingSchool has no
        ' control in this method, so it is carried from the old student row into the recreated
        ' one.
        A = "SELECT AM, OriginatingSchool FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        dtStudent = RunSqlAccessR(A, -10, 0)
        ' Assigning 0 to a String gives "0". If no student row exists for _StudentID, the deletes
        ' below therefore target AM '0'.
        Dim am2 As String = 0
        Dim originatingSchool = ""
        If dtStudent.Rows.Count > 0 Then
            am2 = dtStudent.Rows(0)("AM")
            ' ToString turns a database null into an empty string, so a student with no stored
            ' originating school writes '' back.
            originatingSchool = dtStudent.Rows(0)("OriginatingSchool").ToString
        End If

        ' All extra-information rows for the stored AM are removed and then rebuilt one item at a
        ' time. The delete uses the stored AM while every insert below uses regNumber, so if the
        ' registration number was changed on the form, the rebuilt rows appear under the new
        ' number.
        A = "DELETE FROM tblRegistration_OtherInfo WHERE AM = '" & SqlText(am2) & "'"
        RunSqlAccessR(A, -10, 0)

        ' Save children details
        For Each row As DataGridViewRow In dgvChildDetails.Rows
            ' Each tblRegistration_OtherInfo row carries a single item. The columns for that item
            ' are filled, every other text column is empty, CustomFieldCode is 0 and
            ' CustomFieldAns is 'False' (a Boolean False concatenated into text). One student
            ' therefore has many rows, told apart by which column is non-empty.
            Dim BrotherName As String = row.Cells(0).Value
            Dim YearOfBirth As String = row.Cells(1).Value
            Dim Occupation As String = row.Cells(2).Value

            ' This loop does not skip the grid's new-row placeholder, unlike the loops below. That
            ' row's cell values are Nothing, and in Visual Basic a Nothing string compares equal
            ' to "", so the all-empty test skips it anyway. A row is saved when at least one of
            ' its three cells has text.
            If Not (BrotherName = "" And YearOfBirth = "" And Occupation = "") Then
                A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos,OutOfSchoolActivities) " &
                " VALUES ('" & SqlText(regNumber) & "' ,'" & SqlText(BrotherName) & "' ,'" & SqlText(YearOfBirth) & "' ,'" & SqlText(Occupation) & "' ,'' ,'' ," &
                "'', '', '', '', '', '', '', '', '', '', '', '', '', " & 0 & ", '" & False & "', '', '', '', '', '')"
                RunSqlAccessR(A, -10, 0)
            End If
        Next

        For Each row As DataGridViewRow In dgvPrivateLessonsInfo.Rows
            ' The placeholder row at the bottom of an editable grid holds no entered data and is
            ' skipped explicitly.
            If row.IsNewRow = True Then
                Continue For
            End If
            Dim Lesson As String = row.Cells(0).Value
            Dim Purpose As String = row.Cells(1).Value

            ' A lesson row is saved if either the lesson or the purpose cell has text, with both
            ' values placed in their own columns of the same row.
            If Not (Lesson = "" And Purpose = "") Then
                A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos, OutOfSchoolActivities) " &
                " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'" & SqlText(Lesson) & "' ,'" & SqlText(Purpose) & "' ," &
                "'', '', '', '', '', '', '', '', '', '', '', '', '', " & 0 & ", '" & False & "', '', '', '', '', '')"
                RunSqlAccessR(A, -10, 0)
            End If
        Next

        For Each row As DataGridViewRow In dgvRoomMates.Rows
            If row.IsNewRow = True Then
                Continue For
            End If
            Dim RoomMateName As String = row.Cells(0).Value

            ' One row per room-mate name; blank names are dropped, so clearing a grid row removes
            ' it from the table on the next save.
            If Not RoomMateName = "" Then
                A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos, OutOfSchoolActivities) " &
                " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'" & SqlText(RoomMateName) & "', " &
                "'', '', '', '', '', '', '', '', '', '', '', '', " & 0 & ", '" & False & "', '', '', '', '', '')"
                RunSqlAccessR(A, -10, 0)
            End If
        Next

        For Each row As DataGridViewRow In dgvGuardian.Rows
            If row.IsNewRow = True Then
                Continue For
            End If
            ' The cell is looked up by column name, so the grid must have a column named Guardian.
            ' Its value fills the eighth column in the list, Guardian, after six empty columns.
            Dim Guardian As String = row.Cells("Guardian").Value

            If Not Guardian = "" Then
                A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos, OutOfSchoolActivities) " &
                " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', '" & SqlText(Guardian) & "', " &
                "'', '', '', '', '', '', '', '', '', '', '', " & 0 & ", '" & False & "', '', '', '', '', '')"
                RunSqlAccessR(A, -10, 0)
            End If
        Next

        For Each row As DataGridViewRow In dgvChildKeeper.Rows
            If row.IsNewRow = True Then
                Continue For
            End If
            ' Same pattern as the guardian grid: the grid needs a column named ChildKeeper, and
            ' only non-empty values are saved.
            Dim ChildKeeper As String = row.Cells("ChildKeeper").Value

            If Not ChildKeeper = "" Then
                A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos, OutOfSchoolActivities) " &
                " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', '', '" & SqlText(ChildKeeper) & "', " &
                "'', '', '', '', '', '', '', '', '', '', " & 0 & ", '" & False & "', '', '', '', '', '')"
                RunSqlAccessR(A, -10, 0)
            End If
        Next

        For Each row As DataGridViewRow In dgvEmergencyContact.Rows
            If row.IsNewRow = True Then
                Continue For
            End If
            Dim ContactPerson As String = row.Cells("ContactPerson").Value
            Dim ContactNumber As String = row.Cells("ContactNumber").Value
            Dim ContactRelationship As String = row.Cells("ContactRelationship").Value

            ' An emergency contact is saved if any of its three cells has text. The three values
            ' go into ContactPerson, ContactNumber and ContactRelationship of one row, and partly
            ' filled contacts are kept as entered.
            If Not (ContactPerson = "" And ContactNumber = "" And ContactRelationship = "") Then
                A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos, OutOfSchoolActivities) " &
                " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', '', '', '" & SqlText(ContactPerson) & "', '" & SqlText(ContactNumber) & "', '" & SqlText(ContactRelationship) & "', " &
                "'', '', '', '', '', '', '', " & 0 & ", '" & False & "', '', '', '', '', '')"
                RunSqlAccessR(A, -10, 0)
            End If
        Next

        For Each row As DataGridViewRow In dgvStudentNativeLanguage.Rows
            If row.IsNewRow = True Then
                Continue For
            End If
            Dim StudentNativeLanguage As String = row.Cells("StudentNativeLanguage").Value

            ' Each native language entered becomes its own row with only StudentNativeLanguage
            ' filled.
            If Not StudentNativeLanguage = "" Then
                A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos, OutOfSchoolActivities) " &
                " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', " &
                "'', '', '', '', '', '', '', '', '', '', '', '" & SqlText(StudentNativeLanguage) & "', " & 0 & ", '" & False & "', '', '', '', '', '')"
                RunSqlAccessR(A, -10, 0)
            End If
        Next

        ' Each free-text box below produces at most one row, and only when the box is not empty.
        ' Clearing a box therefore removes its row on the next save.
        Dim StudentHealthProblems As String = txtStudentHealthProblems.Text

        If Not StudentHealthProblems = "" Then


            A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos, OutOfSchoolActivities) " &
            " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', " &
            "'', '', '', '', '', '" & SqlText(StudentHealthProblems) & "', '', '', '', '', '', '', " & 0 & ", '" & False & "', '', '', '', '', '')"
            RunSqlAccessR(A, -10, 0)
        End If

        Dim StudentHealthProblems_Contact As String = txtStudentHealthProblems_Contact.Text

        If Not StudentHealthProblems_Contact = "" Then
            A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos, OutOfSchoolActivities) " &
            " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', " &
            "'', '', '', '', '', '', '" & SqlText(StudentHealthProblems_Contact) & "', '', '', '', '', '', " & 0 & ", '" & False & "', '', '', '', '', '')"
            RunSqlAccessR(A, -10, 0)
        End If

        Dim PublicHelp_Any As String = txtPublicHelp_Any.Text

        If Not PublicHelp_Any = "" Then
            A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos, OutOfSchoolActivities) " &
            " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', " &
            "'', '', '', '', '', '', '', '" & SqlText(PublicHelp_Any) & "', '', '', '', '', " & 0 & ", '" & False & "', '', '', '', '', '')"
            RunSqlAccessR(A, -10, 0)
        End If

        ' The yes/no flags produce a row whether ticked or not: ticked gives ΝΑΙ and unticked
        ' gives ΟΧΙ, so every save writes one row for each flag. These fixed literals contain no
        ' quote and are concatenated without SqlText.
        Dim PublicHelp_EEE As String

        If chkPublicHelp_EEE_Yes.Checked = True Then
            PublicHelp_EEE = "ΝΑΙ"
        Else
            PublicHelp_EEE = "ΟΧΙ"
        End If

        A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos, OutOfSchoolActivities) " &
        " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', " &
        "'', '', '', '', '', '', '', '', '" & PublicHelp_EEE & "', '', '', '', " & 0 & ", '" & False & "', '', '', '', '', '')"
        RunSqlAccessR(A, -10, 0)

        ' Facilities follows the free-text rule: a row only when the box has text, in the
        ' Facilities column.
        Dim Facilities As String = txtFacilities.Text

        If Not Facilities = "" Then

            A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos, OutOfSchoolActivities) " &
            " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', " &
            "'', '', '', '', '', '', '', '', '', '" & SqlText(Facilities) & "', '', '', " & 0 & ", '" & False & "', '', '', '', '', '')"
            RunSqlAccessR(A, -10, 0)
        End If

        Dim OtherProblems As String = txtOtherProblems.Text

        If Not OtherProblems = "" Then
            A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos,OutOfSchoolActivities) " &
            " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', " &
            "'', '', '', '', '', '', '', '', '', '', '" & SqlText(OtherProblems) & "', '', " & 0 & ", '" & False & "', '', '', '', '', '')"
            RunSqlAccessR(A, -10, 0)
        End If

        ' Psycho sits after CustomFieldCode and CustomFieldAns in the column list, so the 0 and
        ' 'False' come before its value in the VALUES list.
        Dim Psycho As String = txtPsycho.Text

        If Not Psycho = "" Then

            A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos,OutOfSchoolActivities) " &
            " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', " &
            "'', '', '', '', '', '', '', '', '', '', '', '', " & 0 & ", '" & False & "', '" & SqlText(Psycho) & "', '', '', '', '')"
            RunSqlAccessR(A, -10, 0)
        End If

        Dim Help_SocialServices As String

        ' Help_SocialServices is written every save, as ΝΑΙ or ΟΧΙ, like the other flag rows.
        If chkHelp_SocialServices_Yes.Checked = True Then
            Help_SocialServices = "ΝΑΙ"
        Else
            Help_SocialServices = "ΟΧΙ"
        End If

        A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos,OutOfSchoolActivities) " &
        " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', " &
        "'', '', '', '', '', '', '', '', '', '', '', '', " & 0 & ", '" & False & "', '', '" & Help_SocialServices & "', '', '', '')"
        RunSqlAccessR(A, -10, 0)

        Dim LeaveAfter6 As String

        If chkLeaveAfter6_Yes.Checked = True Then
            LeaveAfter6 = "ΝΑΙ"
        Else
            LeaveAfter6 = "ΟΧΙ"
        End If

        A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos,OutOfSchoolActivities) " &
                " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', " &
                "'', '', '', '', '', '', '', '', '', '', '', '', " & 0 & ", '" & False & "', '', '', '" & LeaveAfter6 & "', '', '')"
        RunSqlAccessR(A, -10, 0)

        Dim PublishPhotos As String

        If chkPublishPhotos_Yes.Checked = True Then
            PublishPhotos = "ΝΑΙ"
        Else
            PublishPhotos = "ΟΧΙ"
        End If

        A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos,OutOfSchoolActivities) " &
        " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', " &
        "'', '', '', '', '', '', '', '', '', '', '', '', " & 0 & ", '" & False & "', '', '', '', '" & PublishPhotos & "', '')"
        RunSqlAccessR(A, -10, 0)

        ' This is the last of the five flag rows written on every save; its value fills
        ' OutOfSchoolActivities, the final column.
        Dim OutOfSchoolActivities As String

        If chklblOutOfSchoolActivities_Yes.Checked = True Then
            OutOfSchoolActivities = "ΝΑΙ"
        Else
            OutOfSchoolActivities = "ΟΧΙ"
        End If

        A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns,Psycho,Help_SocialServices,LeaveAfter6,PublishPhotos, OutOfSchoolActivities) " &
        " VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', " &
        "'', '', '', '', '', '', '', '', '', '', '', '', " & 0 & ", '" & False & "', '', '', '', '', '" & OutOfSchoolActivities & "')"
        RunSqlAccessR(A, -10, 0)

        ' Enabled custom fields are read in CustomFieldOrder, and the nth field in that order is
        ' paired with the checkbox chkCustomField{n}_Yes on TabPage10; the first row (cnt 0) uses
        ' chkCustomField1_Yes. The pairing is purely by position, so the form needs a checkbox for
        ' every enabled field, numbered in the same order.
        Dim sql5 As String = "SELECT * FROM tblRegistration_CustomFields WHERE CustomFieldEnabled=1 ORDER BY CustomFieldOrder"
        Dim dtCustomFields As DataTable = RunSqlAccessR(sql5, -10, 0)
        Dim chkCustomField As System.Windows.Forms.CheckBox

        If dtCustomFields.Rows.Count > 0 Then
            For cnt As Integer = 0 To dtCustomFields.Rows.Count - 1
                ' In "chkCustomField" & cnt + 1 & "_Yes", the + is evaluated before the &, so cnt
                ' 2 gives chkCustomField3_Yes rather than the digits 2 and 1 joined together.
                chkCustomField = CType(TabControl1.TabPages("TabPage10").Controls("chkCustomField" & cnt + 1 & "_Yes"), CheckBox)

                ' This insert lists only the first 21 columns, so Psycho through
                ' OutOfSchoolActivities get whatever the table gives an omitted column.
                ' CustomFieldCode goes in unquoted from the custom-field row, and the checkbox
                ' state goes in as 'True' or 'False'.
                A = "INSERT INTO tblRegistration_OtherInfo (AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName, Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems,StudentNativeLanguage,CustomFieldCode,CustomFieldAns)" &
                "  VALUES ('" & SqlText(regNumber) & "' ,'' ,'' ,'' ,'' ,'' ,'', " &
                "'', '', '', '', '', '', '', '', '', '', '', '', " & dtCustomFields.Rows(cnt)("CustomFieldCode") & ", '" & chkCustomField.Checked & "')"

                RunSqlAccessR(A, -10, 0)
            Next
        End If

        Dim sql6 As String = "SELECT SchoolType FROM Settings"
        Dim settingsTable As DataTable = RunSqlAccessR(sql6, -10, 0)
        Dim schoolType As Integer = 3

        If settingsTable.Rows.Count > 0 Then
            schoolType = settingsTable.Rows(0)("SchoolType")
        End If

        ' The + is evaluated before the &, so a server year of 2024 gives the text 2024-2025. Only
        ' the calendar year of the server time is used.
        Dim year As Integer = GetDateTimeFromSQLServer.Year
        Dim currentSchoolYear As String = year & "-" & year + 1

        ' The existing registration rows are loaded into memory before they are deleted, because
        ' the panels below look up stored OMP and reOMP values in this table after the delete has
        ' run. Reversing these two steps would leave nothing to look up.
        A = "SELECT * FROM tblRegistration_Registration WHERE AM='" & SqlText(am2) & "'"
        Dim registrationTable As DataTable = RunSqlAccessR(A, -10, 0)

        ' As with the extra-information rows, the delete uses the stored AM while each panel's
        ' insert uses regNumber.
        A = "DELETE FROM tblRegistration_Registration WHERE AM = '" & SqlText(am2) & "'"
        RunSqlAccessR(A, -10, 0)


        ' if there are registration details
        If txtReceiptNo.Text <> "" Or txtreReceiptNo.Text <> "" Then

            ' if the main registration form is filled
            ' take details
            If txtReceiptNo.Text <> "" Then
                ' For each panel, the receipt number alone decides whether the main-registration
                ' part exists; the other fields are read only when it is filled.
                className = Me.cmbClass.Text
                schoolYear = txtSchoolYear.Text
                ' DataTable.Select filters the in-memory rows. The same quote doubling keeps a
                ' quote in the school year from breaking the filter expression.
                Dim rows() As DataRow = registrationTable.Select("AM='" & SqlText(am2) & "' AND SchoolYear='" & SqlText(schoolYear) & "'")

                ' A past school year that already has a stored row keeps its stored OMP; the
                ' current year, or any year with no stored row, takes the form's OMP. For example,
                ' with current year 2024-2025 and a panel year of 2022-2023 that has a stored row,
                ' the old OMP is written back.
                If rows.Count > 0 And schoolYear <> currentSchoolYear Then
                    ' The student row at the end takes txtOMP, not this stored past-year value.
                    omp = rows(0)("OMP").ToString
                Else
                    omp = txtOMP.Text
                End If

                segment = cmbSegment.Text
                schoolYear = Me.txtSchoolYear.Text
                registrationNumber = txtRegistrationNumber.Text
                schoolOfOrigin = Me.txtSchoolOfOrigin.Text
                promoted = rbPromoted_Yes.Checked
                katetaxthi = rbKatetaxthi.Checked
                transferSubjects = txtTransferSubjects.Text
                comments = txtComments.Text
                receiptNo = txtReceiptNo.Text
                regDate = dtpRegDate.Value.ToString("yyyy/MM/dd")
                registrant = lblRegistrant.Text
                excursionReceiptNo = txtParentReceiptNo.Text
                ' Commas become dots before Val reads the grade, so "15,5" becomes "15.5" and is
                ' stored as that text. A grade that Val reads as 0, including empty or non-numeric
                ' text, is stored as 0.
                finalGrade = If(Val(Replace(txtFinalGrade.Text, ",", ".")) <> 0, Replace(txtFinalGrade.Text, ",", "."), 0)
                ' stasimos is taken from the "not promoted" radio button, separately from
                ' promoted, and both are stored.
                stasimos = rbPromoted_No.Checked

            End If

            ' if a re-registration details form is filled
            ' take details
            If txtreReceiptNo.Text <> "" Then
                reSchoolYear = txtreSchoolYear.Text
                ' The re-registration part uses the same OMP rule, applied to reOMP and matched on
                ' reSchoolYear instead of SchoolYear.
                Dim rows() As DataRow = registrationTable.Select("AM='" & SqlText(am2) & "' AND reSchoolYear='" & SqlText(reSchoolYear) & "'")

                If rows.Count > 0 And reSchoolYear <> currentSchoolYear Then
                    reOMP = rows(0)("reOMP")
                Else
                    reOMP = txtOMP.Text
                End If

                reSchoolYear = txtreSchoolYear.Text
                reSegment = cmbreSegment.Text
                ' The re-registration date uses the same culture-dependent yyyy/MM/dd format as
                ' regDate.
                reRegDate = dtereRegDate.Value.ToString("yyyy/MM/dd")
                reRegistrant = Me.lblreRegistrant.Text
                reReceiptNo = txtreReceiptNo.Text
                excursionReReceiptNo = txtParentreReceiptNo.Text

            Else

                ' Without a re-registration receipt, every re-registration field is cleared, so
                ' the row carries empty re-registration columns and reRegDate is written as ''.
                reOMP = ""
                reSchoolYear = ""
                reSegment = ""
                reRegDate = ""
                reRegistrant = ""
                reReceiptNo = ""
                excursionReReceiptNo = ""

            End If

            ' The enclosing test already guarantees this condition. A panel with both receipts
            ' writes a single row holding the main and the re-registration data together.
            If txtReceiptNo.Text <> "" Or txtreReceiptNo.Text <> "" Then
                ' Text values pass through SqlText, while regDate and reRegDate go in as built.
                ' The Booleans promoted, katetaxthi and stasimos become the text 'True' or
                ' 'False'.
                A = "INSERT INTO dbo.tblRegistration_Registration (AM, Class, Segment, SchoolYear, RegistrationNumber, SchoolOfOrigin, Promoted, Katetaxthi, TransferSubjects, Comments, ReceiptNo, RegDate, Registrant, reSchoolYear, reSegment, reRegDate, reRegistrant, reReceiptNo, ExcursionReceiptNo, ExcursionreReceiptNo,OMP,FinalGrade,Stasimos,reOMP) " &
                    " VALUES (" & "'" & SqlText(regNumber) & "','" & SqlText(className) & "','" & SqlText(segment) & "','" & SqlText(schoolYear) & "','" & SqlText(registrationNumber) & "','" & SqlText(schoolOfOrigin) & "','" & promoted & "','" & katetaxthi & "','" & SqlText(transferSubjects) _
                     & "','" & SqlText(comments) & "','" & SqlText(receiptNo) & "','" & regDate & "','" & SqlText(registrant) & "','" & SqlText(reSchoolYear) & "','" & SqlText(reSegment) & "','" & reRegDate & "','" & SqlText(reRegistrant) & "','" & SqlText(reReceiptNo) & "','" & SqlText(excursionReceiptNo) & "','" & SqlText(excursionReReceiptNo) & "', '" & SqlText(omp) & "', '" _
                     & SqlText(finalGrade) & "', '" & stasimos & "', '" & SqlText(reOMP) & "')"

                RunSqlAccessR(A, -10, 0)

            End If

        End If

        ' FORM NUMBER 2
        If txtReceiptNo2.Text <> "" Or txtreReceiptNo2.Text <> "" Then

            ' main registration exists
            If txtReceiptNo2.Text <> "" Then
                ' Panel 2 repeats panel 1's logic with its own controls, including the past-year
                ' OMP lookup in registrationTable.
                className = Me.cmbClass2.Text
                schoolYear = Me.txtSchoolYear2.Text

                Dim rows() As DataRow = registrationTable.Select("AM='" & SqlText(am2) & "' AND SchoolYear='" & SqlText(schoolYear) & "'")

                If rows.Count > 0 And schoolYear <> currentSchoolYear Then
                    omp = rows(0)("OMP").ToString
                Else
                    omp = txtOMP.Text
                End If

                segment = Me.cmbSegment2.Text
                schoolYear = Me.txtSchoolYear2.Text
                registrationNumber = Me.txtRegistrationNumber2.Text
                schoolOfOrigin = Me.txtSchoolOfOrigin2.Text
                promoted = rbPromoted_Yes2.Checked
                katetaxthi = rbKatetaxthi2.Checked
                transferSubjects = txtTransferSubjects2.Text
                comments = txtComments2.Text
                receiptNo = Me.txtReceiptNo2.Text
                regDate = dtpRegDate2.Value.ToString("yyyy/MM/dd")
                registrant = Me.lblRegistrant2.Text
                excursionReceiptNo = Me.txtParentReceiptNo2.Text
                finalGrade = If(Val(Replace(txtFinalGrade2.Text, ",", ".")) <> 0, Replace(txtFinalGrade2.Text, ",", "."), 0)
                stasimos = rbPromoted_No2.Checked

            Else
                ' Panel 2 resets every main-registration variable here because they may still hold
                ' panel 1's values. Without this, a panel with only a re-registration receipt
                ' would repeat panel 1's class, receipt and grade in its row. omp falls back to
                ' the form's OMP.
                className = ""
                segment = ""
                schoolYear = ""
                registrationNumber = ""
                schoolOfOrigin = ""
                promoted = True
                katetaxthi = False
                transferSubjects = ""
                comments = ""
                receiptNo = ""
                ' With no main receipt on this panel, regDate is set back to the server time,
                ' matching the default panel 1 uses.
                regDate = GetDateTimeFromSQLServer()
                registrant = ""
                excursionReceiptNo = ""
                finalGrade = ""
                stasimos = False
                omp = txtOMP.Text
            End If

            ' re-registration exists
            If txtreReceiptNo2.Text <> "" Then

                reSchoolYear = Me.txtreSchoolYear2.Text

                Dim rows() As DataRow = registrationTable.Select("AM='" & SqlText(am2) & "' AND reSchoolYear='" & SqlText(reSchoolYear) & "'")

                ' Same rule as for OMP: a past re-registration year with a stored row keeps its
                ' stored reOMP, otherwise the form's OMP is used.
                If rows.Count > 0 And reSchoolYear <> currentSchoolYear Then
                    reOMP = rows(0)("reOMP")
                Else
                    reOMP = txtOMP.Text
                End If


                reSchoolYear = Me.txtreSchoolYear2.Text
                reSegment = Me.cmbreSegment2.Text
                reRegDate = dtereRegDate2.Value.ToString("yyyy/MM/dd")
                reRegistrant = Me.lblreRegistrant2.Text
                reReceiptNo = Me.txtreReceiptNo2.Text
                excursionReReceiptNo = Me.txtParentreReceiptNo2.Text

            Else

                ' These resets likewise keep panel 1's re-registration values out of panel 2's
                ' row.
                reSchoolYear = ""
                reSegment = ""
                reRegDate = ""
                reRegistrant = ""
                reReceiptNo = ""
                excursionReReceiptNo = ""
                reOMP = ""

            End If

            ' Each panel writes at most one row, so a student with all three panels filled gets
            ' three registration rows, all under regNumber.
            If txtReceiptNo2.Text <> "" Or txtreReceiptNo2.Text <> "" Then
                A = "INSERT INTO dbo.tblRegistration_Registration (AM, Class, Segment, SchoolYear, RegistrationNumber, SchoolOfOrigin, Promoted, Katetaxthi, TransferSubjects, Comments, ReceiptNo, RegDate, Registrant, reSchoolYear, reSegment, reRegDate, reRegistrant, reReceiptNo, ExcursionReceiptNo, ExcursionreReceiptNo,OMP,FinalGrade,Stasimos, reOMP) " &
                    " VALUES (" & "'" & SqlText(regNumber) & "','" & SqlText(className) & "','" & SqlText(segment) & "','" & SqlText(schoolYear) & "','" & SqlText(registrationNumber) & "','" & SqlText(schoolOfOrigin) & "','" & promoted & "','" & katetaxthi & "','" & SqlText(transferSubjects) _
                     & "','" & SqlText(comments) & "','" & SqlText(receiptNo) & "','" & regDate & "','" & SqlText(registrant) & "','" & SqlText(reSchoolYear) & "','" & SqlText(reSegment) & "','" & reRegDate & "','" & SqlText(reRegistrant) & "','" & SqlText(reReceiptNo) & "','" & SqlText(excursionReceiptNo) & "','" & SqlText(excursionReReceiptNo) & "', '" & SqlText(omp) & "', '" & SqlText(finalGrade) & "', '" & stasimos & "', '" & SqlText(reOMP) & "')"
                RunSqlAccessR(A, -10, 0)
            End If

        End If

        ' FORM NUMBER 3
        If txtReceiptNo3.Text <> "" Or txtreReceiptNo3.Text <> "" Then
            ' Panel 3 follows panel 2 step for step, with the third set of controls and its own
            ' resets in both Else branches.
            If txtReceiptNo3.Text <> "" Then
                className = Me.cmbClass3.Text

                schoolYear = Me.txtSchoolYear3.Text

                Dim rows() As DataRow = registrationTable.Select("AM='" & SqlText(am2) & "' AND SchoolYear='" & SqlText(schoolYear) & "'")

                If rows.Count > 0 And schoolYear <> currentSchoolYear Then
                    omp = rows(0)("OMP").ToString
                Else
                    omp = txtOMP.Text
                End If

                segment = Me.cmbSegment3.Text
                schoolYear = Me.txtSchoolYear3.Text
                registrationNumber = Me.txtRegistrationNumber3.Text
                schoolOfOrigin = Me.txtSchoolOfOrigin3.Text
                promoted = rbPromoted_Yes3.Checked
                katetaxthi = rbKatetaxthi3.Checked
                transferSubjects = txtTransferSubjects3.Text
                comments = txtComments3.Text
                receiptNo = Me.txtReceiptNo3.Text
                regDate = dtpRegDate3.Value.ToString("yyyy/MM/dd")
                registrant = Me.lblRegistrant3.Text
                excursionReceiptNo = Me.txtParentReceiptNo3.Text
                finalGrade = If(Val(Replace(txtFinalGrade3.Text, ",", ".")) <> 0, Replace(txtFinalGrade3.Text, ",", "."), 0)
                stasimos = rbPromoted_No3.Checked
            Else
                className = ""
                segment = ""
                schoolYear = ""
                registrationNumber = ""
                schoolOfOrigin = ""
                promoted = True
                katetaxthi = False
                transferSubjects = ""
                comments = ""
                receiptNo = ""
                regDate = GetDateTimeFromSQLServer()
                registrant = ""
                excursionReceiptNo = ""
                finalGrade = ""
                stasimos = False
                omp = txtOMP.Text
            End If

            ' re-registration exists
            If txtreReceiptNo3.Text <> "" Then

                reSchoolYear = Me.txtreSchoolYear3.Text


                Dim rows() As DataRow = registrationTable.Select("AM='" & SqlText(am2) & "' AND reSchoolYear='" & SqlText(reSchoolYear) & "'")

                If rows.Count > 0 And reSchoolYear <> currentSchoolYear Then
                    reOMP = rows(0)("reOMP")
                Else
                    reOMP = txtOMP.Text
                End If

                reSchoolYear = Me.txtreSchoolYear3.Text
                reSegment = Me.cmbreSegment3.Text
                reRegDate = dtereRegDate3.Value.ToString("yyyy/MM/dd")
                reRegistrant = Me.lblreRegistrant3.Text
                reReceiptNo = Me.txtreReceiptNo3.Text
                excursionReReceiptNo = Me.txtParentreReceiptNo3.Text
            Else
                reSchoolYear = ""
                reSegment = ""
                reRegDate = ""
                reRegistrant = ""
                reReceiptNo = ""
                excursionReReceiptNo = ""
                reOMP = ""
            End If

            If txtReceiptNo3.Text <> "" Or txtreReceiptNo3.Text <> "" Then
                A = "INSERT INTO tblRegistration_Registration (AM, Class, Segment, SchoolYear, RegistrationNumber, SchoolOfOrigin, Promoted, Katetaxthi, TransferSubjects, Comments, ReceiptNo, RegDate, Registrant, reSchoolYear, reSegment, reRegDate, reRegistrant, reReceiptNo, ExcursionReceiptNo, ExcursionreReceiptNo,OMP,FinalGrade, Stasimos,reOMP) " &
                    " VALUES (" & "'" & SqlText(regNumber) & "','" & SqlText(className) & "','" & SqlText(segment) & "','" & SqlText(schoolYear) & "','" & SqlText(registrationNumber) & "','" & SqlText(schoolOfOrigin) & "','" & promoted & "','" & katetaxthi & "','" & SqlText(transferSubjects) _
                     & "','" & SqlText(comments) & "','" & SqlText(receiptNo) & "','" & regDate & "','" & SqlText(registrant) & "','" & SqlText(reSchoolYear) & "','" & SqlText(reSegment) & "','" & reRegDate & "','" & SqlText(reRegistrant) & "','" & SqlText(reReceiptNo) & "','" & SqlText(excursionReceiptNo) & "','" & SqlText(excursionReReceiptNo) & "', '" & SqlText(omp) & "', '" & SqlText(finalGrade) & "', '" _
                     & stasimos & "', '" & SqlText(reOMP) & "')"
                RunSqlAccessR(A, -10, 0)

            End If

        End If
        ' The panels may have overwritten omp with a stored past-year value, so it is set back to
        ' the form's OMP before the student row is written.
        omp = txtOMP.Text
        ' The student row is replaced last, after its extra-information and registration rows, and
        ' is matched by StudentID as a quoted value. The insert below supplies every column this
        ' method knows, including OriginatingSchool carried over from the old row.
        A = "DELETE FROM tblRegistration_Students WHERE tblRegistration_StudentsID = '" & StudentID & "'"
        RunSqlAccessR(A, -10, 0)

        ' The Booleans refugee, studentWorks, privateLessons, hasHisOwnRoom, largeFamily,
        ' fatherRefugee and motherRefugee become the text 'True' or 'False', and exclude is
        ' already the text "False". defaultTel and defaultEmail go in as quoted numbers, while
        ' arrivalYear and the two living-status codes go in unquoted. dateOfBirth is inserted as
        ' formatted above, without SqlText.
        A = "INSERT INTO tblRegistration_Students (AM,ID,Sex,LastName,FirstName,FatherName,MotherName,BirthPlace,DateOfBirth,Citizenship,ReligiousStatus,Refugee,RefFrom,RefID,StMobNo,stEmail,Nationality,OMP,HomeAddress,PostalCode,TownVillage,HomeLandLine,F_Profession,F_Education,F_Origin,F_Origin_Town,F_WorkAddress,F_WorkPhone,F_Email,F_MobPhone,M_Profession,M_Education,M_Origin,M_Origin_Town,M_WorkAddress,M_WorkPhone,M_Email,M_MobPhone,NoOfChildren,NoOfMarriedChildren,DefaultTel,StudentWorks,StudentWorkInfo,PrivateLessons,HasHisOwnRoom,Exclude,FatherLastName,MotherLastName,Passport,GuardianName,GuardianLastName,LargeFamily,OriginatingSchool ,ArrivalYear,StayPermitNumber,LastNameRoman,FirstNameRoman,FatherCommunicationLanguage,MotherCommunicationLanguage,FatherRefugee,MotherRefugee,FatherHomeAddress,FatherTownVillage,FatherPostalCode,FatherHomePhone,MotherHomeAddress,MotherTownVillage,MotherPostalCode,MotherHomePhone,FatherLivingStatus,MotherLivingStatus,GuardianProperty,GuardianPhoneNumber, ARC, PoliticalRefugeeNo, FatherRefugee_From,FatherRefugee_ID, MotherRefugee_From,MotherRefugee_ID, DefaultEmail) " &
        " VALUES ('" & SqlText(regNumber) & "','" & SqlText(idNumber) & "','" & SqlText(sex) & "','" & SqlText(lastName) & "','" & SqlText(firstName) & "','" & SqlText(fatherName) & "','" & SqlText(motherName) & "','" & SqlText(birthPlace) & "','" & dateOfBirth & "','" & SqlText(citizenship) & "','" & SqlText(religiousStatus) & "','" & refugee & "','" & SqlText(refFrom) & "','" & SqlText(refID) & "','" & SqlText(stMobNo) & "','" & SqlText(stEmail) & "','" & SqlText(nationality) & "','" & SqlText(omp) & "','" & SqlText(homeAddress) & "','" & SqlText(postalCode) & "','" & SqlText(townVillage) & "','" & SqlText(homeLandLine) & "','" & SqlText(fProfession) & "','" & SqlText(fEducation) & "','" & SqlText(fOrigin) & "','" & SqlText(fOriginTown) & "','" & SqlText(fWorkAddress) & "','" & SqlText(fWorkPhone) & "','" & SqlText(fEmail) & "','" & SqlText(fMobPhone) & "','" & SqlText(mProfession) & "','" & SqlText(mEducation) & "','" & SqlText(mOrigin) & "','" & SqlText(mOriginTown) & "','" & SqlText(mWorkAddress) & "','" & SqlText(mWorkPhone) & "','" & SqlText(mEmail) & "','" & SqlText(mMobPhone) & "','" & SqlText(noOfChildren) & "','" & SqlText(noOfMarriedChildren) & "','" & defaultTel & "','" & studentWorks & "','" & SqlText(studentWorkInfo) & "','" & privateLessons & "','" & hasHisOwnRoom & "','" & exclude & "','" & SqlText(fatherLastName) & "','" & SqlText(motherLastName) & "','" & SqlText(passport) & "','" & SqlText(guardianName) & "','" & SqlText(guardianLastName) & "','" & largeFamily & "', '" & SqlText(originatingSchool) & "' , " & arrivalYear & ", '" & SqlText(stayPermitNumber) & "', '" & SqlText(lastNameRoman) & "', '" & SqlText(firstNameRoman) & "', '" & SqlText(fatherCommunicationLanguage) & "', '" & SqlText(motherCommunicationLanguage) & "', '" & fatherRefugee & "', '" & motherRefugee & "', '" & SqlText(fatherHomeAddress) & "', '" & SqlText(fatherTownVillage) & "', '" & SqlText(fatherPostalCode) & "', '" & SqlText(fatherHomePhone) & "', '" & SqlText(motherHomeAddress) & "', '" & SqlText(motherTownVillage) & "', '" & SqlText(motherPostalCode) & "', '" & SqlText(motherHomePhone) & "', " & fatherLivingStatus & ", " & motherLivingStatus & ", '" & SqlText(guardianProperty) & "', '" & SqlText(guardianPhoneNumber) & "', '" & SqlText(arc) & "', '" & SqlText(politicalRefugeeNo) & "', '" & SqlText(fatherRefugeeFrom) & "', '" & SqlText(fatherRefugeeID) & "', '" & SqlText(motherRefugeeFrom) & "', '" & SqlText(motherRefugeeID) & "', '" & defaultEmail & "')"

        ' This call passes _StudentID where every other call in the method passes -10;
        ' RunSqlAccessR decides what that argument does.
        RunSqlAccessR(A, _StudentID, 0)

        ' ClearSetIsDirty and the confirmation box run only after every statement above has been
        ' sent; a validation failure returns earlier and reaches neither.
        ClearSetIsDirty()
        MessageBox.Show("Η αποθήκευση ολοκληρώθηκε με επιτυχία", "Επιτυχία Αποθήκευσης", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        ' This restores the cursor that was set at the start, on the success path.
        Me.Cursor = Cursors.Default
    End Sub
End Class
