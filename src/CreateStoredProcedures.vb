''' <summary>
''' Installs and versions the SQL Server stored procedures the program calls, sending every T-SQL
''' batch through RunSqlAccessR. CreateStoredProcedure reads Settings.ProcedureVersion. When that
''' column is missing, NULL or lower than the module's ProcedureVersion, it runs each
''' CreateProcedure_ routine in a fixed order and then writes the new number back. Each routine
''' builds one batch that creates an empty stub if the procedure does not exist, replaces the body
''' with ALTER PROCEDURE and grants EXECUTE to the database login. DropStoredProcedure applies the
''' same version test before dropping two procedures, so it only has an effect if it is called
''' before CreateStoredProcedure raises the stored version. Six of the data procedures do their work
''' only when the caller passes a non-empty xGUID that matches a tblUsers row.
''' </summary>
Module CreateStoredProcedures
    ''' <summary>
    ''' Principal named in the GRANT at the end of every creation batch. The follow-up GRANT
    ''' statements write the same name as a bracketed literal, so changing this field does not
    ''' change those second grants.
    ''' </summary>
    Private ReadOnly dbUserName As String = "DatabaseLogin"
    ''' <summary>
    ''' Target version compared with Settings.ProcedureVersion. If a stored value is 11 and this is
    ''' 12, everything is rebuilt and 12 is written back. If the stored value is 12 or higher,
    ''' CreateStoredProcedure does nothing. Raise this number whenever a procedure body below
    ''' changes, or databases already at this number keep the old bodies.
    ''' </summary>
    Private ReadOnly ProcedureVersion As Integer = 12
    ''' <summary>
    ''' Returns a boxed Boolean. True means the procedures were already current or were all rebuilt.
    ''' False means some statement threw, leaving the procedures before it rebuilt, the rest
    ''' untouched and the version unchanged.
    ''' </summary>
    Public Function CreateStoredProcedure()
        Try
            ' Starts as "rebuild". It only turns False when a readable stored version at least
            ' equal to ProcedureVersion is found.
            Dim CreateSPs As Boolean = True
            ' Looks the column up in the catalog before reading it. Selecting a ProcedureVersion
            ' column that does not exist would make the query itself fail.
            Dim cnstring As String = "select * from sys.columns where Name = N'ProcedureVersion' and Object_ID = Object_ID(N'[dbo].[Settings]')"
            Dim rsETOS As DataTable = RunSqlAccessR(cnstring, -10, 0)
            ' Also decides later whether the new version can be written back. Without the column
            ' there is nowhere to store it, so the rebuild happens on every call.
            Dim ProcedureVersionExists As Boolean = rsETOS.Rows.Count > 0
            If ProcedureVersionExists Then
                cnstring = "SELECT ProcedureVersion FROM Settings"
                rsETOS = RunSqlAccessR(cnstring, -10, 0)
                ' An empty Settings table leaves CreateSPs True, so the procedures are rebuilt
                ' even though the column exists.
                If rsETOS.Rows.Count > 0 Then
                    ' A NULL version is treated as out of date. Comparing DBNull with an Integer
                    ' would otherwise throw and return False.
                    If Not IsDBNull(rsETOS.Rows(0)("ProcedureVersion")) Then
                        ' Only the first Settings row is consulted. The comparison relies on late
                        ' binding to compare the database value with the Integer. For example, a
                        ' stored 12 against ProcedureVersion 12 skips the rebuild.
                        If rsETOS.Rows(0)("ProcedureVersion") >= ProcedureVersion Then
                            CreateSPs = False
                        End If
                    End If
                End If
            End If
            ' The calls run strictly one after another. An exception in any of them jumps to the
            ' Catch, so the later procedures are not touched and the version update below never
            ' runs. A failed rebuild is therefore retried in full on the next call.
            If CreateSPs = True Then
                CreateProcedure_SelectSchoolNameAndYearSettings()
                CreateProcedure_GetDateTime()
                CreateProcedure_DecideOrario()
                CreateProcedure_SelectAllUsers()
                CreateProcedure_SelectComputerUsers()
                CreateProcedure_SelectUserNameByTeacherName()
                CreateProcedure_SelectUserNameByDay_Period_Room()
                CreateProcedure_SelectApprovedUserByUserName_Password()
                CreateProcedure_GetSqlCredentialsByUserName_Password()
                CreateProcedure_SavePCProblem()
                CreateProcedure_LoadPCProblem()
                CreateProcedure_LoadPCProblemPending()
                CreateProcedure_LoadPCSolution()
                CreateProcedure_SavePCSolution()
                ' Besides defining the procedure, this call empties tblUserSpecialty and resets
                ' its identity. That table is refilled only when the FilltblUserSpecialty
                ' procedure is later executed.
                CreateProcedure_FilltblUserSpecialty()
                CreateProcedure_UnregisteredUsers()
                CreateProcedure_SelectTeacherByPMP()
                CreateProcedure_SelectTeacherTimeTable()
                CreateProcedure_DeletePMP()
                CreateProcedure_UpdatePMP()
                CreateProcedure_SelectPMPByID()
                CreateProcedure_RegUser()
                CreateProcedure_areStudentsInActivity_Date()
                CreateProcedure_SelectAllStudentUsers()

                ' The version is written only after every procedure above succeeded. That ordering
                ' is what lets a partial failure be retried.
                If ProcedureVersionExists Then
                    ' The UPDATE has no WHERE clause, so every Settings row gets the new version.
                    ' That matches the read above, which uses only row 0.
                    cnstring = "UPDATE Settings SET ProcedureVersion = " & ProcedureVersion
                    RunSqlAccessR(cnstring, -10, 0)
                End If
            End If
            ' Also reached when no rebuild was needed, so callers cannot tell "already current"
            ' from "rebuilt".
            Return True
        Catch ex As Exception
            ' The exception is discarded. Only the Boolean result reports that the rebuild stopped
            ' part way.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Repeats CreateStoredProcedure's version test without a Try. An error while reading the
    ''' version therefore propagates to the caller, while errors from individual drops are turned
    ''' into a False result. Once CreateStoredProcedure has stored the current version, this method
    ''' drops nothing and returns True.
    ''' </summary>
    Public Function DropStoredProcedure()
        Dim CreateSPs As Boolean = True
        Dim cnstring As String = "select * from sys.columns where Name = N'ProcedureVersion' and Object_ID = Object_ID(N'[dbo].[Settings]')"
        Dim rsETOS As DataTable = RunSqlAccessR(cnstring, -10, 0)
        Dim ProcedureVersionExists As Boolean = rsETOS.Rows.Count > 0
        If ProcedureVersionExists Then
            cnstring = "SELECT ProcedureVersion FROM Settings"
            rsETOS = RunSqlAccessR(cnstring, -10, 0)
            If rsETOS.Rows.Count > 0 Then
                If Not IsDBNull(rsETOS.Rows(0)("ProcedureVersion")) Then
                    If rsETOS.Rows(0)("ProcedureVersion") >= ProcedureVersion Then
                        CreateSPs = False
                    End If
                End If
            End If
        End If
        ' Stays True if there is nothing to drop, or if every drop succeeded or found no procedure
        ' to drop.
        Dim success As Boolean = True
        If CreateSPs = True Then
            ' Only these two procedures are dropped. The next CreateStoredProcedure sees them
            ' missing and goes through the stub-creation branch for them, while the others are
            ' altered in place.
            Dim listOfProcedures As String() = {"FilltblUserSpecialty", "RegUser"}
            For Each ProcedureName As String In listOfProcedures
                ' VB's And does not short-circuit, so DropProcedure is still called for every name
                ' after an earlier failure. Any single False makes the overall result False.
                success = success And DropProcedure(ProcedureName)
            Next
        End If
        Return success
    End Function
    ''' <summary>
    ''' Reports whether a procedure (object type P) with this name exists in the dbo schema. Returns
    ''' a boxed Boolean based on whether the catalog query returned any row.
    ''' </summary>
    Private Function ProcedureExists(ProcedureName As String)
        ' The name is concatenated into the quoted OBJECT_ID argument, so it must not contain a
        ' single quote or a closing bracket. A name not in dbo is reported as absent.
        Dim cnstring As String = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')"
        Dim rsETOS As DataTable = RunSqlAccessR(cnstring, -10, 0)
        If rsETOS.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Drops the named procedure if it exists. A missing procedure counts as success. Any
    ''' exception, including one from the existence check, is caught and reported as False.
    ''' </summary>
    Private Function DropProcedure(ProcedureName As String)
        Try
            If ProcedureExists(ProcedureName) Then
                ' The name is unqualified, so SQL Server resolves it in the connection's default
                ' schema, whereas ProcedureExists checked dbo.
                Dim cnstring As String = "DROP PROCEDURE " & ProcedureName
                RunSqlAccessR(cnstring, -10, 0)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' All the CreateProcedure_ routines follow the same three-part batch. IF NOT EXISTS creates a
    ''' stub with an empty body. exec runs ALTER PROCEDURE with the real body. GRANT EXECUTE runs in
    ''' the same batch. Running the script again therefore replaces the body instead of failing on
    ''' an existing object.
    ''' </summary>
    Private Sub CreateProcedure_SelectSchoolNameAndYearSettings()
        Dim ProcedureName As String = "SelectSchoolNameAndYearSettings"
        ' CREATE and ALTER PROCEDURE must each be the only statement in their batch, which is why
        ' both are wrapped in exec(...) strings. Because the body sits inside a T-SQL string
        ' literal, any single quote in it must be doubled. The stub's parameter list is irrelevant
        ' because the ALTER replaces it.
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " AS " &
                                 " SET NOCOUNT ON; " &
                                 " SELECT SchoolName, SchoolYear FROM Settings; " &
                                 " ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
        ' Repeats the grant as a separate statement, with the login name bracketed.
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Callers get the database server's clock rather than the local machine's, so every client
    ''' reads the same time source.
    ''' </summary>
    Private Sub CreateProcedure_GetDateTime()
        Dim ProcedureName As String = "GetDateTime"
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " AS BEGIN SET NOCOUNT ON; END') END " &
                                  " exec(' ALTER PROCEDURE " & ProcedureName & " AS " &
                                  " SET NOCOUNT ON; " &
                                  " SELECT GETDATE() AS CurrentDateTime; " &
                                  " ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Returns the school-type and period/day settings columns from Settings. Settings is not
    ''' filtered, so with several rows the caller receives them all.
    ''' </summary>
    Private Sub CreateProcedure_DecideOrario()
        Dim ProcedureName As String = "DecideOrario"
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " AS BEGIN SET NOCOUNT ON; END') END " &
                                 "exec(' ALTER PROCEDURE " & ProcedureName & " AS " &
                                 " SET NOCOUNT ON; " &
                                 " SELECT SchoolType, per7, per8, days8 FROM Settings " &
                                 " ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    Private Sub CreateProcedure_SelectAllUsers()
        Dim ProcedureName As String = "SelectAllUsers"
        ' Inside the exec string, ''Admin'' becomes the literal 'Admin' in the stored body. That
        ' user is excluded from the list, which is sorted by UserName.
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " AS " &
                                 " SET NOCOUNT ON; " &
                                 " Select UserName, userPMP FROM tblUsers WHERE UserName<>''Admin'' ORDER BY UserName ASC; ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & "; "
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Returns the room and teacher tallies stored for one PID. An unknown PID yields an empty
    ''' result, not an error.
    ''' </summary>
    Private Sub CreateProcedure_SelectComputerUsers()
        Dim ProcedureName As String = "SelectComputerUsers"
        ' @PID is nvarchar, so callers pass the identifier as text. Matching follows the column's
        ' collation.
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @PID nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @PID nvarchar(255) AS " &
                                 " SET NOCOUNT ON; " &
                                 " SELECT PID, CurrentRoom, CurrentRoomCount, CurrentTeacher, CurrentTeacherCount FROM tblComputerUsers Where PID=@PID  ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Resolves a teacher's full name to login names in two steps: Teachers.FullName gives PMP, and
    ''' PMP matches tblUsers.userPMP. Duplicate full names or shared PMPs can return several user
    ''' names.
    ''' </summary>
    Private Sub CreateProcedure_SelectUserNameByTeacherName()
        Dim ProcedureName As String = "SelectUserNameByTeacherName"
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @FullName nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @FullName nvarchar(255) AS " &
                                 " SET NOCOUNT ON; " &
                                 " SELECT UserName FROM tblUsers WHERE userPMP IN (SELECT PMP FROM Teachers WHERE FullName=@FullName)  ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Finds who is teaching in a room at a given day and period. TimeTable gives the teacher name,
    ''' Teachers maps it to PMP, and tblUsers maps PMP to UserName. If no timetable row matches, the
    ''' result is empty.
    ''' </summary>
    Private Sub CreateProcedure_SelectUserNameByDay_Period_Room()
        Dim ProcedureName As String = "SelectUserNameByDay_Period_Room"
        ' @Period is an int while @Day and @Room are text, so the caller must pass the period as a
        ' number for the comparison against TimeTable.Period.
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @Day nvarchar(255), @Period int, @Room nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @Day nvarchar(255), @Period int, @Room nvarchar(255) AS " &
                                 " SET NOCOUNT ON; " &
                                 " SELECT UserName FROM tblUsers WHERE userPMP IN (SELECT PMP FROM Teachers WHERE FullName IN (SELECT TeacherName FROM TimeTable WHERE Day=@Day AND Period=@Period AND Room=@Room))  ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & "; "
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Returns the full tblUsers row only when name and password both match and userApproved is 1.
    ''' An unapproved account with correct credentials gets an empty result, the same as a wrong
    ''' password.
    ''' </summary>
    Private Sub CreateProcedure_SelectApprovedUserByUserName_Password()
        Dim ProcedureName As String = "SelectApprovedUserByUserName_Password"
        ' The password is compared as stored, inside SQL. Whatever form tblUsers holds must be the
        ' form the caller sends.
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255), @userPassword nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @UserName nvarchar(255), @userPassword nvarchar(255) AS " &
                                 " SET NOCOUNT ON; " &
                                 " SELECT * FROM tblUsers WHERE ((UserName=@UserName) AND (userPassword=@userPassword) AND (userApproved=1));  ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & "; "
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Performs the same approved-user test as SelectApprovedUserByUserName_Password. Only if it
    ''' passes does it return the enc_key, sqllogin and sqlpassword columns of tblCredentials.
    ''' Otherwise no result set is produced at all, so callers must handle a missing table rather
    ''' than an empty one.
    ''' </summary>
    Private Sub CreateProcedure_GetSqlCredentialsByUserName_Password()
        Dim ProcedureName As String = "GetSqlCredentialsByUserName_Password"
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255), @userPassword nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @UserName nvarchar(255), @userPassword nvarchar(255) AS " &
                                 " SET NOCOUNT ON; " &
                                 " If EXISTS(SELECT * FROM tblUsers WHERE ((UserName= @UserName) AND (userPassword=@userPassword) AND (userApproved=1))  ) SELECT enc_key, sqllogin, sqlpassword FROM tblCredentials  ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    Private Sub CreateProcedure_areStudentsInActivity_Date()
        Dim ProcedureName As String = "areStudentsInActivity_Date"
        ' In the body, '''' becomes '' (an empty string) and '','' becomes ','. This is the
        ' quoting that doubling inside exec produces.
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255), @userPassword nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @xGUID nvarchar(255), @ActAM varchar(MAX), @ActDate nvarchar(15) AS " &
                                 " SET NOCOUNT ON; " &
                                 " If EXISTS(SELECT * FROM tblUsers WHERE (xGUID= @xGUID) AND (@xGUID<>'''')) " &
                                 "BEGIN " &
                                 "SET @ActDate= ''%'' + @ActDate + ''%'' ; " &
                                 "Select Activities_ActAM.ActivityID, Activities_ActAM.ActAM FROM Activities_ActAM Join Activities on Activities.ActivityID=Activities_ActAM.ActivityID WHERE(ActDate Like @ActDate) AND Activities_ActAM.ActAM IN (SELECT value FROM STRING_SPLIT(@ActAM, '','')) END') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        ' STRING_SPLIT needs database compatibility level 130 or higher and does not trim spaces.
        ' For example, "12,15" matches ActAM values 12 and 15, but in "12, 15" the second item
        ' keeps its leading space. @ActDate is wrapped as '%' + value + '%', so "2024" matches any
        ' ActDate text containing it.
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Inserts one problem report into tblPCProblems, but only for a caller whose non-empty xGUID
    ''' matches a tblUsers row. With any other xGUID the procedure completes without inserting and
    ''' without raising an error.
    ''' </summary>
    Private Sub CreateProcedure_SavePCProblem()
        Dim ProcedureName As String = "SavePCProblem"
        ' The column list and VALUES list are positional, so adding a field means adding it in the
        ' same place in both lists and in the parameter list of the ALTER body below.
        Dim SQLString As String = "INSERT INTO tblPCProblems ([ReportingTeacherName], [ReportingTeacherSpecialty],[RoomFullName],[RoomCodeName],[DeviceType],[DeviceNameAsReported],[ReportDate],[SeenDate],[ReportedProblem],[ReportedProblemDescription],[ResponsibleTeacherName],[SeenByTeacher],[SeenByTeacherTeacherName],[MarkedAsFinished],[MarkedAsFinishedTeacherName],[MarkedAsFinishedComments], MarkedAsFinishedDate) VALUES (@ReportingTeacherName,@ReportingTeacherSpecialty,@RoomFullName,@RoomCodeName,@DeviceType,@DeviceNameAsReported,@ReportDate,@SeenDate,@ReportedProblem,@ReportedProblemDescription,@ResponsibleTeacherName, @SeenByTeacher,@SeenByTeacherTeacherName,@MarkedAsFinished,@MarkedAsFinishedTeacherName,@MarkedAsFinishedComments,@MarkedAsFinishedDate)"
        ' Uses the same stub, ALTER and grant pattern. The @xGUID parameter exists only for the
        ' access check and is not stored in the inserted row.
        Dim cnstring As String = "If Not EXISTS (Select * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255), @userPassword nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @xGUID nvarchar(255), @ReportingTeacherName varchar(255), @ReportingTeacherSpecialty varchar(255), @RoomFullName varchar(255), @RoomCodeName varchar(255), @DeviceType int, @DeviceNameAsReported varchar(255), @ReportDate datetime, @SeenDate datetime, @ReportedProblem int, @ReportedProblemDescription varchar(MAX), @ResponsibleTeacherName varchar(255), @SeenByTeacher bit, @SeenByTeacherTeacherName varchar(255), @MarkedAsFinished bit, @MarkedAsFinishedTeacherName varchar(255), @MarkedAsFinishedComments varchar(MAX), @MarkedAsFinishedDate datetime " &
                                 " AS" &
                                 " SET NOCOUNT ON; " &
                                 " If EXISTS(SELECT * FROM tblUsers WHERE (xGUID= @xGUID) AND (@xGUID<>'''')) BEGIN " & SQLString & " END') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Returns problem reports joined to their device-type and problem lookup rows, with Greek
    ''' column aliases. Callers that read columns by name must use those aliases. Reports whose type
    ''' codes have no lookup row are dropped by the inner joins.
    ''' </summary>
    Private Sub CreateProcedure_LoadPCProblem()
        Dim ProcedureName As String = "LoadPCProblem"
        ' A @PCProblemsID of 0 or more selects that single report. Any negative value, for example
        ' -1, returns every report. Apart from that WHERE clause, both branches are identical and
        ' must be edited together.
        Dim SQLString As String = "if @PCProblemsID>=0 " &
                                  "BEGIN " &
                                  "SELECT PCProblemsID AS ID, ReportingTeacherName AS Καθηγητής, ReportingTeacherSpecialty AS Ειδικότητα, RoomFullName AS Αίθουσα, RoomCodeName AS [Κωδ. Αίθουσας], tblPCProblems.DeviceType AS [Τύπος Συσκευής], tblPCProblems_DeviceType.DeviceType As Συσκευή, DeviceNameAsReported AS [Όνομα Συσκευής], ReportDate AS [Ημ. Αναφοράς], SeenDate AS [Ημ. Παραλαβής], tblPCProblems.ReportedProblem AS Πρόβλημα, tblPCProblems_ReportedProblem.ReportedProblem As [Πρόβλημα που Αναφέρθηκε], ReportedProblemDescription AS [Περιγραφή Προβλήματος], ResponsibleTeacherName AS [Υπεύθυνος Καθηγητής], SeenByTeacher AS Παραλήφθηκε, SeenByTeacherTeacherName AS [Παραλήφθηκε από], MarkedAsFinished AS Ολοκληρώθηκε, MarkedAsFinishedTeacherName AS [Ολοκληρώθηκε από], MarkedAsFinishedComments AS [Σχόλια], MarkedAsFinishedDate AS [Ημ. Ολοκλήρωσης] FROM tblPCProblems Join tblPCProblems_DeviceType On tblPCProblems_DeviceTypeID=tblPCProblems.[DeviceType] Join tblPCProblems_ReportedProblem On tblPCProblems_ReportedProblem.tblPCProblems_ReportedProblemID=tblPCProblems.[ReportedProblem] where PCProblemsID=@PCProblemsID;" &
                                  "end else begin " &
                                  "SELECT PCProblemsID AS ID, ReportingTeacherName AS Καθηγητής, ReportingTeacherSpecialty AS Ειδικότητα, RoomFullName AS Αίθουσα, RoomCodeName AS [Κωδ. Αίθουσας], tblPCProblems.DeviceType AS [Τύπος Συσκευής], tblPCProblems_DeviceType.DeviceType As Συσκευή, DeviceNameAsReported AS [Όνομα Συσκευής], ReportDate AS [Ημ. Αναφοράς], SeenDate AS [Ημ. Παραλαβής], tblPCProblems.ReportedProblem AS Πρόβλημα, tblPCProblems_ReportedProblem.ReportedProblem As [Πρόβλημα που Αναφέρθηκε], ReportedProblemDescription AS [Περιγραφή Προβλήματος], ResponsibleTeacherName AS [Υπεύθυνος Καθηγητής], SeenByTeacher AS Παραλήφθηκε, SeenByTeacherTeacherName AS [Παραλήφθηκε από], MarkedAsFinished AS Ολοκληρώθηκε, MarkedAsFinishedTeacherName AS [Ολοκληρώθηκε από], MarkedAsFinishedComments AS [Σχόλια], MarkedAsFinishedDate AS [Ημ. Ολοκλήρωσης] FROM tblPCProblems Join tblPCProblems_DeviceType On tblPCProblems_DeviceTypeID=tblPCProblems.[DeviceType] Join tblPCProblems_ReportedProblem On tblPCProblems_ReportedProblem.tblPCProblems_ReportedProblemID=tblPCProblems.[ReportedProblem];" &
                                  "end"
        ' The procedure is wrapped in the same xGUID gate. An unmatched or empty xGUID returns no
        ' result set.
        Dim cnstring As String = "If Not EXISTS (Select * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255), @userPassword nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @xGUID nvarchar(255), @PCProblemsID int AS" &
                                 " SET NOCOUNT ON; " &
                                 " If EXISTS(SELECT * FROM tblUsers WHERE (xGUID= @xGUID) AND (@xGUID<>'''')) BEGIN " & SQLString & " END') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Returns saved solutions joined to their device-type and reported-problem lookups. SolvedDate
    ''' is converted with style 103 (dd/mm/yyyy text), and TimeSpent is cast to time(0), which drops
    ''' fractional seconds and the offset part.
    ''' </summary>
    Private Sub CreateProcedure_LoadPCSolution()
        Dim ProcedureName As String = "LoadPCSolution"
        ' As in LoadPCProblem, a non-negative ID selects one row and a negative ID returns all
        ' rows. The two SELECTs must be kept in step.
        Dim SQLString As String = "if @PCProblems_SolutionID>=0 " &
                                  "BEGIN " &
                                  "SELECT [PCProblems_SolutionID] AS ID, tblPCProblems_Solution.[tblPCProblems_ReportedProblemID] As C_ID," &
                                  "[DeviceTypeAsSolved] As [Τύπος Συσκευής],tblPCProblems_DeviceType.DeviceType As Συσκευή,[DeviceNameAsSolved] As [Όνομα Συσκευής],[DeviceSerialNumber] As [Σειριακός Αριθμός],[ReportedProblemAsSolved] As Πρόβλημα,ReportedProblem As [Πρόβλημα που Αναφέρθηκε],[RespondedTeacherName] As Καθηγητής," &
                                  "[DiagnosedProblem] As [Πρόβλημα που εντοπίστηκε],[Solution] As Λύση,CONVERT (nvarchar,[SolvedDate],103) As [Ημ. Επίλυσης],CAST([TimeSpent] AS time(0)) As [Χρόνος Λύσης] From tblPCProblems_Solution Join tblPCProblems_DeviceType On tblPCProblems_DeviceTypeID=[DeviceTypeAsSolved] Join tblPCProblems_ReportedProblem On tblPCProblems_ReportedProblem.tblPCProblems_ReportedProblemID=[ReportedProblemAsSolved] Where PCProblems_SolutionID = @PCProblems_SolutionID;" &
                                  "end else begin " &
                                  "SELECT [PCProblems_SolutionID] AS ID,tblPCProblems_Solution.[tblPCProblems_ReportedProblemID] AS C_ID,[DeviceTypeAsSolved] AS [Τύπος Συσκευής],tblPCProblems_DeviceType.DeviceType AS Συσκευή,[DeviceNameAsSolved] AS [Όνομα Συσκευής],[DeviceSerialNumber] AS [Σειριακός Αριθμός],[ReportedProblemAsSolved] AS Πρόβλημα,ReportedProblem AS [Πρόβλημα που Αναφέρθηκε],[RespondedTeacherName] AS Καθηγητής,[DiagnosedProblem] AS [Πρόβλημα που εντοπίστηκε],[Solution] AS Λύση,CONVERT (nvarchar,[SolvedDate],103) AS [Ημ. Επίλυσης],CAST([TimeSpent] AS time(0)) AS [Χρόνος Λύσης] FROM tblPCProblems_Solution JOIN tblPCProblems_DeviceType on tblPCProblems_DeviceTypeID=[DeviceTypeAsSolved] JOIN tblPCProblems_ReportedProblem on tblPCProblems_ReportedProblem.tblPCProblems_ReportedProblemID=[ReportedProblemAsSolved];" &
                                  "end"
        Dim cnstring As String = "If Not EXISTS (Select * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255), @userPassword nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @xGUID nvarchar(255), @PCProblems_SolutionID int AS" &
                                 " SET NOCOUNT ON; " &
                                 " If EXISTS(SELECT * FROM tblUsers WHERE (xGUID= @xGUID) AND (@xGUID<>'''')) BEGIN " & SQLString & " END') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Inserts a solution record into tblPCProblems_Solution behind the xGUID gate. An unmatched
    ''' xGUID completes silently without inserting.
    ''' </summary>
    Private Sub CreateProcedure_SavePCSolution()
        Dim ProcedureName As String = "SavePCSolution"
        ' tblPCProblems_ReportedProblemID comes from the caller and ties the solution to a problem
        ' record. Nothing here checks that such a problem exists.
        Dim SQLString As String = "INSERT INTO tblPCProblems_Solution ([tblPCProblems_ReportedProblemID],[DeviceTypeAsSolved],[DeviceNameAsSolved] ,[DeviceSerialNumber] ,[ReportedProblemAsSolved] ,[RespondedTeacherName] ,[DiagnosedProblem] ,[Solution] ,[SolvedDate] ,[TimeSpent] ) VALUES (@tblPCProblems_ReportedProblemID,@DeviceTypeAsSolved,@DeviceNameAsSolved ,@DeviceSerialNumber ,@ReportedProblemAsSolved ,@RespondedTeacherName ,@DiagnosedProblem ,@Solution ,@SolvedDate ,@TimeSpent)"
        ' @SolvedDate is declared as date, so any time part is discarded. @TimeSpent is a
        ' datetimeoffset(7), which LoadPCSolution later casts back to a time value.
        Dim cnstring As String = "If Not EXISTS (Select * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255), @userPassword nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @xGUID nvarchar(255), @tblPCProblems_ReportedProblemID int, @DeviceTypeAsSolved int, @DeviceNameAsSolved varchar(255), @DeviceSerialNumber varchar(255), @ReportedProblemAsSolved int, @RespondedTeacherName varchar(255), @DiagnosedProblem varchar(max), @Solution varchar(max), @SolvedDate date, @TimeSpent datetimeoffset(7) " &
                                 " AS" &
                                 " SET NOCOUNT ON; " &
                                 " If EXISTS(SELECT * FROM tblUsers WHERE (xGUID= @xGUID) AND (@xGUID<>'''')) BEGIN " & SQLString & " END') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Same shape as LoadPCProblem, but both branches add MarkedAsFinished=0. Asking for a finished
    ''' report by ID therefore returns an empty result.
    ''' </summary>
    Private Sub CreateProcedure_LoadPCProblemPending()
        Dim ProcedureName As String = "LoadPCProblemPending"
        Dim SQLString As String = "if @PCProblemsID>=0 " &
                                  "BEGIN " &
                                  "SELECT PCProblemsID AS ID, ReportingTeacherName AS Καθηγητής, ReportingTeacherSpecialty AS Ειδικότητα, RoomFullName AS Αίθουσα, RoomCodeName AS [Κωδ. Αίθουσας], tblPCProblems.DeviceType AS [Τύπος Συσκευής], tblPCProblems_DeviceType.DeviceType As Συσκευή, DeviceNameAsReported AS [Όνομα Συσκευής], ReportDate AS [Ημ. Αναφοράς], SeenDate AS [Ημ. Παραλαβής], tblPCProblems.ReportedProblem AS Πρόβλημα, tblPCProblems_ReportedProblem.ReportedProblem As [Πρόβλημα που Αναφέρθηκε], ReportedProblemDescription AS [Περιγραφή Προβλήματος], ResponsibleTeacherName AS [Υπεύθυνος Καθηγητής], SeenByTeacher AS Παραλήφθηκε, SeenByTeacherTeacherName AS [Παραλήφθηκε από], MarkedAsFinished AS Ολοκληρώθηκε, MarkedAsFinishedTeacherName AS [Ολοκληρώθηκε από], MarkedAsFinishedComments AS [Σχόλια], MarkedAsFinishedDate AS [Ημ. Ολοκλήρωσης] FROM tblPCProblems Join tblPCProblems_DeviceType On tblPCProblems_DeviceTypeID=tblPCProblems.[DeviceType] Join tblPCProblems_ReportedProblem On tblPCProblems_ReportedProblem.tblPCProblems_ReportedProblemID=tblPCProblems.[ReportedProblem] where PCProblemsID=@PCProblemsID AND MarkedAsFinished=0;" &
                                  "end else begin " &
                                  "SELECT PCProblemsID AS ID, ReportingTeacherName AS Καθηγητής, ReportingTeacherSpecialty AS Ειδικότητα, RoomFullName AS Αίθουσα, RoomCodeName AS [Κωδ. Αίθουσας], tblPCProblems.DeviceType AS [Τύπος Συσκευής], tblPCProblems_DeviceType.DeviceType As Συσκευή, DeviceNameAsReported AS [Όνομα Συσκευής], ReportDate AS [Ημ. Αναφοράς], SeenDate AS [Ημ. Παραλαβής], tblPCProblems.ReportedProblem AS Πρόβλημα, tblPCProblems_ReportedProblem.ReportedProblem As [Πρόβλημα που Αναφέρθηκε], ReportedProblemDescription AS [Περιγραφή Προβλήματος], ResponsibleTeacherName AS [Υπεύθυνος Καθηγητής], SeenByTeacher AS Παραλήφθηκε, SeenByTeacherTeacherName AS [Παραλήφθηκε από], MarkedAsFinished AS Ολοκληρώθηκε, MarkedAsFinishedTeacherName AS [Ολοκληρώθηκε από], MarkedAsFinishedComments AS [Σχόλια], MarkedAsFinishedDate AS [Ημ. Ολοκλήρωσης] FROM tblPCProblems Join tblPCProblems_DeviceType On tblPCProblems_DeviceTypeID=tblPCProblems.[DeviceType] Join tblPCProblems_ReportedProblem On tblPCProblems_ReportedProblem.tblPCProblems_ReportedProblemID=tblPCProblems.[ReportedProblem] WHERE MarkedAsFinished=0;" &
                                  "end"
        Dim cnstring As String = "If Not EXISTS (Select * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255), @userPassword nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @xGUID nvarchar(255), @PCProblemsID int AS" &
                                 " SET NOCOUNT ON; " &
                                 " If EXISTS(SELECT * FROM tblUsers WHERE (xGUID= @xGUID) AND (@xGUID<>'''')) BEGIN " & SQLString & " END') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Creating this procedure has immediate side effects: every row of tblUserSpecialty is
    ''' deleted, and the identity seed is reset before the procedure is defined.
    ''' </summary>
    Private Sub CreateProcedure_FilltblUserSpecialty()
        Dim ProcedureName As String = "FilltblUserSpecialty"
        Dim SQLString As String = "DELETE FROM [tblUserSpecialty]"
        RunSqlAccessR(SQLString, -10, 0)
        ' After RESEED to 0 on a table that has held rows, the next inserted row gets identity 1,
        ' so refilled specialties are numbered again from 1.
        SQLString = "DBCC CHECKIDENT(tblUserSpecialty, RESEED, 0);"
        RunSqlAccessR(SQLString, -10, 0)
        ' The procedure body inserts the fixed specialty list only when the table is empty, so
        ' running it repeatedly does not add rows twice. The VB multi-line literal keeps its line
        ' breaks and tabs inside the SQL. The doubled quotes become single quotes once exec
        ' unwraps the body. Each row pairs a specialty with a SchoolType label and SchoolCode (3
        ' or 4).
        Dim InnerSQLstring As String = "IF NOT EXISTS (SELECT * FROM [tblUserSpecialty])
            BEGIN 
				INSERT INTO [tblUserSpecialty]
			   ([UserSpecialty],[SchoolType],[SchoolCode])
				VALUES
			   (''Αγγλικών'',''Λύκειο'',3),
			   (''Βιολογίας'',''Λύκειο'',3),
			   (''Γαλλικών'',''Λύκειο'',3),
			   (''Γερμανικών'',''Λύκειο'',3),
			   (''Γεωγραφίας'',''Λύκειο'',3),
			   (''Γεωλογίας'',''Λύκειο'',3),
			   (''Εμπορικών/Οικονομικών'',''Λύκειο'',3),
			   (''Θεατρολογίας'',''Λύκειο'',3),
			   (''Θρησκευτικών'',''Λύκειο'',3),
			   (''Ισπανικών'',''Λύκειο'',3),
			   (''Ιταλικών'',''Λύκειο'',3),
			   (''Μαθηματικών'',''Λύκειο'',3),
			   (''Μουσικής'',''Λύκειο'',3),
			   (''Οικιακής Οικονομίας'',''Λύκειο'',3),
			   (''Πληροφορικής/Επιστήμης Η.Υ.'',''Λύκειο'',3),
			   (''Ρωσσικών'',''Λύκειο'',3),
			   (''Συμβουλευτικής και Επαγγελματικής Αγωγής'',''Λύκειο'',3),
			   (''Σχεδιασμού και Τεχνολογίας'',''Λύκειο'',3),
			   (''Τέχνης'',''Λύκειο'',3),
			   (''Τεχνολογίας'',''Λύκειο'',3),
			   (''Τουρκικών'',''Λύκειο'',3),
			   (''Φιλολογικών'',''Λύκειο'',3),
			   (''Φυσικής'',''Λύκειο'',3),
			   (''Φυσικής Αγωγής'',''Λύκειο'',3),
			   (''Φυσιογνωστικών'',''Λύκειο'',3),
			   (''Φωτογραφικής Τέχνης'',''Λύκειο'',3),
			   (''Χημείας'',''Λύκειο'',3),
			   (''Αργυροχοΐας Χρυσοχοΐας'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Γεωπονίας (Ανθοκομία-Κηποτεχνία)'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Γεωπονίας (Φυτική Παραγωγή)'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Αργυροχοΐας Χρυσοχοΐας'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Γραφικών Τεχνών'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Διακοσμητικής'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Δομικών (Αρχιτεκτονική)'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Δομικών (Πολιτική Μηχανική Κατασκευές)'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Ηλεκτρολογία Εγκαταστάσεων'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Ηλεκτρολογίας'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Ηλεκτρολογίας (Γενική)'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Ηλεκτρολογίας (Ηλεκτρονική)'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Ηλεκτρολογίας (Ρεύμα Ψηλής Έντασης)'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Κοπτικής - Ραπτικής'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Μηχανικής Αυτοκινήτων'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Μηχανικής Ηλεκτρονικών Υπολογιστών'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Μηχανολογίας (Γενική)'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Μηχανολογίας (Θερμοδυναμικής Ενέργειας)'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Μηχανολογίας (Μηχανική Παραγωγής)'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Μηχανολογίας-Μεταλλοτεχνίας'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Ξενοδοχειακών'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Ξενοδοχειακών (Γενικά)'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Ξενοδοχειακών (Μαγειρική)'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Ξενοδοχειακών (Τραπεζοκομία)'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Ξυλουργικής - Επιπλοποιίας'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Σχεδίασης - Κατασκευής Ενδυμάτων'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Σχεδίασης Επίπλων'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Υποδηματοποιίας'',''Τεχνική/Ξενοδοχειακή'',4),
			   (''Ψύξης - Κλιματισμού'',''Τεχνική/Ξενοδοχειακή'',4),
               (''Καθηγητής Αγοράς Υπηρεσιών'',''Τεχνική/Ξενοδοχειακή'',4),
               (''Κομμωτικής'',''Τεχνική/Ξενοδοχειακή'',4)
		   END"
        ' The SELECT-free body is spliced into the ALTER string, so any quote added to
        ' InnerSQLstring must also be doubled.
        Dim cnstring As String = "If Not EXISTS (Select * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255), @userPassword nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & "  " &
                                 "  " & "AS" &
                                 " SET NOCOUNT ON; " &
                                 "  " & InnerSQLstring & " ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Lists teachers still available for registration: those with a NULL or empty PMP, those whose
    ''' PMP has no tblUsers account, and the current user's own PMP so their entry stays selectable.
    ''' Results are ordered by FullName.
    ''' </summary>
    Private Sub CreateProcedure_UnregisteredUsers()
        Dim ProcedureName As String = "UnregisteredUsers"
        ' If any tblUsers.userPMP is NULL, the NOT IN test is never true, and only the other three
        ' conditions select teachers.
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @CurrentUserPMP nvarchar(255) AS " &
                                 " SET NOCOUNT ON; " &
                                 " SELECT * FROM Teachers WHERE (PMP IS Null) OR (PMP='''') OR (PMP=@CurrentUserPMP) " &
                                 " OR (PMP NOT IN (SELECT userPMP FROM tblUsers)) ORDER BY FullName; ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Returns all Teachers rows with exactly this PMP. More than one row is possible if the same
    ''' PMP is stored twice.
    ''' </summary>
    Private Sub CreateProcedure_SelectTeacherByPMP()
        Dim ProcedureName As String = "SelectTeacherByPMP"
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @PMP nvarchar(255) AS " &
                                 " SET NOCOUNT ON; " &
                                 " SELECT * FROM Teachers WHERE PMP=@PMP; ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Returns the TimeTable rows for one teacher. The match is on the full-name text stored in
    ''' TimeTable, not on PMP.
    ''' </summary>
    Private Sub CreateProcedure_SelectTeacherTimeTable()
        Dim ProcedureName As String = "SelectTeacherTimeTable"
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @TeacherName nvarchar(255) AS " &
                                 " SET NOCOUNT ON; " &
                                 " SELECT * FROM TimeTable WHERE TeacherName = @TeacherName; ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    Private Sub CreateProcedure_DeletePMP()
        Dim ProcedureName As String = "DeletePMP"
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @PMP nvarchar(255) AS " &
                                 " SET NOCOUNT ON; " &
                                 " UPDATE Teachers SET PMP = '''' WHERE PMP= @PMP; ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    Private Sub CreateProcedure_UpdatePMP()
        Dim ProcedureName As String = "UpdatePMP"
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @PMP nvarchar(255), @TeacherID nvarchar(255) AS " &
                                 " SET NOCOUNT ON; " &
                                 " UPDATE Teachers SET PMP = @PMP WHERE TeacherID= @TeacherID; ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Returns the PMP of one teacher. The result is empty for an unknown ID, and it is an empty
    ''' string after DeletePMP has cleared it.
    ''' </summary>
    Private Sub CreateProcedure_SelectPMPByID()
        Dim ProcedureName As String = "SelectPMPByID"
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @TeacherID nvarchar(255) AS " &
                                 " SET NOCOUNT ON; " &
                                 " SELECT PMP FROM Teachers WHERE TeacherID= @TeacherID; ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Inserts a new tblUsers row from the supplied fields. xGUID is always set to an empty string,
    ''' which the xGUID gates in the PC-problem and activity procedures never accept. No approval
    ''' value is written, so userApproved keeps whatever the table supplies.
    ''' </summary>
    Private Sub CreateProcedure_RegUser()
        Dim ProcedureName As String = "RegUser"
        ' INSERT ... SELECT of parameters inserts exactly one row. Duplicate user names are
        ' prevented only if tblUsers has a constraint for them.
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " @UserName nvarchar(255) AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " @UserName nvarchar(255), @userFirstName nvarchar(255), @userLastName nvarchar(255), @userPMP nvarchar(255), @userSpecialty nvarchar(255), @userPassword nvarchar(255), @userPrivilages nvarchar(255), @Ver int, @TeMobile varchar(25), @userEmail nvarchar(255), @YPPANemail nvarchar(255) AS " &
                                 " SET NOCOUNT ON; " &
                                 " INSERT INTO tblUsers ( UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, userPrivilages, xGUID, Ver, TeMobile, userEmail, YPPANemail) SELECT @UserName, " &
                                 " @userFirstName, @userLastName, @userPMP, @userSpecialty, @userPassword, @userPrivilages, '''', @Ver, @TeMobile, @userEmail, @YPPANemail; ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & ";"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
    ''' <summary>
    ''' Returns every StudentUserName from tblStudentUsers in ascending order. The procedure takes
    ''' no parameters and has no xGUID gate.
    ''' </summary>
    Private Sub CreateProcedure_SelectAllStudentUsers()
        Dim ProcedureName As String = "SelectAllStudentUsers"
        Dim cnstring As String = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & ProcedureName & "]') AND TYPE IN (N'P')) BEGIN exec('CREATE PROCEDURE " & ProcedureName & " AS BEGIN SET NOCOUNT ON; END') END " &
                                 " exec(' ALTER PROCEDURE " & ProcedureName & " " &
                                 " AS " &
                                 " SET NOCOUNT ON; " &
                                 " Select StudentUserName FROM tblStudentUsers ORDER BY StudentUserName ASC; ') GRANT EXECUTE ON " & ProcedureName & " TO " & dbUserName & "; "
        RunSqlAccessR(cnstring, -10, 0)
        cnstring = "GRANT EXECUTE ON " & ProcedureName & " TO [DatabaseLogin]"
        RunSqlAccessR(cnstring, -10, 0)
    End Sub
End Module
