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
End Class
