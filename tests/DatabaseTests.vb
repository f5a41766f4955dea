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
End Class
