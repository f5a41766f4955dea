Partial Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtOMP = New System.Windows.Forms.ComboBox()
        Me.txtPoliticalRefugeeNo = New System.Windows.Forms.TextBox()
        Me.Label112 = New System.Windows.Forms.Label()
        Me.txtARC = New System.Windows.Forms.TextBox()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.txtNationality = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.dgvStudentNativeLanguage = New System.Windows.Forms.DataGridView()
        Me.StudentNativeLanguage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtCitizenship = New System.Windows.Forms.TextBox()
        Me.lblCitizenship = New System.Windows.Forms.Label()
        Me.txtTownVillage = New System.Windows.Forms.TextBox()
        Me.txtPostCode = New System.Windows.Forms.TextBox()
        Me.lblHomeAddress = New System.Windows.Forms.Label()
        Me.txtHomeAddress = New System.Windows.Forms.TextBox()
        Me.lblHomeLandLine = New System.Windows.Forms.Label()
        Me.txtHomeLandLine = New System.Windows.Forms.TextBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.txtStayPermitNumber = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txtArrivalYear = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtStudentAM = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPassport = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.txtReligion = New System.Windows.Forms.TextBox()
        Me.txtStEmail = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbSex = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtStMobNo = New System.Windows.Forms.TextBox()
        Me.dtpDateOfBirth = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbRefNo = New System.Windows.Forms.RadioButton()
        Me.rbRefYes = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.gbRefugee = New System.Windows.Forms.GroupBox()
        Me.txtRefFrom = New System.Windows.Forms.TextBox()
        Me.txtRefID = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblRefID = New System.Windows.Forms.Label()
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.txtBirthPlace = New System.Windows.Forms.TextBox()
        Me.txtFirstNameRoman = New System.Windows.Forms.TextBox()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.lblID = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblBirthPlace = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.txtLastNameRoman = New System.Windows.Forms.TextBox()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.chkNoEmail = New System.Windows.Forms.CheckBox()
        Me.cbNoSMS = New System.Windows.Forms.CheckBox()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.Label116 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.txtMotherRefugee_ID = New System.Windows.Forms.TextBox()
        Me.txtM_Origin_Town = New System.Windows.Forms.TextBox()
        Me.chkEmailMother = New System.Windows.Forms.CheckBox()
        Me.txtMotherRefugee_From = New System.Windows.Forms.TextBox()
        Me.cbMother = New System.Windows.Forms.CheckBox()
        Me.cbM_Education = New System.Windows.Forms.ComboBox()
        Me.txtM_MobPhone = New System.Windows.Forms.TextBox()
        Me.txtMotherHomePhone = New System.Windows.Forms.TextBox()
        Me.txtM_Email = New System.Windows.Forms.TextBox()
        Me.txtMotherTownVillage = New System.Windows.Forms.TextBox()
        Me.txtMotherPostalCode = New System.Windows.Forms.TextBox()
        Me.txtMotherHomeAddress = New System.Windows.Forms.TextBox()
        Me.txtM_WorkPhone = New System.Windows.Forms.TextBox()
        Me.txtM_WorkAddress = New System.Windows.Forms.TextBox()
        Me.txtM_Profession = New System.Windows.Forms.TextBox()
        Me.cbMotherRefugee = New System.Windows.Forms.ComboBox()
        Me.txtMotherCommunicationLanguage = New System.Windows.Forms.TextBox()
        Me.txtM_Origin = New System.Windows.Forms.TextBox()
        Me.txtMotherLastName = New System.Windows.Forms.TextBox()
        Me.txtMotherName = New System.Windows.Forms.TextBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.txtFatherRefugee_ID = New System.Windows.Forms.TextBox()
        Me.txtF_Origin_Town = New System.Windows.Forms.TextBox()
        Me.chkEmailFather = New System.Windows.Forms.CheckBox()
        Me.txtFatherRefugee_From = New System.Windows.Forms.TextBox()
        Me.cbFather = New System.Windows.Forms.CheckBox()
        Me.cbF_Education = New System.Windows.Forms.ComboBox()
        Me.txtF_MobPhone = New System.Windows.Forms.TextBox()
        Me.txtFatherHomePhone = New System.Windows.Forms.TextBox()
        Me.txtF_Email = New System.Windows.Forms.TextBox()
        Me.txtFatherpostalCode = New System.Windows.Forms.TextBox()
        Me.txtFatherTownVillage = New System.Windows.Forms.TextBox()
        Me.txtFatherHomeAddress = New System.Windows.Forms.TextBox()
        Me.txtF_WorkPhone = New System.Windows.Forms.TextBox()
        Me.txtF_WorkAddress = New System.Windows.Forms.TextBox()
        Me.txtF_Profession = New System.Windows.Forms.TextBox()
        Me.cbFatherRefugee = New System.Windows.Forms.ComboBox()
        Me.txtFatherCommunicationLanguage = New System.Windows.Forms.TextBox()
        Me.txtF_Origin = New System.Windows.Forms.TextBox()
        Me.txtFatherLastName = New System.Windows.Forms.TextBox()
        Me.txtFatherName = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label115 = New System.Windows.Forms.Label()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.txtGuardianLastname = New System.Windows.Forms.TextBox()
        Me.txtGuardianProperty = New System.Windows.Forms.TextBox()
        Me.txtGuardianPhoneNumber = New System.Windows.Forms.TextBox()
        Me.txtGuardianName = New System.Windows.Forms.TextBox()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.dgvChildKeeper = New System.Windows.Forms.DataGridView()
        Me.ChildKeeper = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.dgvGuardian = New System.Windows.Forms.DataGridView()
        Me.Guardian = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbMotherLivingStatus = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cbFatherLivingStatus = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.chkLargeFamily = New System.Windows.Forms.CheckBox()
        Me.dgvChildDetails = New System.Windows.Forms.DataGridView()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cmbNoOfMarriedChildren = New System.Windows.Forms.ComboBox()
        Me.cmbNoOfChildren = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.dgvPrivateLessonsInfo = New System.Windows.Forms.DataGridView()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.rbPrivateLessonsInfo_No = New System.Windows.Forms.RadioButton()
        Me.rbPrivateLessonsInfo_Yes = New System.Windows.Forms.RadioButton()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.dgvRoomMates = New System.Windows.Forms.DataGridView()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.rbRoomMates_No = New System.Windows.Forms.RadioButton()
        Me.rbRoomMates_Yes = New System.Windows.Forms.RadioButton()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.txtStudentWorks = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.rbStudentWorks_No = New System.Windows.Forms.RadioButton()
        Me.rbStudentWorks_Yes = New System.Windows.Forms.RadioButton()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.chklblOutOfSchoolActivities_No = New System.Windows.Forms.CheckBox()
        Me.chklblOutOfSchoolActivities_Yes = New System.Windows.Forms.CheckBox()
        Me.lblOutOfSchoolActivities = New System.Windows.Forms.Label()
        Me.chkPublishPhotos_No = New System.Windows.Forms.CheckBox()
        Me.chkPublishPhotos_Yes = New System.Windows.Forms.CheckBox()
        Me.lblPublishPhotos = New System.Windows.Forms.Label()
        Me.chkLeaveAfter6_No = New System.Windows.Forms.CheckBox()
        Me.chkLeaveAfter6_Yes = New System.Windows.Forms.CheckBox()
        Me.lblLeaveAfter6 = New System.Windows.Forms.Label()
        Me.dgvEmergencyContact = New System.Windows.Forms.DataGridView()
        Me.ContactPerson = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContactNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContactRelationship = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.chkHelp_SocialServices_No = New System.Windows.Forms.CheckBox()
        Me.chkHelp_SocialServices_Yes = New System.Windows.Forms.CheckBox()
        Me.Label114 = New System.Windows.Forms.Label()
        Me.txtPsycho = New System.Windows.Forms.TextBox()
        Me.Label113 = New System.Windows.Forms.Label()
        Me.txtOtherProblems = New System.Windows.Forms.TextBox()
        Me.chkOtherProblems_No = New System.Windows.Forms.CheckBox()
        Me.chkOtherProblems_Yes = New System.Windows.Forms.CheckBox()
        Me.Label104 = New System.Windows.Forms.Label()
        Me.txtFacilities = New System.Windows.Forms.TextBox()
        Me.chkFacilities_No = New System.Windows.Forms.CheckBox()
        Me.chkFacilities_Yes = New System.Windows.Forms.CheckBox()
        Me.Label103 = New System.Windows.Forms.Label()
        Me.Label101 = New System.Windows.Forms.Label()
        Me.chkPublicHelp_EEE_No = New System.Windows.Forms.CheckBox()
        Me.chkPublicHelp_EEE_Yes = New System.Windows.Forms.CheckBox()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.txtPublicHelp_Any = New System.Windows.Forms.TextBox()
        Me.chkPublicHelp_Any_No = New System.Windows.Forms.CheckBox()
        Me.chkPublicHelp_Any_Yes = New System.Windows.Forms.CheckBox()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.txtStudentHealthProblems_Contact = New System.Windows.Forms.TextBox()
        Me.chkStudentHealthProblems_Contact_No = New System.Windows.Forms.CheckBox()
        Me.chkStudentHealthProblems_Contact_Yes = New System.Windows.Forms.CheckBox()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.txtStudentHealthProblems = New System.Windows.Forms.TextBox()
        Me.chkStudentHealthProblems_No = New System.Windows.Forms.CheckBox()
        Me.chkStudentHealthProblems_Yes = New System.Windows.Forms.CheckBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.chkCustomField5_No = New System.Windows.Forms.CheckBox()
        Me.chkCustomField5_Yes = New System.Windows.Forms.CheckBox()
        Me.lblCustomField5 = New System.Windows.Forms.Label()
        Me.chkCustomField4_No = New System.Windows.Forms.CheckBox()
        Me.chkCustomField4_Yes = New System.Windows.Forms.CheckBox()
        Me.lblCustomField4 = New System.Windows.Forms.Label()
        Me.chkCustomField3_No = New System.Windows.Forms.CheckBox()
        Me.chkCustomField3_Yes = New System.Windows.Forms.CheckBox()
        Me.lblCustomField3 = New System.Windows.Forms.Label()
        Me.chkCustomField2_No = New System.Windows.Forms.CheckBox()
        Me.chkCustomField2_Yes = New System.Windows.Forms.CheckBox()
        Me.lblCustomField2 = New System.Windows.Forms.Label()
        Me.chkCustomField1_No = New System.Windows.Forms.CheckBox()
        Me.chkCustomField1_Yes = New System.Windows.Forms.CheckBox()
        Me.lblCustomField1 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.txtParentreReceiptNo = New System.Windows.Forms.TextBox()
        Me.lblParentreReceiptNo = New System.Windows.Forms.Label()
        Me.txtreReceiptNo = New System.Windows.Forms.TextBox()
        Me.lblreReceiptNo = New System.Windows.Forms.Label()
        Me.lblreRegistrant = New System.Windows.Forms.Label()
        Me.dtereRegDate = New System.Windows.Forms.DateTimePicker()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.cmbreSegment = New System.Windows.Forms.ComboBox()
        Me.txtreSchoolYear = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.lblreSegment = New System.Windows.Forms.Label()
        Me.lblreSchoolYear = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.txtFinalGrade = New System.Windows.Forms.TextBox()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.txtSchoolOfOrigin = New System.Windows.Forms.TextBox()
        Me.lblRegistrant = New System.Windows.Forms.Label()
        Me.rbPromoted_No = New System.Windows.Forms.RadioButton()
        Me.rbKatetaxthi = New System.Windows.Forms.RadioButton()
        Me.rbPromoted_Yes = New System.Windows.Forms.RadioButton()
        Me.dtpRegDate = New System.Windows.Forms.DateTimePicker()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtComments = New System.Windows.Forms.TextBox()
        Me.txtParentReceiptNo = New System.Windows.Forms.TextBox()
        Me.txtReceiptNo = New System.Windows.Forms.TextBox()
        Me.txtTransferSubjects = New System.Windows.Forms.TextBox()
        Me.txtRegistrationNumber = New System.Windows.Forms.TextBox()
        Me.txtSchoolYear = New System.Windows.Forms.TextBox()
        Me.cmbSegment = New System.Windows.Forms.ComboBox()
        Me.cmbClass = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lblParentReceiptNo = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lblReceiptNo = New System.Windows.Forms.Label()
        Me.lblComments = New System.Windows.Forms.Label()
        Me.lblSchoolOfOrigin = New System.Windows.Forms.Label()
        Me.lblRegistrationNumber = New System.Windows.Forms.Label()
        Me.lblSchoolYear = New System.Windows.Forms.Label()
        Me.lblSegment = New System.Windows.Forms.Label()
        Me.lblClass = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.txtParentreReceiptNo2 = New System.Windows.Forms.TextBox()
        Me.lblParentreReceiptNo2 = New System.Windows.Forms.Label()
        Me.txtreReceiptNo2 = New System.Windows.Forms.TextBox()
        Me.lblreReceiptNo2 = New System.Windows.Forms.Label()
        Me.lblreRegistrant2 = New System.Windows.Forms.Label()
        Me.dtereRegDate2 = New System.Windows.Forms.DateTimePicker()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cmbreSegment2 = New System.Windows.Forms.ComboBox()
        Me.txtreSchoolYear2 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.txtFinalGrade2 = New System.Windows.Forms.TextBox()
        Me.Label109 = New System.Windows.Forms.Label()
        Me.Label107 = New System.Windows.Forms.Label()
        Me.txtSchoolOfOrigin2 = New System.Windows.Forms.TextBox()
        Me.lblRegistrant2 = New System.Windows.Forms.Label()
        Me.rbPromoted_No2 = New System.Windows.Forms.RadioButton()
        Me.rbKatetaxthi2 = New System.Windows.Forms.RadioButton()
        Me.rbPromoted_Yes2 = New System.Windows.Forms.RadioButton()
        Me.dtpRegDate2 = New System.Windows.Forms.DateTimePicker()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.txtComments2 = New System.Windows.Forms.TextBox()
        Me.txtParentReceiptNo2 = New System.Windows.Forms.TextBox()
        Me.txtReceiptNo2 = New System.Windows.Forms.TextBox()
        Me.txtTransferSubjects2 = New System.Windows.Forms.TextBox()
        Me.txtRegistrationNumber2 = New System.Windows.Forms.TextBox()
        Me.txtSchoolYear2 = New System.Windows.Forms.TextBox()
        Me.cmbSegment2 = New System.Windows.Forms.ComboBox()
        Me.cmbClass2 = New System.Windows.Forms.ComboBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.lblParentReceiptNo2 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.lblReceiptNo2 = New System.Windows.Forms.Label()
        Me.lblComments2 = New System.Windows.Forms.Label()
        Me.lblSchoolOfOrigin2 = New System.Windows.Forms.Label()
        Me.lblRegistrationNumber2 = New System.Windows.Forms.Label()
        Me.lblSchoolYear2 = New System.Windows.Forms.Label()
        Me.lblSegment2 = New System.Windows.Forms.Label()
        Me.lblClass2 = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.txtParentreReceiptNo3 = New System.Windows.Forms.TextBox()
        Me.lblParentreReceiptNo3 = New System.Windows.Forms.Label()
        Me.txtreReceiptNo3 = New System.Windows.Forms.TextBox()
        Me.lblreReceiptNo3 = New System.Windows.Forms.Label()
        Me.lblreRegistrant3 = New System.Windows.Forms.Label()
        Me.dtereRegDate3 = New System.Windows.Forms.DateTimePicker()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.cmbreSegment3 = New System.Windows.Forms.ComboBox()
        Me.txtreSchoolYear3 = New System.Windows.Forms.TextBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.txtFinalGrade3 = New System.Windows.Forms.TextBox()
        Me.Label110 = New System.Windows.Forms.Label()
        Me.Label108 = New System.Windows.Forms.Label()
        Me.txtSchoolOfOrigin3 = New System.Windows.Forms.TextBox()
        Me.lblRegistrant3 = New System.Windows.Forms.Label()
        Me.rbPromoted_No3 = New System.Windows.Forms.RadioButton()
        Me.rbKatetaxthi3 = New System.Windows.Forms.RadioButton()
        Me.rbPromoted_Yes3 = New System.Windows.Forms.RadioButton()
        Me.dtpRegDate3 = New System.Windows.Forms.DateTimePicker()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.txtComments3 = New System.Windows.Forms.TextBox()
        Me.txtParentReceiptNo3 = New System.Windows.Forms.TextBox()
        Me.txtReceiptNo3 = New System.Windows.Forms.TextBox()
        Me.txtTransferSubjects3 = New System.Windows.Forms.TextBox()
        Me.txtRegistrationNumber3 = New System.Windows.Forms.TextBox()
        Me.txtSchoolYear3 = New System.Windows.Forms.TextBox()
        Me.cmbSegment3 = New System.Windows.Forms.ComboBox()
        Me.cmbClass3 = New System.Windows.Forms.ComboBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.lblParentReceiptNo3 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.lblReceiptNo3 = New System.Windows.Forms.Label()
        Me.lblComments3 = New System.Windows.Forms.Label()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.lblRegistrationNumber3 = New System.Windows.Forms.Label()
        Me.lblSchoolYear3 = New System.Windows.Forms.Label()
        Me.lblSegment3 = New System.Windows.Forms.Label()
        Me.lblClass3 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Save = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Print_Default = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Delete_Student = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Delete_Registration = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_PrintOnlyReg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_PrintAllReg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_PrintAllReg_ClassA = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_PrintAllReg_ClassA_This = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_PrintAllReg_ClassA_Prev = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_Exclude = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_Totals = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_LoadData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_LoadData_MySchool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_LoadData_OtherSchool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_StartTesting = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_EndTesting = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_Options = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_Export = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_Export_Normal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_Export_AllCaps = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_ExportAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_ExportAll_CSV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_PrintChanges = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_Delete_NotRegistered = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripFile_New = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripFile_Open = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripFile_Print = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripFile_Save = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripFile_Delete = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripFile_Delete_Student = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripFile_Delete_Registration = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.dgvStudentNativeLanguage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.gbRefugee.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgvChildKeeper, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvGuardian, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvChildDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        CType(Me.dgvPrivateLessonsInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox10.SuspendLayout()
        CType(Me.dgvRoomMates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox9.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        CType(Me.dgvEmergencyContact, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage9.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage9)
        Me.TabControl1.Controls.Add(Me.TabPage10)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(0, 58)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1243, 627)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.txtOMP)
        Me.TabPage1.Controls.Add(Me.txtPoliticalRefugeeNo)
        Me.TabPage1.Controls.Add(Me.Label112)
        Me.TabPage1.Controls.Add(Me.txtARC)
        Me.TabPage1.Controls.Add(Me.Label111)
        Me.TabPage1.Controls.Add(Me.txtNationality)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.dgvStudentNativeLanguage)
        Me.TabPage1.Controls.Add(Me.Label77)
        Me.TabPage1.Controls.Add(Me.Label49)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.txtCitizenship)
        Me.TabPage1.Controls.Add(Me.lblCitizenship)
        Me.TabPage1.Controls.Add(Me.txtTownVillage)
        Me.TabPage1.Controls.Add(Me.txtPostCode)
        Me.TabPage1.Controls.Add(Me.lblHomeAddress)
        Me.TabPage1.Controls.Add(Me.txtHomeAddress)
        Me.TabPage1.Controls.Add(Me.lblHomeLandLine)
        Me.TabPage1.Controls.Add(Me.txtHomeLandLine)
        Me.TabPage1.Controls.Add(Me.Label76)
        Me.TabPage1.Controls.Add(Me.Label64)
        Me.TabPage1.Controls.Add(Me.Label75)
        Me.TabPage1.Controls.Add(Me.Label56)
        Me.TabPage1.Controls.Add(Me.txtStayPermitNumber)
        Me.TabPage1.Controls.Add(Me.Label52)
        Me.TabPage1.Controls.Add(Me.txtArrivalYear)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.txtStudentAM)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtPassport)
        Me.TabPage1.Controls.Add(Me.Label50)
        Me.TabPage1.Controls.Add(Me.txtReligion)
        Me.TabPage1.Controls.Add(Me.txtStEmail)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.cmbSex)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtStMobNo)
        Me.TabPage1.Controls.Add(Me.dtpDateOfBirth)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.gbRefugee)
        Me.TabPage1.Controls.Add(Me.txtID)
        Me.TabPage1.Controls.Add(Me.txtBirthPlace)
        Me.TabPage1.Controls.Add(Me.txtFirstNameRoman)
        Me.TabPage1.Controls.Add(Me.txtFirstName)
        Me.TabPage1.Controls.Add(Me.Label41)
        Me.TabPage1.Controls.Add(Me.lblID)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.lblBirthPlace)
        Me.TabPage1.Controls.Add(Me.Label73)
        Me.TabPage1.Controls.Add(Me.lblFirstName)
        Me.TabPage1.Controls.Add(Me.txtLastNameRoman)
        Me.TabPage1.Controls.Add(Me.txtLastName)
        Me.TabPage1.Controls.Add(Me.Label72)
        Me.TabPage1.Controls.Add(Me.lblLastName)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage1.Size = New System.Drawing.Size(1235, 594)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Στοιχεία μαθητή/μαθήτριας:"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txtOMP
        '
        Me.txtOMP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtOMP.FormattingEnabled = True
        Me.txtOMP.Location = New System.Drawing.Point(665, 402)
        Me.txtOMP.Name = "txtOMP"
        Me.txtOMP.Size = New System.Drawing.Size(300, 28)
        Me.txtOMP.TabIndex = 16
        '
        'txtPoliticalRefugeeNo
        '
        Me.txtPoliticalRefugeeNo.Location = New System.Drawing.Point(1090, 74)
        Me.txtPoliticalRefugeeNo.Name = "txtPoliticalRefugeeNo"
        Me.txtPoliticalRefugeeNo.Size = New System.Drawing.Size(126, 26)
        Me.txtPoliticalRefugeeNo.TabIndex = 26
        '
        'Label112
        '
        Me.Label112.AutoSize = True
        Me.Label112.Location = New System.Drawing.Point(893, 77)
        Me.Label112.Name = "Label112"
        Me.Label112.Size = New System.Drawing.Size(191, 20)
        Me.Label112.TabIndex = 61
        Me.Label112.Text = "Αρ. Πολιτικού Πρόσφυγα:"
        '
        'txtARC
        '
        Me.txtARC.Location = New System.Drawing.Point(969, 42)
        Me.txtARC.Name = "txtARC"
        Me.txtARC.Size = New System.Drawing.Size(131, 26)
        Me.txtARC.TabIndex = 24
        '
        'Label111
        '
        Me.Label111.AutoSize = True
        Me.Label111.Location = New System.Drawing.Point(661, 45)
        Me.Label111.Name = "Label111"
        Me.Label111.Size = New System.Drawing.Size(302, 20)
        Me.Label111.TabIndex = 59
        Me.Label111.Text = "Αρ. Αιτητή Διεθνούς Προστασίας (ARC):"
        '
        'txtNationality
        '
        Me.txtNationality.Location = New System.Drawing.Point(665, 358)
        Me.txtNationality.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtNationality.Name = "txtNationality"
        Me.txtNationality.Size = New System.Drawing.Size(300, 26)
        Me.txtNationality.TabIndex = 14
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(555, 361)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(97, 20)
        Me.Label15.TabIndex = 58
        Me.Label15.Text = "Εθνικότητα:"
        '
        'dgvStudentNativeLanguage
        '
        Me.dgvStudentNativeLanguage.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudentNativeLanguage.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.StudentNativeLanguage})
        Me.dgvStudentNativeLanguage.Location = New System.Drawing.Point(228, 354)
        Me.dgvStudentNativeLanguage.Name = "dgvStudentNativeLanguage"
        Me.dgvStudentNativeLanguage.RowHeadersVisible = False
        Me.dgvStudentNativeLanguage.Size = New System.Drawing.Size(276, 85)
        Me.dgvStudentNativeLanguage.TabIndex = 15
        '
        'StudentNativeLanguage
        '
        Me.StudentNativeLanguage.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.StudentNativeLanguage.HeaderText = "Μητρική γλώσσα/γλώσσες"
        Me.StudentNativeLanguage.Name = "StudentNativeLanguage"
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Location = New System.Drawing.Point(28, 354)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(194, 20)
        Me.Label77.TabIndex = 55
        Me.Label77.Text = "Μητρική γλώσσα/γλώσσες:"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(639, 255)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(36, 20)
        Me.Label49.TabIndex = 54
        Me.Label49.Text = "Τ.Κ."
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(787, 255)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(52, 20)
        Me.Label13.TabIndex = 53
        Me.Label13.Text = "Πόλη:"
        '
        'txtCitizenship
        '
        Me.txtCitizenship.Location = New System.Drawing.Point(665, 322)
        Me.txtCitizenship.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtCitizenship.Name = "txtCitizenship"
        Me.txtCitizenship.Size = New System.Drawing.Size(300, 26)
        Me.txtCitizenship.TabIndex = 13
        '
        'lblCitizenship
        '
        Me.lblCitizenship.AutoSize = True
        Me.lblCitizenship.Location = New System.Drawing.Point(553, 325)
        Me.lblCitizenship.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCitizenship.Name = "lblCitizenship"
        Me.lblCitizenship.Size = New System.Drawing.Size(104, 20)
        Me.lblCitizenship.TabIndex = 11
        Me.lblCitizenship.Text = "Υπηκοότητα:"
        '
        'txtTownVillage
        '
        Me.txtTownVillage.Location = New System.Drawing.Point(845, 252)
        Me.txtTownVillage.Name = "txtTownVillage"
        Me.txtTownVillage.Size = New System.Drawing.Size(120, 26)
        Me.txtTownVillage.TabIndex = 9
        '
        'txtPostCode
        '
        Me.txtPostCode.Location = New System.Drawing.Point(681, 252)
        Me.txtPostCode.Name = "txtPostCode"
        Me.txtPostCode.Size = New System.Drawing.Size(100, 26)
        Me.txtPostCode.TabIndex = 8
        '
        'lblHomeAddress
        '
        Me.lblHomeAddress.AutoSize = True
        Me.lblHomeAddress.Location = New System.Drawing.Point(9, 255)
        Me.lblHomeAddress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHomeAddress.Name = "lblHomeAddress"
        Me.lblHomeAddress.Size = New System.Drawing.Size(159, 20)
        Me.lblHomeAddress.TabIndex = 47
        Me.lblHomeAddress.Text = "Διεύθυνση Διαμονής:"
        '
        'txtHomeAddress
        '
        Me.txtHomeAddress.Location = New System.Drawing.Point(176, 252)
        Me.txtHomeAddress.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtHomeAddress.Name = "txtHomeAddress"
        Me.txtHomeAddress.Size = New System.Drawing.Size(461, 26)
        Me.txtHomeAddress.TabIndex = 7
        '
        'lblHomeLandLine
        '
        Me.lblHomeLandLine.AutoSize = True
        Me.lblHomeLandLine.Location = New System.Drawing.Point(125, 291)
        Me.lblHomeLandLine.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHomeLandLine.Name = "lblHomeLandLine"
        Me.lblHomeLandLine.Size = New System.Drawing.Size(94, 20)
        Me.lblHomeLandLine.TabIndex = 48
        Me.lblHomeLandLine.Text = "Τηλ. Οικίας:"
        '
        'txtHomeLandLine
        '
        Me.txtHomeLandLine.Location = New System.Drawing.Point(227, 288)
        Me.txtHomeLandLine.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtHomeLandLine.Name = "txtHomeLandLine"
        Me.txtHomeLandLine.Size = New System.Drawing.Size(277, 26)
        Me.txtHomeLandLine.TabIndex = 10
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label76.Location = New System.Drawing.Point(662, 196)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(135, 15)
        Me.Label76.TabIndex = 46
        Me.Label76.Text = "(Ρομανικοί χαρακτήρες)"
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label64.Location = New System.Drawing.Point(662, 145)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(131, 15)
        Me.Label64.TabIndex = 46
        Me.Label64.Text = "(ελληνικοί χαρακτήρες)"
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label75.Location = New System.Drawing.Point(224, 196)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(135, 15)
        Me.Label75.TabIndex = 45
        Me.Label75.Text = "(Ρομανικοί χαρακτήρες)"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label56.Location = New System.Drawing.Point(224, 145)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(131, 15)
        Me.Label56.TabIndex = 45
        Me.Label56.Text = "(ελληνικοί χαρακτήρες)"
        '
        'txtStayPermitNumber
        '
        Me.txtStayPermitNumber.Location = New System.Drawing.Point(723, 74)
        Me.txtStayPermitNumber.Name = "txtStayPermitNumber"
        Me.txtStayPermitNumber.Size = New System.Drawing.Size(164, 26)
        Me.txtStayPermitNumber.TabIndex = 25
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(9, 77)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(708, 20)
        Me.Label52.TabIndex = 43
        Me.Label52.Text = "Στην περίπτωση Υπηκόων Τρίτων Χωρών σημειώστε τον αριθμό της άδειας παραμονής στην" &
    " Κύπρο:"
        '
        'txtArrivalYear
        '
        Me.txtArrivalYear.Location = New System.Drawing.Point(552, 42)
        Me.txtArrivalYear.Name = "txtArrivalYear"
        Me.txtArrivalYear.Size = New System.Drawing.Size(100, 26)
        Me.txtArrivalYear.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(537, 20)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = "Έτος άφιξης στην Κύπρο (στην περίπτωση αλλοδαπού/πης μαθητή/τριας):"
        '
        'txtStudentAM
        '
        Me.txtStudentAM.Location = New System.Drawing.Point(1116, 10)
        Me.txtStudentAM.Name = "txtStudentAM"
        Me.txtStudentAM.Size = New System.Drawing.Size(100, 26)
        Me.txtStudentAM.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(900, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(210, 20)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Αρ. Μητρώου μαθητή/τριας:"
        '
        'txtPassport
        '
        Me.txtPassport.Location = New System.Drawing.Point(693, 10)
        Me.txtPassport.Name = "txtPassport"
        Me.txtPassport.Size = New System.Drawing.Size(201, 26)
        Me.txtPassport.TabIndex = 21
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(321, 13)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(366, 20)
        Me.Label50.TabIndex = 36
        Me.Label50.Text = "Αριθμός Διαβατηρίου (για υπηκόους ξένων χωρών):"
        '
        'txtReligion
        '
        Me.txtReligion.Location = New System.Drawing.Point(228, 322)
        Me.txtReligion.Name = "txtReligion"
        Me.txtReligion.Size = New System.Drawing.Size(276, 26)
        Me.txtReligion.TabIndex = 12
        '
        'txtStEmail
        '
        Me.txtStEmail.Location = New System.Drawing.Point(228, 447)
        Me.txtStEmail.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtStEmail.Name = "txtStEmail"
        Me.txtStEmail.Size = New System.Drawing.Size(277, 26)
        Me.txtStEmail.TabIndex = 17
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(28, 450)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(114, 20)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "Email Μαθητή:"
        '
        'cmbSex
        '
        Me.cmbSex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSex.FormattingEnabled = True
        Me.cmbSex.Items.AddRange(New Object() {"", "Α", "Θ"})
        Me.cmbSex.Location = New System.Drawing.Point(72, 114)
        Me.cmbSex.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbSex.Name = "cmbSex"
        Me.cmbSex.Size = New System.Drawing.Size(63, 28)
        Me.cmbSex.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 119)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 20)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Φύλο:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(524, 291)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(133, 20)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Αρ. Κινητού Τηλ.:"
        '
        'txtStMobNo
        '
        Me.txtStMobNo.Location = New System.Drawing.Point(665, 288)
        Me.txtStMobNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtStMobNo.Name = "txtStMobNo"
        Me.txtStMobNo.Size = New System.Drawing.Size(300, 26)
        Me.txtStMobNo.TabIndex = 11
        '
        'dtpDateOfBirth
        '
        Me.dtpDateOfBirth.Location = New System.Drawing.Point(665, 214)
        Me.dtpDateOfBirth.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpDateOfBirth.Name = "dtpDateOfBirth"
        Me.dtpDateOfBirth.Size = New System.Drawing.Size(300, 26)
        Me.dtpDateOfBirth.TabIndex = 6
        Me.dtpDateOfBirth.Value = New Date(1998, 6, 19, 10, 37, 0, 0)
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbRefNo)
        Me.GroupBox2.Controls.Add(Me.rbRefYes)
        Me.GroupBox2.Location = New System.Drawing.Point(706, 438)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Size = New System.Drawing.Size(258, 46)
        Me.GroupBox2.TabIndex = 18
        Me.GroupBox2.TabStop = False
        '
        'rbRefNo
        '
        Me.rbRefNo.AutoSize = True
        Me.rbRefNo.Checked = True
        Me.rbRefNo.Location = New System.Drawing.Point(196, 15)
        Me.rbRefNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbRefNo.Name = "rbRefNo"
        Me.rbRefNo.Size = New System.Drawing.Size(51, 24)
        Me.rbRefNo.TabIndex = 1
        Me.rbRefNo.TabStop = True
        Me.rbRefNo.Text = "Όχι"
        Me.rbRefNo.UseVisualStyleBackColor = True
        '
        'rbRefYes
        '
        Me.rbRefYes.AutoSize = True
        Me.rbRefYes.Location = New System.Drawing.Point(8, 15)
        Me.rbRefYes.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbRefYes.Name = "rbRefYes"
        Me.rbRefYes.Size = New System.Drawing.Size(51, 24)
        Me.rbRefYes.TabIndex = 0
        Me.rbRefYes.Text = "Ναι"
        Me.rbRefYes.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(569, 455)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(127, 20)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "Εκτοπισμένος/η:"
        '
        'gbRefugee
        '
        Me.gbRefugee.Controls.Add(Me.txtRefFrom)
        Me.gbRefugee.Controls.Add(Me.txtRefID)
        Me.gbRefugee.Controls.Add(Me.Label7)
        Me.gbRefugee.Controls.Add(Me.lblRefID)
        Me.gbRefugee.Enabled = False
        Me.gbRefugee.Location = New System.Drawing.Point(516, 487)
        Me.gbRefugee.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gbRefugee.Name = "gbRefugee"
        Me.gbRefugee.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gbRefugee.Size = New System.Drawing.Size(449, 102)
        Me.gbRefugee.TabIndex = 19
        Me.gbRefugee.TabStop = False
        Me.gbRefugee.Text = "Στοιχεία Εκτοπισμένου:"
        '
        'txtRefFrom
        '
        Me.txtRefFrom.Location = New System.Drawing.Point(203, 27)
        Me.txtRefFrom.Name = "txtRefFrom"
        Me.txtRefFrom.Size = New System.Drawing.Size(235, 26)
        Me.txtRefFrom.TabIndex = 0
        '
        'txtRefID
        '
        Me.txtRefID.Location = New System.Drawing.Point(203, 61)
        Me.txtRefID.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtRefID.Name = "txtRefID"
        Me.txtRefID.Size = New System.Drawing.Size(235, 26)
        Me.txtRefID.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(51, 27)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(145, 20)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Εκτοπισμένος από:"
        '
        'lblRefID
        '
        Me.lblRefID.AutoSize = True
        Me.lblRefID.Location = New System.Drawing.Point(8, 64)
        Me.lblRefID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRefID.Name = "lblRefID"
        Me.lblRefID.Size = New System.Drawing.Size(187, 20)
        Me.lblRefID.TabIndex = 9
        Me.lblRefID.Text = "Αρ. Προσφ. Ταυτότητας:"
        '
        'txtID
        '
        Me.txtID.Location = New System.Drawing.Point(211, 10)
        Me.txtID.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtID.Name = "txtID"
        Me.txtID.Size = New System.Drawing.Size(103, 26)
        Me.txtID.TabIndex = 20
        '
        'txtBirthPlace
        '
        Me.txtBirthPlace.Location = New System.Drawing.Point(228, 216)
        Me.txtBirthPlace.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtBirthPlace.Name = "txtBirthPlace"
        Me.txtBirthPlace.Size = New System.Drawing.Size(276, 26)
        Me.txtBirthPlace.TabIndex = 5
        '
        'txtFirstNameRoman
        '
        Me.txtFirstNameRoman.Location = New System.Drawing.Point(665, 165)
        Me.txtFirstNameRoman.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtFirstNameRoman.Name = "txtFirstNameRoman"
        Me.txtFirstNameRoman.Size = New System.Drawing.Size(300, 26)
        Me.txtFirstNameRoman.TabIndex = 4
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(665, 114)
        Me.txtFirstName.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(300, 26)
        Me.txtFirstName.TabIndex = 2
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(512, 407)
        Me.Label41.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(142, 20)
        Me.Label41.TabIndex = 8
        Me.Label41.Text = "ΟΜΠ/Κατεύθυνση:"
        '
        'lblID
        '
        Me.lblID.AutoSize = True
        Me.lblID.Location = New System.Drawing.Point(9, 13)
        Me.lblID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(194, 20)
        Me.lblID.TabIndex = 10
        Me.lblID.Text = "Αρ. Δελτίου Ταυτότητας:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(126, 325)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(95, 20)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Θρήσκευμα:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(512, 219)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(145, 20)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Ημερομ. Γέννησης:"
        '
        'lblBirthPlace
        '
        Me.lblBirthPlace.AutoSize = True
        Me.lblBirthPlace.Location = New System.Drawing.Point(90, 219)
        Me.lblBirthPlace.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBirthPlace.Name = "lblBirthPlace"
        Me.lblBirthPlace.Size = New System.Drawing.Size(130, 20)
        Me.lblBirthPlace.TabIndex = 5
        Me.lblBirthPlace.Text = "Τόπος Γέννησης:"
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(512, 170)
        Me.Label73.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(60, 20)
        Me.Label73.TabIndex = 2
        Me.Label73.Text = "Όνομα:"
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(512, 119)
        Me.lblFirstName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(60, 20)
        Me.lblFirstName.TabIndex = 2
        Me.lblFirstName.Text = "Όνομα:"
        '
        'txtLastNameRoman
        '
        Me.txtLastNameRoman.Location = New System.Drawing.Point(227, 165)
        Me.txtLastNameRoman.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtLastNameRoman.Name = "txtLastNameRoman"
        Me.txtLastNameRoman.Size = New System.Drawing.Size(277, 26)
        Me.txtLastNameRoman.TabIndex = 3
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(227, 114)
        Me.txtLastName.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(277, 26)
        Me.txtLastName.TabIndex = 1
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(143, 168)
        Me.Label72.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(76, 20)
        Me.Label72.TabIndex = 0
        Me.Label72.Text = "Επώνυμο:"
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.Location = New System.Drawing.Point(143, 117)
        Me.lblLastName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(76, 20)
        Me.lblLastName.TabIndex = 0
        Me.lblLastName.Text = "Επώνυμο:"
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.chkNoEmail)
        Me.TabPage7.Controls.Add(Me.cbNoSMS)
        Me.TabPage7.Controls.Add(Me.Label89)
        Me.TabPage7.Controls.Add(Me.Label88)
        Me.TabPage7.Controls.Add(Me.Label87)
        Me.TabPage7.Controls.Add(Me.Label86)
        Me.TabPage7.Controls.Add(Me.Label85)
        Me.TabPage7.Controls.Add(Me.Label84)
        Me.TabPage7.Controls.Add(Me.Label83)
        Me.TabPage7.Controls.Add(Me.Label82)
        Me.TabPage7.Controls.Add(Me.Label81)
        Me.TabPage7.Controls.Add(Me.Label80)
        Me.TabPage7.Controls.Add(Me.Label79)
        Me.TabPage7.Controls.Add(Me.Label78)
        Me.TabPage7.Controls.Add(Me.Label116)
        Me.TabPage7.Controls.Add(Me.Label55)
        Me.TabPage7.Controls.Add(Me.Label54)
        Me.TabPage7.Controls.Add(Me.Label53)
        Me.TabPage7.Controls.Add(Me.GroupBox8)
        Me.TabPage7.Controls.Add(Me.GroupBox7)
        Me.TabPage7.Location = New System.Drawing.Point(4, 29)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(1235, 594)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Στοιχεία Γονέων/Κηδεμόνων"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'chkNoEmail
        '
        Me.chkNoEmail.AutoSize = True
        Me.chkNoEmail.Location = New System.Drawing.Point(43, 387)
        Me.chkNoEmail.Name = "chkNoEmail"
        Me.chkNoEmail.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkNoEmail.Size = New System.Drawing.Size(95, 24)
        Me.chkNoEmail.TabIndex = 61
        Me.chkNoEmail.Text = "Όχι Email"
        Me.chkNoEmail.UseVisualStyleBackColor = True
        '
        'cbNoSMS
        '
        Me.cbNoSMS.AutoSize = True
        Me.cbNoSMS.Location = New System.Drawing.Point(43, 522)
        Me.cbNoSMS.Name = "cbNoSMS"
        Me.cbNoSMS.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cbNoSMS.Size = New System.Drawing.Size(179, 24)
        Me.cbNoSMS.TabIndex = 60
        Me.cbNoSMS.Text = "Δεν αποδέχομαι SMS"
        Me.cbNoSMS.UseVisualStyleBackColor = True
        '
        'Label89
        '
        Me.Label89.AutoSize = True
        Me.Label89.Location = New System.Drawing.Point(176, 558)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(152, 20)
        Me.Label89.TabIndex = 59
        Me.Label89.Text = "Επίπεδο Μόρφωσης:"
        '
        'Label88
        '
        Me.Label88.AutoSize = True
        Me.Label88.Location = New System.Drawing.Point(232, 524)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(96, 20)
        Me.Label88.TabIndex = 58
        Me.Label88.Text = "Τηλ. Κινητό:"
        '
        'Label87
        '
        Me.Label87.AutoSize = True
        Me.Label87.Location = New System.Drawing.Point(234, 490)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(94, 20)
        Me.Label87.TabIndex = 58
        Me.Label87.Text = "Τηλ. Οικίας:"
        '
        'Label86
        '
        Me.Label86.AutoSize = True
        Me.Label86.Location = New System.Drawing.Point(144, 388)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(184, 20)
        Me.Label86.TabIndex = 57
        Me.Label86.Text = "Ηλεκτρονική Διεύθυνση:"
        '
        'Label85
        '
        Me.Label85.AutoSize = True
        Me.Label85.Location = New System.Drawing.Point(276, 354)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(52, 20)
        Me.Label85.TabIndex = 56
        Me.Label85.Text = "Πόλη:"
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.Location = New System.Drawing.Point(292, 320)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(36, 20)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
    End Sub

End Class
