''' <summary>
''' Loads database tables into module-level DataTable fields, which the rest of the program reads as
''' in-memory copies. Each Copy method builds one query, runs it through RunSqlAccessR and stores
''' the result in its field, replacing the earlier table. CopyAllTables loads a fixed startup set,
''' and the other tables load only when their own method is called. Absence rows can first be loaded
''' for the current teacher only and then widened by merging more rows keyed on AbsenceID, so the
''' merge methods need Absence_ to be filled first.
''' </summary>
Module mdCopyTablesToPublicVar
    ''' <summary>
    ''' Each field stays Nothing until its Copy method runs, and every later call replaces the whole
    ''' reference, so code holding the old table keeps the old rows.
    ''' </summary>
    Public TaughtMaterial_, Absence_, Students_, StudentChoices_, TimeTable_, tblDeclareTest_, tblUsers_, Settings_, Teachers_, AbscentTeachers_, Substitutes_, Activities_ As DataTable
    Public tblStudentTelephones_, tblExtraRooms_, tblExcusePermit_, tblClubs_, tblClubsStudents_, tblClubsTeachers_, tblRegistration_Students, tblExtraDuties_, Activities_Categories_, tblSchooSchedule_, tblSpecialNeedsStudents_ As DataTable
    Public tblExams_Students_, tblExams_TimeTable_, tblExams_Subjects_, tblExams_SubjectOfficialName_, tblExams_ExtraRooms_, tblExams_AvailableTeachers_ As DataTable
    ''' <summary>
    ''' Passed as the third argument by the single-table loads. The count query, the Substitutes
    ''' delete and the CopyTableAbsenceAddTo query pass 0 instead.
    ''' </summary>
    Dim CommandTimeout As Integer = 60

    ''' <summary>
    ''' Only twelve tables load here; AbscentTeachers_, Substitutes_, the club, registration, exam
    ''' and other tables stay Nothing until their own method is called. TeacherName must be set
    ''' before this runs, because the first two loads filter on it.
    ''' </summary>
    Sub CopyAllTables()
        CopyTableTaughtMaterial_()
        CopyTableAbsence_()
        CopyTableStudents_()
        CopyTableStudentChoices_()
        CopyTableTimeTable_()
        CopytblDeclareTestTable_()
        CopytblUsersTable_()
        CopyTableSettings_()
        CopyTableTeachers_()
        CopyTableActivities_()
        CopyTabletblExtraRooms_()
        CopyTabletblExcusePermit_()
    End Sub

    Sub CopyTableTaughtMaterial_()
        Dim strQuery As String
        ' Doubling single quotes keeps a name such as O'Neil inside the SQL string literal.
        strQuery = "SELECT * FROM TaughtMaterial WHERE Teacher='" + Replace(TeacherName, "'", "''") + "';"
        TaughtMaterial_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTableAbsence_()
        Dim strQuery As String
        ' The first non-local load, while Absence_ is still Nothing, gets only the current
        ' teacher's rows. Any later call, or any call with the local setting on, reloads the whole
        ' table.
        If My.Settings.local Or Not IsNothing(Absence_) Then
            strQuery = "SELECT * FROM Absence;"
        Else
            strQuery = "SELECT * FROM Absence WHERE Teacher='" + Replace(TeacherName, "'", "''") + "';"
        End If
        Absence_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    ''' <summary>
    ''' Fills Absence_ with every row in pages of about 10000, merged by AbsenceID. Absence_ must
    ''' already hold a table, because its key is set and it is merged into at the end. It does
    ''' nothing when the local setting is on.
    ''' </summary>
    Sub CopyTableAbsenceForAllTeachers_()
        If My.Settings.local = False Then
            Dim dt As DataTable = Nothing
            Dim strQuery As String
            strQuery = "SELECT COUNT(*) AS CountOfAbsence FROM Absence"
            Dim dtCount As DataTable = RunSqlAccessR(strQuery, , 0)
            ' The row count sets the loop's upper bound and the progress bar maximum.
            Dim RowsInAbsence As Integer = dtCount.Rows.Item(0).Item("CountOfAbsence")
            frmMain.pbReport.Maximum = RowsInAbsence
            Dim increment As Integer = 10000
            Dim i As Integer
            i = 0
            Dim innerProgress As Integer
            innerProgress = i
            ' ROW_NUMBER starts at 1 and BETWEEN includes both ends. With 25000 rows, the pages
            ' are 0–10000, 10001–20001 and 20002–30002, and then i becomes 30003 and the loop
            ' stops. The pages do not overlap, and an empty table still runs the loop once.
            While i <= RowsInAbsence
                innerProgress = innerProgress + increment
                strQuery = "SELECT * FROM(SELECT *, ROW_NUMBER() OVER (ORDER BY AbsenceID) As RowNum From Absence) AS MyDerivedTable WHERE MyDerivedTable.RowNum BETWEEN " + CStr(i) + " And " + CStr(i + increment)

                If IsNothing(dt) Then
                    dt = RunSqlAccessR(strQuery, , CommandTimeout)
                Else
                    ' The key must be set before Merge so that incoming rows match existing ones
                    ' by AbsenceID instead of being appended as duplicates.
                    dt.PrimaryKey = New DataColumn() {dt.Columns("AbsenceID")}
                    dt.Merge(RunSqlAccessR(strQuery, , CommandTimeout))
                End If

                i = i + increment + 1
            End While
            ' Merging with a key updates Absence_ rows whose AbsenceID already exists and adds the
            ' rest. This widens a teacher-filtered load without discarding rows already there.
            Absence_.PrimaryKey = New DataColumn() {Absence_.Columns("AbsenceID")}
            Absence_.Merge(dt)
        End If
    End Sub

    Sub CopyTableAbsenceAddTo(
                Optional StartDate = Nothing, Optional EndDate = Nothing,
        Optional TmSynd = Nothing, Optional Subject = Nothing, Optional Teacher = Nothing, Optional StudentID = 0, Optional AM = 0)
        Dim strQuery As String = ""
        Dim dt As DataTable = Nothing
        Dim CaseNumber = 0
        ' Each later check overrides earlier ones, so only one filter wins. For example, passing
        ' Subject together with StudentID=12 gives case 5, and AM takes precedence over
        ' everything. With no usable argument, the method exits without querying.
        If Not IsNothing(StartDate) And Not IsNothing(EndDate) Then CaseNumber = 1
        If Not IsNothing(TmSynd) Then CaseNumber = 2
        If Not IsNothing(Subject) Then CaseNumber = 3
        If Not IsNothing(Teacher) Then CaseNumber = 4
        If StudentID <> 0 Then CaseNumber = 5
        If AM <> 0 Then CaseNumber = 6
        Select Case CaseNumber
            Case 1
                strQuery = "SELECT * FROM Absence WHERE AbDate>='2017-09-07 00:00:00.000' AND AbDate<='2017-09-08 00:00:00.000'"
            Case 2
                strQuery = "SELECT * FROM Absence WHERE TmSynd='Α1.1'"
            Case 3
                strQuery = "SELECT * FROM Absence WHERE Subject='Ρωσικά κατ (Β)'"
            Case 4
                strQuery = "SELECT * FROM Absence WHERE Teacher='ΠΑΠΑΔΑΚΗ ΕΛΕΝΗ'"
            Case 5
                strQuery = "SELECT * FROM Absence WHERE StudentID=500"
            Case 6
                strQuery = "SELECT * FROM Absence WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM=7698)"
            Case Else
                Exit Sub
        End Select
        dt = RunSqlAccessR(strQuery, , 0)
        ' A non-empty result is keyed and merged into Absence_, so Absence_ must already be loaded
        ' or the key assignment fails.
        If Not IsNothing(dt) Then
            dt.PrimaryKey = New DataColumn() {dt.Columns("AbsenceID")}
            Absence_.PrimaryKey = New DataColumn() {Absence_.Columns("AbsenceID")}
            Absence_.Merge(dt)
        End If
    End Sub

    Sub CopyTableStudents_()
        Dim strQuery As String
        ' Only these seven columns are loaded, so code reading other Students columns from
        ' Students_ will not find them.
        strQuery = "SELECT StudentID, AM ,LastName, FirstName, Guardian, Class, OMP FROM Students;"
        Students_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTableStudentChoices_()
        Dim strQuery As String
        strQuery = "SELECT * FROM StudentChoices;"
        StudentChoices_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTableTimeTable_()
        Dim strQuery As String
        strQuery = "SELECT * FROM TimeTable;"
        TimeTable_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopytblDeclareTestTable_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblDeclareTest;"
        tblDeclareTest_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopytblUsersTable_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblUsers;"
        tblUsers_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTableSettings_()
        Dim strQuery As String
        strQuery = "SELECT * FROM Settings;"
        Settings_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTableTeachers_()
        Dim strQuery As String
        strQuery = "SELECT * FROM Teachers;"
        Teachers_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTableAbscentTeachers_()
        Dim strQuery As String
        strQuery = "SELECT * FROM AbscentTeachers;"
        AbscentTeachers_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTableSubstitutes_()
        Dim strQuery As String
        ' Rows with Period 0 are deleted from the database itself, not just filtered out, before
        ' the reload. The cached table therefore never contains them, and each call changes stored
        ' data.
        strQuery = "DELETE FROM Substitutes WHERE Period=0"
        RunSqlAccessR(strQuery, , 0)
        strQuery = "SELECT * FROM Substitutes;"
        Substitutes_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTableActivities_()
        Dim strQuery As String
        strQuery = "SELECT * FROM Activities;"
        Activities_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTableStudentTelephones_()
        Dim strQuery As String
        ' Only students with a nonzero DefaultTel are kept. Phone columns are renamed, so callers
        ' read StudentPhone, FatherPhone, MotherPhone and PreferredPhone rather than the stored
        ' column names.
        strQuery = "Select AM, Sex, LastName, FirstName, StMobNo AS StudentPhone, F_MobPhone AS FatherPhone, M_MobPhone AS MotherPhone, DefaultTel AS PreferredPhone From tblRegistration_Students WHERE DefaultTel<>0"
        tblStudentTelephones_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTabletblExtraRooms_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblExtraRooms;"
        tblExtraRooms_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTabletblExcusePermit_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblExcusePermit;"
        tblExcusePermit_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTabletblClubs_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblClubs;"
        tblClubs_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTabletblClubsStudents_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblClubsStudents;"
        tblClubsStudents_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTabletblClubsTeachers_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblClubsTeachers;"
        tblClubsTeachers_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTabletblRegistration_Students()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblRegistration_Students;"
        ' Unlike the other fields, this one has no trailing underscore. It holds the full
        ' registration table, while tblStudentTelephones_ holds the filtered phone view of the
        ' same source.
        tblRegistration_Students = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTabletblExtraDuties_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblExtraDuties;"
        tblExtraDuties_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTableActivities_Categories_()
        Dim strQuery As String
        strQuery = "SELECT * FROM Activities_Categories;"
        Activities_Categories_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTabletblSchooSchedule_()
        Dim strQuery As String
        ' The query reads the table name exactly as written here, so it must match the stored
        ' table name.
        strQuery = "SELECT * FROM tblSchooSchedule"
        tblSchooSchedule_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTabletblSpecialNeedsStudents_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblSpecialNeedsStudents"
        tblSpecialNeedsStudents_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    ''' <summary>
    ''' The exam tables below load independently of one another and of CopyAllTables, so callers
    ''' needing exam data must call each loader they depend on.
    ''' </summary>
    Sub CopyTabletblExams_Students_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblExams_Students;"
        tblExams_Students_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTabletblExams_TimeTable_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblExams_TimeTable;"
        tblExams_TimeTable_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTabletblExams_Subjects_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblExams_Subjects;"
        tblExams_Subjects_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub
    Sub CopyTabletblExams_SubjectOfficialName_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblExams_SubjectOfficialName;"
        tblExams_SubjectOfficialName_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTabletblExams_ExtraRooms_()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblExams_ExtraRooms;"
        tblExams_ExtraRooms_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

    Sub CopyTabletblExams_AvailableTeachers()
        Dim strQuery As String
        strQuery = "SELECT * FROM tblExams_AvailableTeachers;"
        ' The method name lacks the trailing underscore, but the field it fills has one.
        tblExams_AvailableTeachers_ = RunSqlAccessR(strQuery, , CommandTimeout)
    End Sub

End Module
