-- Melvirel: the program's own database schema.
-- Creates every table and column that the program's SQL uses, each only where it is missing,
-- and the one Settings row that the code reads (Settings.Rows(0)). AlterDatabase.UpdateSchema runs this
-- script batch by batch (batches are separated by GO lines), and the start and test commands run
-- it on a new catalog before the program first connects.
-- Tables of the central server (tblSchoolSettings, usgStats, tblUpdateSettings, tblErrorLog) and
-- the tables the program makes itself with SELECT INTO (the *_bak and *_Testing copies and
-- tblExams_TeacherTimeTable) are not part of it. tblLicense is created empty.
IF OBJECT_ID(N'dbo.Settings') IS NULL
CREATE TABLE [dbo].[Settings] (
    [SettingID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SchoolName] nvarchar(255) NULL,
    [SchoolYear] nvarchar(255) NULL,
    [SchoolDistrict] nvarchar(255) NULL,
    [SchoolType] int NULL,
    [SchoolLogo] varbinary(max) NULL,
    [per7] nvarchar(255) NULL,
    [per8] nvarchar(255) NULL,
    [days8] nvarchar(255) NULL,
    [ProcedureVersion] int NULL,
    [AM_Length] int NULL,
    [TimeOut] int NULL,
    [SEW] int NULL,
    [Days2Lock] int NULL,
    [Days_Plan_Before] int NULL,
    [Days_Plan_After] int NULL,
    [TmhmaIncrease] int NULL,
    [DelayType] int NULL,
    [DelayCount] int NULL,
    [DelayManagement] int NULL,
    [DelayMinutes] int NULL,
    [DelayTotal] int NULL,
    [Delay2Count] int NULL,
    [PeopleAllowdToEnterActivities] int NULL,
    [MulTests] int NULL,
    [NoOfContiniousTestsDays] int NULL,
    [NoOfContiniousTestsDiora] int NULL,
    [NoOfTestsPerWeek] int NULL,
    [tstRetDateChangeAllow] int NULL,
    [CardToPrint] int NULL,
    [PO_GradeChoices_Key] int NULL,
    [MaxStPerRoom_Exams] int NULL,
    [ExamsStudentSortMode] int NULL,
    [NoOfPapersForSup] int NULL,
    [DateRangeForCovidTest] int NULL,
    [DurationOfRapidTest] int NULL,
    [DurationOfVaccination] int NULL,
    [DurationOfIllness] int NULL,
    [EnableFaultReport] bit NULL,
    [EnableStudentShortLeave] bit NULL,
    [ShowMessageForNoAbsence] bit NULL,
    [ShowMessageForNoTaughtMaterial] bit NULL,
    [AllowSeaToViewAllClasses] bit NULL,
    [AllowMoreThanOneClassPerYT] bit NULL,
    [ExcusePermit] bit NULL,
    [Uniform] bit NULL,
    [Disturb] bit NULL,
    [GoneToActivity] bit NULL,
    [disableautoabsence] bit NULL,
    [YTSendSMS] bit NULL,
    [PrintDailyAbsence_DoNotDisplayKanenas_Default] bit NULL,
    [Absence_DelayDoNotWarnAtLoad] bit NULL,
    [ExcusePermit_ShowTeacherSign] bit NULL,
    [ExcusePermit_ShowTeacherAbMess] bit NULL,
    [ShowBDNameInExcusePermitOut] bit NULL,
    [ExcusePermitOutonly1Copy] bit NULL,
    [ExcusePermitINonly1Copy] bit NULL,
    [AutoFirstLast] bit NULL,
    [TransferSubs] bit NULL,
    [CoChangesAllowed] bit NULL,
    [ForbitAddActivity] bit NULL,
    [DDKPrintDescription] bit NULL,
    [NoContiniousTests] bit NULL,
    [tstViewAllNotReturned] bit NULL,
    [PrintNewCard] bit NULL,
    [PrintCustomFieldsWithOldCard] bit NULL,
    [PrintRegSep] bit NULL,
    [PrintAM] bit NULL,
    [ShowAMOnTitle] bit NULL,
    [OMP] bit NULL,
    [PrintOMPWithClass] bit NULL,
    [ParentReceipt] bit NULL,
    [Off_KA_NN] bit NULL,
    [Off_YT_NN] bit NULL,
    [Off_YSEA_NN] bit NULL,
    [Off_YBD_NN] bit NULL,
    [OffenceDisablePMByKataggellonBD] bit NULL,
    [PrintOffenceFullDay] bit NULL,
    [PrintDirectorSign] bit NULL,
    [DoNotPrintLegend] bit NULL,
    [DoNotShowPrintButtonForPO] bit NULL,
    [AutoSMS_Absence1] bit NULL,
    [AutoSMS_Delay1] bit NULL,
    [AutoSMS_AbsenceDay] bit NULL,
    [EnableAutoBackUp] bit NULL,
    [clubs_doNOTprintAM] bit NULL,
    [AllowManageOfCovidTests] bit NULL,
    [AllowUsersToViewSpecialNeeds] bit NULL,
    [ConsiderCurrentYear] bit NULL,
    [AutoSMS_Absence1_time] datetime NULL,
    [AutoSMS_Delay1_time] datetime NULL,
    [AutoSMS_AbsenceDay_time] datetime NULL,
    [maxDateToViewSubstitutes] datetime NULL,
    [AutoBackUpFolder] nvarchar(255) NULL,
    [AutoBackUpUserName] nvarchar(255) NULL,
    [AutoBackUpPassword] nvarchar(255) NULL,
    [Sub_ExoBD] nvarchar(255) NULL,
    [RemoteDataSource] nvarchar(255) NULL,
    [ExcusePermit_In_Note] nvarchar(max) NULL,
    [Syndetiki] nvarchar(max) NULL
)
GO
IF OBJECT_ID(N'dbo.tblUsers') IS NULL
CREATE TABLE [dbo].[tblUsers] (
    [UsersID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserName] nvarchar(255) NULL,
    [userFirstName] nvarchar(255) NULL,
    [userLastName] nvarchar(255) NULL,
    [userPMP] nvarchar(255) NULL,
    [userSpecialty] nvarchar(255) NULL,
    [userPassword] nvarchar(255) NULL,
    [xGUID] nvarchar(255) NULL,
    [userPrivilages] int NULL,
    [userApproved] bit NULL DEFAULT 0,
    [Ver] int NULL,
    [TeMobile] nvarchar(50) NULL,
    [userEmail] nvarchar(255) NULL,
    [YPPANemail] nvarchar(255) NULL,
    [userEidikotita] nvarchar(255) NOT NULL DEFAULT ''
)
GO
IF OBJECT_ID(N'dbo.tblCredentials') IS NULL
CREATE TABLE [dbo].[tblCredentials] (
    [CredentialsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [enc_key] nvarchar(max) NULL,
    [sqllogin] nvarchar(max) NULL,
    [sqlpassword] nvarchar(max) NULL,
    [ServerPath] nvarchar(max) NULL,
    [ServerUsername] nvarchar(max) NULL,
    [ServerPassword] nvarchar(max) NULL,
    [RemoteServerSqlLogin] nvarchar(max) NULL,
    [RemoteServerSqlPassword] nvarchar(max) NULL,
    [txtInitialCatalog] nvarchar(max) NULL
)
GO
IF OBJECT_ID(N'dbo.tblLicense') IS NULL
CREATE TABLE [dbo].[tblLicense] (
    [tblLicenseID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Licensee] nvarchar(255) NULL,
    [SecurityKey] nvarchar(255) NULL,
    [LicenseCode] nvarchar(255) NULL,
    [ValiUntil] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.tblUserSpecialty') IS NULL
CREATE TABLE [dbo].[tblUserSpecialty] (
    [tblUserSpecialtyID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserSpecialty] nvarchar(255) NULL,
    [SchoolType] nvarchar(255) NULL,
    [SchoolCode] int NULL
)
GO
IF OBJECT_ID(N'dbo.tblUserPreferences') IS NULL
CREATE TABLE [dbo].[tblUserPreferences] (
    [tblUserPreferencesID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserID] int NULL,
    [MaxStudentsToLeaveOut] int NULL,
    [NumberOfDaysToShowTestsFor] int NULL
)
GO
IF OBJECT_ID(N'dbo.tblComputerUsers') IS NULL
CREATE TABLE [dbo].[tblComputerUsers] (
    [tblComputerUsersID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PID] nvarchar(255) NULL,
    [CurrentRoom] nvarchar(255) NULL,
    [CurrentTeacher] nvarchar(255) NULL,
    [LastTeacherName] nvarchar(255) NULL,
    [SoftVer] nvarchar(255) NULL,
    [CurrentRoomCount] int NULL DEFAULT 0,
    [CurrentTeacherCount] int NULL DEFAULT 0,
    [LastAccessDate] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.Sync') IS NULL
CREATE TABLE [dbo].[Sync] (
    [SyncID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Field1] nvarchar(255) NULL,
    [Field2] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblAutoBackUp') IS NULL
CREATE TABLE [dbo].[tblAutoBackUp] (
    [AutoBackUpID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BackUpDt] datetime NULL,
    [OnNow] int NULL DEFAULT 0,
    [Succesfull] int NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.Students') IS NULL
CREATE TABLE [dbo].[Students] (
    [StudentID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AM] int NULL,
    [LastName] nvarchar(255) NULL,
    [FirstName] nvarchar(255) NULL,
    [Guardian] nvarchar(255) NULL,
    [Class] nvarchar(255) NULL,
    [OMP] nvarchar(255) NULL,
    [Photo] varbinary(max) NULL,
    [WritingEntry] nvarchar(255) NULL DEFAULT N'1ο Τετράμηνο'
)
GO
IF OBJECT_ID(N'dbo.StudentChoices') IS NULL
CREATE TABLE [dbo].[StudentChoices] (
    [StudentChoiceID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StudentID] int NULL,
    [Choice] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.Teachers') IS NULL
CREATE TABLE [dbo].[Teachers] (
    [TeacherID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PMP] nvarchar(255) NULL,
    [FullName] nvarchar(255) NULL,
    [TotSub] int NULL DEFAULT 0,
    [TPforSub] int NULL DEFAULT 0,
    [NoSubs] int NULL DEFAULT 0,
    [TPforSub2] int NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.Teachers_Visits') IS NULL
CREATE TABLE [dbo].[Teachers_Visits] (
    [Teachers_VisitsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [vTeacherName] nvarchar(255) NULL,
    [vDayName] nvarchar(255) NULL,
    [vPeriod] int NULL
)
GO
IF OBJECT_ID(N'dbo.TimeTable') IS NULL
CREATE TABLE [dbo].[TimeTable] (
    [TimeTableID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TeacherName] nvarchar(255) NULL,
    [Day] nvarchar(255) NULL,
    [Period] int NULL,
    [Subject] nvarchar(255) NULL,
    [TmSynd] nvarchar(255) NULL,
    [Room] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblAlternateWeeks') IS NULL
CREATE TABLE [dbo].[tblAlternateWeeks] (
    [AWId] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AWDate] datetime NULL,
    [DayName] nvarchar(255) NULL,
    [AWPeriod] int NULL,
    [FirstTeacher] nvarchar(255) NULL,
    [FirstTmSynd] nvarchar(255) NULL,
    [SecondTeacher] nvarchar(255) NULL,
    [SecondTmSynd] nvarchar(255) NULL,
    [AWWeekOddEven] int NULL DEFAULT 0,
    [AWLocked] int NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.tblAddStudentsToSynd') IS NULL
CREATE TABLE [dbo].[tblAddStudentsToSynd] (
    [AddStudentsToSyndID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StudentID] int NULL,
    [Choice] nvarchar(255) NULL,
    [AddSynd] int NULL DEFAULT 0,
    [stCode] int NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.tblExtraRooms') IS NULL
CREATE TABLE [dbo].[tblExtraRooms] (
    [tblExtraRoomsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [RoomName] nvarchar(255) NULL,
    [RoomCode] nvarchar(255) NULL,
    [RoomLocation] int NULL
)
GO
IF OBJECT_ID(N'dbo.tblExtraDuties') IS NULL
CREATE TABLE [dbo].[tblExtraDuties] (
    [DutyId] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [dtTeacherName] nvarchar(255) NULL,
    [dtType] int NULL,
    [dtClass] nvarchar(255) NULL,
    [dtApproved] int NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.tblSchooSchedule') IS NULL
CREATE TABLE [dbo].[tblSchooSchedule] (
    [tblSchooScheduleID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [tetramino] int NULL,
    [xr_type] int NULL,
    [Description] nvarchar(max) NULL,
    [StartDate] datetime NULL,
    [EndDate] datetime NULL,
    [NoSchoolForStudents] bit NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.tblTelephones') IS NULL
CREATE TABLE [dbo].[tblTelephones] (
    [tblTelephonesID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AM] int NULL,
    [StudentPhone] nvarchar(50) NULL,
    [FatherPhone] nvarchar(50) NULL,
    [MotherPhone] nvarchar(50) NULL,
    [TeacherPhone] nvarchar(50) NULL,
    [PreferredPhone] int NULL
)
GO
IF OBJECT_ID(N'dbo.Absence') IS NULL
CREATE TABLE [dbo].[Absence] (
    [AbsenceID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StudentID] int NULL,
    [AbDate] datetime NULL,
    [TmSynd] nvarchar(255) NULL,
    [Subject] nvarchar(255) NULL,
    [Period] int NULL,
    [Teacher] nvarchar(255) NULL,
    [Delay] int NULL DEFAULT 0,
    [ExcusePermit] bit NULL DEFAULT 0,
    [Uniform] bit NULL DEFAULT 0,
    [Disturb] bit NULL DEFAULT 0,
    [GoneToActivity] bit NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.Absence_Delay') IS NULL
CREATE TABLE [dbo].[Absence_Delay] (
    [Absence_DelayID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StudentID] int NULL,
    [AbDate] datetime NULL,
    [TmSynd] nvarchar(255) NULL,
    [Subject] nvarchar(255) NULL,
    [Period] int NULL,
    [Teacher] nvarchar(255) NULL,
    [Delay] int NULL DEFAULT 0,
    [ExcusePermit] bit NULL DEFAULT 0,
    [Uniform] bit NULL DEFAULT 0,
    [Disturb] bit NULL DEFAULT 0,
    [GoneToActivity] bit NULL DEFAULT 0,
    [Suspended] bit NULL DEFAULT 0,
    [Suspended_home] bit NULL DEFAULT 0,
    [tblOffences_StudentsID] int NULL
)
GO
IF OBJECT_ID(N'dbo.Absence_Delay_Punishments') IS NULL
CREATE TABLE [dbo].[Absence_Delay_Punishments] (
    [Absence_Delay_PunishmentsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AbsenceID] int NULL,
    [OffenceID] int NULL
)
GO
IF OBJECT_ID(N'dbo.tblJustifyAbsence') IS NULL
CREATE TABLE [dbo].[tblJustifyAbsence] (
    [JustifyAbsenceID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StudentID] int NULL,
    [Period] int NULL,
    [AbDate] datetime NULL,
    [AbJustification] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.TaughtMaterial') IS NULL
CREATE TABLE [dbo].[TaughtMaterial] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Dte] datetime NULL,
    [Period] int NULL,
    [Content] nvarchar(max) NULL,
    [Teacher] nvarchar(255) NULL,
    [TmSynd] nvarchar(255) NULL,
    [Subject] nvarchar(255) NULL,
    [SSMA_TimeStamp] varbinary(8) NULL
)
GO
IF OBJECT_ID(N'dbo.tblExcusePermit') IS NULL
CREATE TABLE [dbo].[tblExcusePermit] (
    [tblExcusePermitID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [GroupID] int NULL,
    [StudentID] int NULL,
    [AM] int NULL,
    [Reason] nvarchar(max) NULL,
    [LeaveDateTime] datetime NULL,
    [ReturnDateTime] datetime NULL,
    [TeacherName] nvarchar(255) NULL,
    [CurrentDateTime] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.tblExcusePermit_In') IS NULL
CREATE TABLE [dbo].[tblExcusePermit_In] (
    [tblExcusePermit_InID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [GroupID] int NULL,
    [StudentID] int NULL,
    [AM] int NULL,
    [Reason] nvarchar(max) NULL,
    [LeaveDateTime] datetime NULL,
    [TeacherName] nvarchar(255) NULL,
    [CurrentDateTime] datetime NULL,
    [Contacted] nvarchar(255) NULL,
    [Justified] int NULL
)
GO
IF OBJECT_ID(N'dbo.tblSmallLeave_Reasons') IS NULL
CREATE TABLE [dbo].[tblSmallLeave_Reasons] (
    [tblSmallLeave_ReasonsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [slReason] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblSmallLeave_Leave') IS NULL
CREATE TABLE [dbo].[tblSmallLeave_Leave] (
    [tblSmallLeave_LeaveID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [slTeacherName] nvarchar(255) NULL,
    [slLeaveDateTime] datetime NULL,
    [slReason] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblSmallLeave_Students') IS NULL
CREATE TABLE [dbo].[tblSmallLeave_Students] (
    [tblSmallLeave_StudentsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [LeaveID] int NULL,
    [slAM] int NULL,
    [slReturnDateTime] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.AbscentTeachers') IS NULL
CREATE TABLE [dbo].[AbscentTeachers] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FullName] nvarchar(255) NULL,
    [AbDate] datetime NULL,
    [p1] nvarchar(255) NULL,
    [r1] nvarchar(255) NULL,
    [p2] nvarchar(255) NULL,
    [r2] nvarchar(255) NULL,
    [p3] nvarchar(255) NULL,
    [r3] nvarchar(255) NULL,
    [p4] nvarchar(255) NULL,
    [r4] nvarchar(255) NULL,
    [p5] nvarchar(255) NULL,
    [r5] nvarchar(255) NULL,
    [p6] nvarchar(255) NULL,
    [r6] nvarchar(255) NULL,
    [p7] nvarchar(255) NULL,
    [r7] nvarchar(255) NULL,
    [p8] nvarchar(255) NULL,
    [r8] nvarchar(255) NULL,
    [LastSaved] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.Substitutes') IS NULL
CREATE TABLE [dbo].[Substitutes] (
    [SubstituteID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FullName] nvarchar(255) NULL,
    [dte] nvarchar(50) NULL,
    [Period] int NULL,
    [SubToWho] nvarchar(255) NULL,
    [ViewedByTeacher] int NULL DEFAULT 0,
    [LastSaved] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.Substitutes_Reasons') IS NULL
CREATE TABLE [dbo].[Substitutes_Reasons] (
    [Substitutes_ReasonsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FullName] nvarchar(255) NULL,
    [AbDate] datetime NULL,
    [FullPart] int NULL DEFAULT 0,
    [reason] int NULL,
    [comments] nvarchar(max) NULL
)
GO
IF OBJECT_ID(N'dbo.tblSubDetails') IS NULL
CREATE TABLE [dbo].[tblSubDetails] (
    [tblSubDetailsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FullName] nvarchar(255) NULL,
    [MinOfdte] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.tblOffences') IS NULL
CREATE TABLE [dbo].[tblOffences] (
    [OffenceID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ofTeacherName] nvarchar(255) NULL,
    [ofFiledDate] datetime NULL,
    [ofDate] datetime NULL,
    [ofTime] nvarchar(50) NULL,
    [OffenceName] nvarchar(255) NULL,
    [ofLocation] nvarchar(255) NULL,
    [OffenceDetails] nvarchar(max) NULL,
    [OffenceAdditionalInfo] nvarchar(max) NULL,
    [ofSugestions] nvarchar(max) NULL,
    [ofSavedTemp] bit NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.tblOffences_Students') IS NULL
CREATE TABLE [dbo].[tblOffences_Students] (
    [tblOffences_StudentsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [of_st_OffenceID] int NULL,
    [ofStudentID] int NULL,
    [ofViewedByBD] bit NULL DEFAULT 0,
    [ofViewedByTec] bit NULL DEFAULT 0,
    [ofViewedBySEA] bit NULL DEFAULT 0,
    [ofPun_TeacherBD] nvarchar(255) NULL,
    [ofPun_Comments] nvarchar(max) NULL,
    [ofPun_Punishment] nvarchar(max) NULL,
    [ofPun_SavedTemp] bit NULL DEFAULT 0,
    [ofPun_Punished] bit NULL DEFAULT 0,
    [ofPun_ContactParents] bit NULL DEFAULT 0,
    [ofPun_ContactMeans] nvarchar(255) NULL,
    [ofPun_ContactDate] nvarchar(50) NULL,
    [ofPun_ContactTime] nvarchar(50) NULL,
    [ofPunDate] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.Activities') IS NULL
CREATE TABLE [dbo].[Activities] (
    [ActivityID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ActName] nvarchar(255) NULL,
    [ActCategory] nvarchar(255) NULL,
    [ActCategoryID] int NULL,
    [ActDesc] nvarchar(max) NULL,
    [ActPeriod] nvarchar(max) NULL,
    [ActDate] nvarchar(max) NOT NULL DEFAULT '',
    [ActTmSynd] nvarchar(max) NULL,
    [ActAM] nvarchar(max) NOT NULL DEFAULT '',
    [ActRptText] nvarchar(max) NULL,
    [ActRptString] nvarchar(max) NULL,
    [ActTeacherName] nvarchar(255) NULL,
    [ActSupervisor] nvarchar(255) NULL,
    [ActRpt] int NULL DEFAULT 0,
    [NonSchoolTime] int NULL DEFAULT 0,
    [IncludeInDDK] int NULL DEFAULT 0,
    [DDKGrade] int NULL DEFAULT 0,
    [ActivityLocked] int NULL DEFAULT 0,
    [AbsenceSetByClassTeacher] int NULL DEFAULT 0,
    [ActSubject] nvarchar(255) NOT NULL DEFAULT '',
    [ActWithClass] nvarchar(255) NOT NULL DEFAULT '',
    [ActWithSynd] nvarchar(255) NOT NULL DEFAULT '',
    [ActAMType] int NOT NULL DEFAULT 0,
    [ActDate1] nvarchar(50) NOT NULL DEFAULT '',
    [ActPeriod1] int NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.Activities_ActAM') IS NULL
CREATE TABLE [dbo].[Activities_ActAM] (
    [Activities_ActAMID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ActivityID] int NULL,
    [ActAM] int NULL,
    [tstWarned] int NULL DEFAULT 0,
    [actAbscent] bit NULL DEFAULT 0,
    [actAbscentTeacher] nvarchar(255) NULL,
    [AbActDate] nvarchar(max) NULL
)
GO
IF OBJECT_ID(N'dbo.Activities_Categories') IS NULL
CREATE TABLE [dbo].[Activities_Categories] (
    [Activities_CategoryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Activity_MainName] nvarchar(255) NULL,
    [Activity_SecondaryName] nvarchar(255) NULL,
    [Activity_ThirdName] nvarchar(255) NULL,
    [ddkGrade] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.Activities_ddk_Approve') IS NULL
CREATE TABLE [dbo].[Activities_ddk_Approve] (
    [Activities_ddk_ApproveID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ActivityID] int NULL,
    [Approved] bit NULL DEFAULT 0,
    [ApprovalTeacher] nvarchar(255) NULL,
    [ApprovalComments] nvarchar(max) NULL,
    [ApprovedDateDate] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.tblDeclareTest') IS NULL
CREATE TABLE [dbo].[tblDeclareTest] (
    [DeclareTestID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [tstTmSynd] nvarchar(255) NULL,
    [tstSubject] nvarchar(255) NULL,
    [tstTestDate] datetime NULL,
    [tstRetDate] datetime NULL,
    [tstDecDate] datetime NULL,
    [tstPeriod] int NULL,
    [tstTeacher] nvarchar(255) NULL,
    [tstWarned] int NULL DEFAULT 0,
    [tstWarnedTestsHash] nvarchar(max) NULL,
    [SSMA_TimeStamp] varbinary(8) NULL,
    [tstActWarned] int NULL DEFAULT 0,
    [tstComment] nvarchar(max) NULL,
    [TestType] int NULL DEFAULT 0,
    [TestIncludeInReports] int NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.tblDeclareTest_Grades') IS NULL
CREATE TABLE [dbo].[tblDeclareTest_Grades] (
    [tblDeclareTest_GradesID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DeclareTestID] int NULL,
    [StudentID] int NULL,
    [Grade] float NULL,
    [StudentComment] nvarchar(max) NULL
)
GO
IF OBJECT_ID(N'dbo.tblPO') IS NULL
CREATE TABLE [dbo].[tblPO] (
    [POId] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [POTeacherName] nvarchar(255) NULL,
    [POStudentID] int NULL,
    [POGrade] nvarchar(50) NULL,
    [POComments] nvarchar(max) NULL,
    [POSubject] nvarchar(255) NULL,
    [PODate] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.tblClubs') IS NULL
CREATE TABLE [dbo].[tblClubs] (
    [tblClubsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name] nvarchar(255) NULL,
    [ClubCode] nvarchar(255) NULL,
    [ClubRoom] nvarchar(255) NULL,
    [ContactTeacher] nvarchar(255) NULL,
    [Descr] nvarchar(max) NULL,
    [MaxSt] int NULL DEFAULT 0,
    [Enabled] int NULL DEFAULT 0,
    [Visible] int NULL DEFAULT 0,
    [Locked] int NULL DEFAULT 0,
    [Approved] int NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.tblClubsStudents') IS NULL
CREATE TABLE [dbo].[tblClubsStudents] (
    [tblClubsStudentsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StudentID] int NULL,
    [Choice1] nvarchar(255) NULL,
    [Choice2] nvarchar(255) NULL,
    [Choice3] nvarchar(255) NULL,
    [club] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblClubsTeachers') IS NULL
CREATE TABLE [dbo].[tblClubsTeachers] (
    [tblClubsTeachersID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TeacherName] nvarchar(255) NULL,
    [ClubsID] int NULL,
    [Supervisor] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblExams_Subjects') IS NULL
CREATE TABLE [dbo].[tblExams_Subjects] (
    [tblExams_SubjectsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ExamsSubject] nvarchar(255) NULL,
    [ExamsSubjectOMP] nvarchar(255) NULL,
    [Separate] int NULL DEFAULT 0,
    [StartTime] nvarchar(50) NULL,
    [EndTime] nvarchar(50) NULL
)
GO
IF OBJECT_ID(N'dbo.tblExams_Students') IS NULL
CREATE TABLE [dbo].[tblExams_Students] (
    [tblExams_StudentsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AM] int NULL,
    [ExamsSubject] nvarchar(255) NULL,
    [facilities] int NULL DEFAULT 0,
    [ExamRoom] nvarchar(255) NULL,
    [Supervisor] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblExams_TimeTable') IS NULL
CREATE TABLE [dbo].[tblExams_TimeTable] (
    [tblExams_TimeTableID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ExamsSubject] nvarchar(255) NULL,
    [ExamDate] nvarchar(50) NULL,
    [StartTime] nvarchar(50) NULL,
    [EndTime] nvarchar(50) NULL
)
GO
IF OBJECT_ID(N'dbo.tblExams_ExtraRooms') IS NULL
CREATE TABLE [dbo].[tblExams_ExtraRooms] (
    [tblExams_ExtraRoomsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ExamRoom] nvarchar(255) NULL,
    [Supervisor] nvarchar(255) NULL,
    [ExamDate] nvarchar(50) NULL,
    [StartTime] nvarchar(50) NULL,
    [ExamsSubject] nvarchar(255) NULL,
    [Comment] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblExams_SubjectOfficialName') IS NULL
CREATE TABLE [dbo].[tblExams_SubjectOfficialName] (
    [tblExams_SubjectOfficialNameID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ExamsSubject] nvarchar(255) NULL,
    [SubjectOfficial] nvarchar(255) NULL,
    [SubjectCode] nvarchar(50) NULL,
    [SchoolType] int NULL,
    [ExamType] int NULL
)
GO
IF OBJECT_ID(N'dbo.tblExams_AvailableTeachers') IS NULL
CREATE TABLE [dbo].[tblExams_AvailableTeachers] (
    [tblExams_AvailableTeachersID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TeacherName] nvarchar(255) NULL,
    [ExamDate] nvarchar(50) NULL,
    [StartTime] nvarchar(50) NULL,
    [available] int NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.tblExams_AbscentStudents') IS NULL
CREATE TABLE [dbo].[tblExams_AbscentStudents] (
    [tblExams_AbscentStudentsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AM] int NULL,
    [ExamsSubject] nvarchar(255) NULL,
    [AbsenceReason] nvarchar(255) NULL,
    [AbsenceComments] nvarchar(max) NULL
)
GO
IF OBJECT_ID(N'dbo.tblRegistration_Students') IS NULL
CREATE TABLE [dbo].[tblRegistration_Students] (
    [tblRegistration_StudentsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AM] nvarchar(50) NULL,
    [ID] nvarchar(255) NULL,
    [Sex] nvarchar(255) NULL,
    [LastName] nvarchar(255) NULL,
    [FirstName] nvarchar(255) NULL,
    [FatherName] nvarchar(255) NULL,
    [MotherName] nvarchar(255) NULL,
    [BirthPlace] nvarchar(255) NULL,
    [DateOfBirth] datetime NULL,
    [Citizenship] nvarchar(255) NULL,
    [ReligiousStatus] nvarchar(255) NULL,
    [Refugee] bit NULL DEFAULT 0,
    [RefFrom] nvarchar(255) NULL,
    [RefID] nvarchar(255) NULL,
    [StMobNo] nvarchar(50) NULL,
    [stEmail] nvarchar(255) NULL,
    [Nationality] nvarchar(255) NULL,
    [OMP] nvarchar(255) NULL,
    [HomeAddress] nvarchar(255) NULL,
    [PostalCode] nvarchar(50) NULL,
    [TownVillage] nvarchar(255) NULL,
    [HomeLandLine] nvarchar(50) NULL,
    [F_Profession] nvarchar(255) NULL,
    [F_Education] nvarchar(255) NULL,
    [F_Origin] nvarchar(255) NULL,
    [F_Origin_Town] nvarchar(255) NULL,
    [F_WorkAddress] nvarchar(255) NULL,
    [F_WorkPhone] nvarchar(50) NULL,
    [F_Email] nvarchar(255) NULL,
    [F_MobPhone] nvarchar(50) NULL,
    [M_Profession] nvarchar(255) NULL,
    [M_Education] nvarchar(255) NULL,
    [M_Origin] nvarchar(255) NULL,
    [M_Origin_Town] nvarchar(255) NULL,
    [M_WorkAddress] nvarchar(255) NULL,
    [M_WorkPhone] nvarchar(50) NULL,
    [M_Email] nvarchar(255) NULL,
    [M_MobPhone] nvarchar(50) NULL,
    [NoOfChildren] int NULL DEFAULT 0,
    [NoOfMarriedChildren] int NULL DEFAULT 0,
    [DefaultTel] int NULL DEFAULT 0,
    [StudentWorks] bit NULL DEFAULT 0,
    [StudentWorkInfo] nvarchar(max) NULL,
    [PrivateLessons] bit NULL DEFAULT 0,
    [HasHisOwnRoom] bit NULL DEFAULT 0,
    [Exclude] bit NULL DEFAULT 0,
    [FatherLastName] nvarchar(255) NULL,
    [MotherLastName] nvarchar(255) NULL,
    [Passport] nvarchar(255) NULL,
    [GuardianName] nvarchar(255) NULL,
    [GuardianLastName] nvarchar(255) NULL,
    [LargeFamily] bit NULL DEFAULT 0,
    [OriginatingSchool] nvarchar(255) NULL,
    [ArrivalYear] int NULL DEFAULT 0,
    [StayPermitNumber] nvarchar(255) NULL,
    [LastNameRoman] nvarchar(255) NULL,
    [FirstNameRoman] nvarchar(255) NULL,
    [FatherCommunicationLanguage] nvarchar(255) NULL,
    [MotherCommunicationLanguage] nvarchar(255) NULL,
    [FatherRefugee] bit NULL DEFAULT 0,
    [MotherRefugee] bit NULL DEFAULT 0,
    [FatherHomeAddress] nvarchar(255) NULL,
    [FatherTownVillage] nvarchar(255) NULL,
    [FatherPostalCode] nvarchar(50) NULL,
    [FatherHomePhone] nvarchar(50) NULL,
    [MotherHomeAddress] nvarchar(255) NULL,
    [MotherTownVillage] nvarchar(255) NULL,
    [MotherPostalCode] nvarchar(50) NULL,
    [MotherHomePhone] nvarchar(50) NULL,
    [FatherLivingStatus] int NULL,
    [MotherLivingStatus] int NULL,
    [GuardianProperty] nvarchar(255) NULL,
    [GuardianPhoneNumber] nvarchar(50) NULL,
    [ARC] nvarchar(255) NULL,
    [PoliticalRefugeeNo] nvarchar(255) NULL,
    [FatherRefugee_From] nvarchar(255) NULL,
    [FatherRefugee_ID] nvarchar(255) NULL,
    [MotherRefugee_From] nvarchar(255) NULL,
    [MotherRefugee_ID] nvarchar(255) NULL,
    [DefaultEmail] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblRegistration_Registration') IS NULL
CREATE TABLE [dbo].[tblRegistration_Registration] (
    [tblRegistration_RegistrationID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AM] int NULL,
    [Class] nvarchar(255) NULL,
    [Segment] nvarchar(255) NULL,
    [SchoolYear] nvarchar(255) NULL,
    [RegistrationNumber] nvarchar(255) NULL,
    [SchoolOfOrigin] nvarchar(255) NULL,
    [Promoted] bit NULL DEFAULT 0,
    [TransferSubjects] nvarchar(max) NULL,
    [Comments] nvarchar(max) NULL,
    [ReceiptNo] nvarchar(255) NULL,
    [RegDate] datetime NULL,
    [Registrant] nvarchar(255) NULL,
    [reSchoolYear] nvarchar(255) NULL,
    [reSegment] nvarchar(255) NULL,
    [reRegDate] datetime NULL,
    [reRegistrant] nvarchar(255) NULL,
    [reReceiptNo] nvarchar(255) NULL,
    [ExcursionReceiptNo] nvarchar(255) NULL,
    [ExcursionreReceiptNo] nvarchar(255) NULL,
    [OMP] nvarchar(255) NULL,
    [FinalGrade] float NULL,
    [Katetaxthi] bit NULL DEFAULT 0,
    [Stasimos] bit NULL DEFAULT 0,
    [reOMP] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblRegistration_OtherInfo') IS NULL
CREATE TABLE [dbo].[tblRegistration_OtherInfo] (
    [tblRegistration_OtherInfoID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AM] int NULL,
    [BrotherName] nvarchar(255) NULL,
    [YearOfBirth] nvarchar(255) NULL,
    [Occupation] nvarchar(255) NULL,
    [Lesson] nvarchar(255) NULL,
    [Purpose] nvarchar(255) NULL,
    [RoomMateName] nvarchar(255) NULL,
    [Guardian] nvarchar(255) NULL,
    [ChildKeeper] nvarchar(255) NULL,
    [ContactPerson] nvarchar(255) NULL,
    [ContactNumber] nvarchar(255) NULL,
    [ContactRelationship] nvarchar(255) NULL,
    [StudentHealthProblems] nvarchar(max) NULL,
    [StudentHealthProblems_Contact] nvarchar(max) NULL,
    [PublicHelp_Any] nvarchar(max) NULL,
    [PublicHelp_EEE] nvarchar(max) NULL,
    [Facilities] nvarchar(max) NULL,
    [OtherProblems] nvarchar(max) NULL,
    [StudentNativeLanguage] nvarchar(255) NULL,
    [CustomFieldCode] int NULL,
    [CustomFieldAns] bit NULL,
    [Psycho] nvarchar(255) NULL,
    [Help_SocialServices] nvarchar(255) NULL,
    [LeaveAfter6] nvarchar(255) NULL,
    [PublishPhotos] nvarchar(255) NULL,
    [OutOfSchoolActivities] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblRegistration_CustomFields') IS NULL
CREATE TABLE [dbo].[tblRegistration_CustomFields] (
    [tblRegistration_CustomFieldsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CustomFieldCode] int NULL,
    [CustomFieldLongText] nvarchar(max) NULL,
    [CustomFieldOrder] int NULL,
    [CustomFieldType] int NULL,
    [CustomFieldEnabled] int NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.tblStudentUsers') IS NULL
CREATE TABLE [dbo].[tblStudentUsers] (
    [tblStudentUsersID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StudentUserName] nvarchar(255) NULL,
    [StudentPassword] nvarchar(255) NULL,
    [StudentFirstName] nvarchar(255) NULL,
    [StudentLastName] nvarchar(255) NULL,
    [RelationToStudent] nvarchar(255) NULL,
    [EmailVerified] int NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.tblStudentUsers_UserMappings') IS NULL
CREATE TABLE [dbo].[tblStudentUsers_UserMappings] (
    [tblStudentUsers_UserMappingsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [isTeacher] int NULL DEFAULT 0,
    [UserID] int NULL,
    [StudentID] int NULL,
    [StudentAM] int NULL,
    [StudentVerificationPassPhrase] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblStudentUsers_Settings') IS NULL
CREATE TABLE [dbo].[tblStudentUsers_Settings] (
    [tblStudentUsers_SettingsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AllowAccessToAbsence] int NULL DEFAULT 0,
    [ViewAbsenceFor] int NULL DEFAULT 0,
    [AllowAccessToExamsTeachers] int NULL DEFAULT 0,
    [AllowAccessToExamsStudents] int NULL DEFAULT 0,
    [AllowAccessToClubs] int NULL DEFAULT 0,
    [AllowAccessToOffencesStudents] int NULL DEFAULT 0,
    [AllowAccessToTestGradesStudent] int NULL DEFAULT 0,
    [ExamsTimeTableReady] int NULL DEFAULT 0,
    [StudentExamsTimeTableReady] int NULL DEFAULT 0,
    [Clubs_DefaultFirstChoice] int NULL DEFAULT 0,
    [clubs_ReadyToDisplay] int NULL DEFAULT 0,
    [AllowClubsFrom_Date] datetime NULL,
    [AllowClubsFrom_Time] datetime NULL,
    [AllowClubsTo_Date] datetime NULL,
    [AllowClubsTo_Time] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.tblStudentUsers_MenuItems') IS NULL
CREATE TABLE [dbo].[tblStudentUsers_MenuItems] (
    [tblStudentUsers_MenuItemsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ParentMenuID] int NULL,
    [MenuTitle] nvarchar(255) NULL,
    [DisplayOrder] int NULL,
    [MenuAction] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblStudentUsers_MenuItems_PrivilegesMappings') IS NULL
CREATE TABLE [dbo].[tblStudentUsers_MenuItems_PrivilegesMappings] (
    [tblStudentUsers_MenuItems_PrivilegesMappingsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserPrivilege] int NULL,
    [MenuItemsID] int NULL
)
GO
IF OBJECT_ID(N'dbo.tblMessage') IS NULL
CREATE TABLE [dbo].[tblMessage] (
    [MessageID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [MessageText] nvarchar(max) NULL,
    [msgType] int NULL DEFAULT 0,
    [msgGroup] nvarchar(255) NULL,
    [msgImportance] int NULL DEFAULT 0,
    [DateTimeCreated] datetime NULL,
    [DateTimeToDeliver] datetime NULL,
    [DateTimeToExpire] datetime NULL,
    [MessageSentSuccesffuly] int NULL DEFAULT 0,
    [IsSMS] int NULL DEFAULT 0,
    [msgSender] nvarchar(255) NULL,
    [DateTimeCreatedExact] datetime NULL,
    [UrlOrPostSent] nvarchar(max) NULL,
    [SMS_Provider] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblMessageRecepient') IS NULL
CREATE TABLE [dbo].[tblMessageRecepient] (
    [tblMessageRecepientID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [MessageID] int NULL,
    [Recepient] nvarchar(255) NULL,
    [RecepientPhone] nvarchar(50) NULL,
    [RecepientRelation] nvarchar(255) NULL,
    [msgViewed] int NULL DEFAULT 0,
    [msgResponse] nvarchar(max) NULL
)
GO
IF OBJECT_ID(N'dbo.tblSMS') IS NULL
CREATE TABLE [dbo].[tblSMS] (
    [smsProviderID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [smsProviderName] nvarchar(255) NULL,
    [smsUserName] nvarchar(255) NULL,
    [smsPassword] nvarchar(255) NULL,
    [smsSecretKey] nvarchar(255) NULL,
    [smsProviderDefault] bit NULL DEFAULT 0,
    [smsProviderEnabled] bit NULL DEFAULT 0,
    [siteUserName] nvarchar(255) NULL,
    [sitePassword] nvarchar(255) NULL,
    [smsSender] nvarchar(255) NULL,
    [cost] float NULL
)
GO
IF OBJECT_ID(N'dbo.tblSMSGroups') IS NULL
CREATE TABLE [dbo].[tblSMSGroups] (
    [SMSGroupID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ItemNumber] nvarchar(255) NULL,
    [ItemText] nvarchar(255) NULL,
    [Arguments] nvarchar(max) NULL,
    [aa] int NULL,
    [parent] int NULL,
    [owner_am_pmp] nvarchar(255) NULL,
    [auto] int NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'dbo.tblAutoSMS') IS NULL
CREATE TABLE [dbo].[tblAutoSMS] (
    [tblAutoSMSID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DateSent] datetime NULL,
    [Succesful] int NULL DEFAULT 0,
    [SMSID] int NULL,
    [PCSenderID] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblMessageAutoSMSErrorLog') IS NULL
CREATE TABLE [dbo].[tblMessageAutoSMSErrorLog] (
    [tblMessageAutoSMSErrorLogID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [errorDateTime] datetime NULL,
    [ErrorText] nvarchar(max) NULL,
    [SMS_Provider] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblSpecialNeedsStudents') IS NULL
CREATE TABLE [dbo].[tblSpecialNeedsStudents] (
    [tblSpecialNeedsStudentsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AM] int NULL,
    [Ar_Fak] nvarchar(255) NULL,
    [ID_No] nvarchar(255) NULL,
    [Sex] nvarchar(255) NULL,
    [category] nvarchar(max) NULL,
    [problems] nvarchar(max) NULL,
    [diefkolynseis] nvarchar(max) NULL,
    [stirixi] nvarchar(max) NULL,
    [apallages] nvarchar(max) NULL,
    [magnify] nvarchar(max) NULL,
    [homeSubjects] nvarchar(max) NULL,
    [comments] nvarchar(max) NULL
)
GO
IF OBJECT_ID(N'dbo.tblSpecialNeedsStudents_HomeTeachers') IS NULL
CREATE TABLE [dbo].[tblSpecialNeedsStudents_HomeTeachers] (
    [tblSpecialNeedsStudents_HomeTeachersID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TeacherID] nvarchar(255) NULL,
    [TeacherSSN] nvarchar(255) NULL,
    [LastName] nvarchar(255) NULL,
    [FirstName] nvarchar(255) NULL,
    [Specialty] nvarchar(255) NULL,
    [TelNumber] nvarchar(255) NULL,
    [Email] nvarchar(255) NULL,
    [Comments] nvarchar(max) NULL
)
GO
IF OBJECT_ID(N'dbo.COVID_Test') IS NULL
CREATE TABLE [dbo].[COVID_Test] (
    [COVID_TestID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StudentAM] bigint NULL,
    [ExpiryDate] datetime NULL,
    [ct_RegDate] datetime NULL,
    [ct_TeacherName] nvarchar(255) NULL,
    [PermitToTestExist] bit NULL DEFAULT 0,
    [IsVaccinated1] bit NULL DEFAULT 0,
    [IsVaccinated2] bit NULL DEFAULT 0,
    [IsVaccinatedRepeat] bit NULL DEFAULT 0,
    [Vaccination_Completed] bit NULL DEFAULT 0,
    [IsVaccinated1_Date] datetime NULL,
    [IsVaccinated2_Date] datetime NULL,
    [IsVaccinatedRepeat_Date] datetime NULL,
    [HasRecovered_Date] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.tblCOVID_KrousmaEpafi') IS NULL
CREATE TABLE [dbo].[tblCOVID_KrousmaEpafi] (
    [tblCOVID_KrousmaEpafiID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StudentAM] int NULL,
    [ZeroDate] date NULL,
    [LearnDate] date NULL,
    [Contacts_FirstReturnDate] date NULL,
    [Contacts_SecondReturnDate] date NULL,
    [Illness_FirstReturnDate] date NULL,
    [Illness_ReturnDate] date NULL,
    [Final_ReturnDate] date NULL,
    [Comments] nvarchar(max) NULL,
    [Option_Test2Stay] bit NULL DEFAULT 0,
    [IsFully_Vaccinated] bit NULL DEFAULT 0,
    [ownerTeacher] nvarchar(255) NULL,
    [ActivityID] int NULL,
    [ActivityDate] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.tblPCProblems_DeviceType') IS NULL
CREATE TABLE [dbo].[tblPCProblems_DeviceType] (
    [tblPCProblems_DeviceTypeID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DeviceType] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblPCProblems_ReportedProblem') IS NULL
CREATE TABLE [dbo].[tblPCProblems_ReportedProblem] (
    [tblPCProblems_ReportedProblemID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DeviceType] int NULL,
    [ReportedProblem] nvarchar(255) NULL
)
GO
IF OBJECT_ID(N'dbo.tblPCProblems') IS NULL
CREATE TABLE [dbo].[tblPCProblems] (
    [PCProblemsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ReportingTeacherName] nvarchar(255) NULL,
    [ReportingTeacherSpecialty] nvarchar(255) NULL,
    [RoomFullName] nvarchar(255) NULL,
    [RoomCodeName] nvarchar(255) NULL,
    [DeviceType] int NULL,
    [DeviceNameAsReported] nvarchar(255) NULL,
    [ReportDate] datetime NULL,
    [SeenDate] datetime NULL,
    [ReportedProblem] int NULL,
    [ReportedProblemDescription] nvarchar(max) NULL,
    [ResponsibleTeacherName] nvarchar(255) NULL,
    [SeenByTeacher] bit NULL DEFAULT 0,
    [SeenByTeacherTeacherName] nvarchar(255) NULL,
    [MarkedAsFinished] bit NULL DEFAULT 0,
    [MarkedAsFinishedTeacherName] nvarchar(255) NULL,
    [MarkedAsFinishedComments] nvarchar(max) NULL,
    [MarkedAsFinishedDate] datetime NULL
)
GO
IF OBJECT_ID(N'dbo.tblPCProblems_Solution') IS NULL
CREATE TABLE [dbo].[tblPCProblems_Solution] (
    [PCProblems_SolutionID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [tblPCProblems_ReportedProblemID] int NULL,
    [DeviceTypeAsSolved] int NULL,
    [DeviceNameAsSolved] nvarchar(255) NULL,
    [DeviceSerialNumber] nvarchar(255) NULL,
    [ReportedProblemAsSolved] int NULL,
    [RespondedTeacherName] nvarchar(255) NULL,
    [DiagnosedProblem] nvarchar(max) NULL,
    [Solution] nvarchar(max) NULL,
    [SolvedDate] datetime NULL,
    [TimeSpent] datetime NULL
)
GO
-- The one Settings row: school name and year, period times as FrmStudentChoices writes them on a
-- cleared database, ProcedureVersion 0 so that CreateStoredProcedures creates the procedures, and
-- the values the code reads without a NULL check. Other settings stay NULL, which the code reads
-- as its own defaults.
IF NOT EXISTS (SELECT * FROM [dbo].[Settings])
INSERT INTO [dbo].[Settings] ([SchoolName], [SchoolYear], [SchoolDistrict], [SchoolType], [per7], [per8], [days8], [ProcedureVersion], [AM_Length], [CardToPrint], [Sub_ExoBD])
VALUES (N'Σχολείο', N'2026-2027', N'', 3, N'07:30-08:15;08:15-09:00;09:15-10:00;10:00-10:45;11:10-11:55;11:55-12:40;12:50-13:35', N'07:30-08:10;08:10-08:50;09:05-09:45;09:45-10:25;10:45-11:25;11:25-12:05;12:15-12:55;12:55-13:35', N'', 0, 4, 3, N'ΕΞΩ Β.Δ.')
GO
