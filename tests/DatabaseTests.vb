Imports Xunit

Public Class DatabaseTests
    ''' <summary>AlterDatabase.UpdateSchema and CreateStoredProcedures prepare a new catalog as start-up does.</summary>
    <Fact>
    Public Sub PreparesNewCatalog()
        TestHost.Prepare()
        Assert.Equal(1, TestHost.Sql("SELECT COUNT(*) AS n FROM Settings").Rows(0)("n"))
        Assert.NotEqual(0, TestHost.Sql("SELECT COUNT(*) AS n FROM sys.objects WHERE type = 'P'").Rows(0)("n"))
        Assert.NotEqual(0, TestHost.Sql("SELECT COUNT(*) AS n FROM tblStudentUsers_MenuItems").Rows(0)("n"))
    End Sub

    ''' <summary>A catalog whose procedures are of an older version gets them replaced by the current ones.</summary>
    <Fact>
    Public Sub OlderProceduresAreUpdated()
        Using TestHost.OwnCatalog()
            TestHost.Sql("ALTER PROCEDURE SelectSchoolNameAndYearSettings AS SET NOCOUNT ON; SELECT SchoolName FROM Settings;")
            TestHost.Sql("UPDATE Settings SET ProcedureVersion = 8")
            Assert.True(Melvirel.CreateStoredProcedures.CreateStoredProcedure())
            Assert.True(TestHost.Sql("EXEC SelectSchoolNameAndYearSettings").Columns.Contains("SchoolYear"))
        End Using
    End Sub

    ''' <summary>The restricted DatabaseLogin account, as start-up makes it, runs the procedure that registering from the login screen runs (frmPersonalSettings' Load) without an error, and areStudentsInActivity_Date finds each student of a comma-separated list of AMs.</summary>
    <Fact>
    Public Sub DatabaseLoginRunsItsProcedures()
        TestHost.Prepare()
        TestHost.Sql("INSERT INTO tblUsers (UserName, xGUID) VALUES (N'dbuser', N'db-guid')")
        Dim activity = TestHost.Sql("INSERT INTO Activities (ActName, ActDate) VALUES (N'Εκδρομή', N'2026/03/10'); SELECT @@IDENTITY").Rows(0)(0)
        TestHost.Sql("INSERT INTO Activities_ActAM (ActivityID, ActAM) VALUES (@p0, 101), (@p0, 102), (@p0, 103)", activity)
        TestHost.Sql("IF NOT EXISTS (SELECT name FROM master.sys.server_principals WHERE name = 'DatabaseLogin') CREATE LOGIN DatabaseLogin WITH PASSWORD = 'DATABASE_LOGIN_PASSWORD_PLACEHOLDER', CHECK_POLICY = OFF")
        TestHost.Sql("IF NOT EXISTS (SELECT * FROM sys.database_principals WHERE name = N'DatabaseLogin') CREATE USER DatabaseLogin FROM LOGIN DatabaseLogin; " &
                     "EXEC sp_addrolemember 'db_denydatareader', 'DatabaseLogin'; EXEC sp_addrolemember 'db_denydatawriter', 'DatabaseLogin'")
        Dim failed As Boolean = False
        Dim found As DataTable = Nothing
        Try
            Melvirel.MyModule.UserID = "DatabaseLogin"
            Melvirel.MyModule.Password = "DATABASE_LOGIN_PASSWORD_PLACEHOLDER"
            Melvirel.MyModule.RunSqlAccessR_SuppressErrors("EXECUTE FilltblUserSpecialty", failed)
            found = TestHost.Sql("EXEC areStudentsInActivity_Date @p0, @p1, @p2", "db-guid", "101,103", "2026/03/10")
        Finally
            TestHost.Prepare()
        End Try
        Assert.False(failed)
        Assert.Equal({101, 103}, found.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ActAM"))).OrderBy(Function(am) am).ToArray())
    End Sub
End Class
