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

    ''' <summary>The restricted DatabaseLogin account, as start-up makes it, runs the procedure that registering from the login screen runs (frmPersonalSettings' Load) without an error.</summary>
    <Fact>
    Public Sub DatabaseLoginRunsItsProcedures()
        TestHost.Prepare()
        TestHost.Sql("IF NOT EXISTS (SELECT name FROM master.sys.server_principals WHERE name = 'DatabaseLogin') CREATE LOGIN DatabaseLogin WITH PASSWORD = 'DATABASE_LOGIN_PASSWORD_PLACEHOLDER', CHECK_POLICY = OFF")
        TestHost.Sql("IF NOT EXISTS (SELECT * FROM sys.database_principals WHERE name = N'DatabaseLogin') CREATE USER DatabaseLogin FROM LOGIN DatabaseLogin; " &
                     "EXEC sp_addrolemember 'db_denydatareader', 'DatabaseLogin'; EXEC sp_addrolemember 'db_denydatawriter', 'DatabaseLogin'")
        Dim failed As Boolean = False
        Try
            Melvirel.MyModule.UserID = "DatabaseLogin"
            Melvirel.MyModule.Password = "DATABASE_LOGIN_PASSWORD_PLACEHOLDER"
            Melvirel.MyModule.RunSqlAccessR_SuppressErrors("EXECUTE FilltblUserSpecialty", failed)
        Finally
            TestHost.Prepare()
        End Try
        Assert.False(failed)
    End Sub
End Class
