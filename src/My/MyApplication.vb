' Logs every unhandled application exception to a tblErrorLog table on a remote SQL Server and
' then shows the exception message to the user. The handler first picks the server, creates the
' table if it does not exist, and gathers the school name, two timestamps and the exception
' details. It then writes everything as one INSERT. Any failure while logging is swallowed, so the
' message box at the end is still reached.
Namespace My
    Partial Friend Class MyApplication
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException

            Try
                '*****************************************************************
                '****************UsageStatistics DataBase*************************
                Dim LDS As String = DS_Public
                ' When the machine's public IP equals IP_Public, DS_Local is used as the server
                ' instead of DS_Public.
                If GetPublicIP() = IP_Public Then LDS = DS_Local
                Dim LIC As String = IC_Public_B
                Dim LUID As String = UID_Public
                Dim LPSW As String = PSW_Public
                Dim Usage_DB_Name As String = "N'UsageStatistics'"

                LIC = IC_Public_A
                ' Looks up a user table (type U) named tblErrorLog; zero rows means it is absent,
                ' so the CREATE below runs only once per database.
                Dim sqlCreateTable As String = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[tblErrorLog]') AND TYPE IN (N'U')"
                Dim dt1 As DataTable = RunSqlOnRemoteServer(sqlCreateTable, LDS, LIC, LUID, LPSW)
                If dt1.Rows.Count = 0 Then
                    sqlCreateTable = "CREATE TABLE tblErrorLog (tblErrorLogID int IDENTITY (1,1) NOT NULL PRIMARY KEY, HelpLink varchar(MAX), Message varchar(MAX), Source varchar(MAX), StackTrace varchar(MAX), TargetSiteName varchar(MAX), TargetSiteModuleName varchar(MAX), SchoolName varchar(255), sqlServerDateTime varchar(255), PCDateTime varchar(255), erTeacherName varchar(255))"
                    RunSqlOnRemoteServer(sqlCreateTable, LDS, LIC, LUID, LPSW)
                End If
                '*****************************************************************************

                Dim ΣχολείοΚωδικός As String = ""
                ' The school name comes from the first row of Settings_; it stays empty when
                ' Settings_ is Nothing or has no rows.
                If Not IsNothing(Settings_) Then
                    Dim schoolNames = From settings In Settings_ Select settings!SchoolName
                    If schoolNames.Count > 0 Then ΣχολείοΚωδικός = CStr(schoolNames.ElementAtOrDefault(0))
                End If

                ' Both the server clock and the local PC clock are recorded, so the two times can
                ' be compared.
                Dim sqlServerDateTime As DateTime = GetDateTimeFromSQLServer()
                Dim PCDateTime As DateTime = DateTime.Now

                Dim HelpLink As String = ""
                ' Single quotes are removed because each value is placed inside a quoted SQL
                ' literal. The school and teacher names below instead have each ' doubled to '',
                ' which is stored as a single '.
                If Not IsNothing(e.Exception) AndAlso Not IsDBNull(e.Exception.HelpLink) AndAlso Not IsNothing(e.Exception.HelpLink) Then HelpLink = Replace(e.Exception.HelpLink, "'", "")


                Dim Message As String = ""
                If Not IsNothing(e.Exception) AndAlso Not IsDBNull(e.Exception.Message) AndAlso Not IsNothing(e.Exception.Message) Then Message = Replace(e.Exception.Message, "'", "")

                Dim Source As String = ""
                If Not IsNothing(e.Exception) AndAlso Not IsDBNull(e.Exception.Source) AndAlso Not IsNothing(e.Exception.Source) Then Source = Replace(e.Exception.Source, "'", "")

                Dim StackTrace As String = ""
                If Not IsNothing(e.Exception) AndAlso Not IsDBNull(e.Exception.StackTrace) AndAlso Not IsNothing(e.Exception.StackTrace) Then StackTrace = Replace(e.Exception.StackTrace, "'", "")

                Dim TargetSiteName As String = ""
                If Not IsNothing(e.Exception) AndAlso Not IsDBNull(e.Exception.TargetSite.Name) AndAlso Not IsNothing(e.Exception.TargetSite.Name) Then TargetSiteName = Replace(e.Exception.TargetSite.Name, "'", "")

                Dim TargetSiteModuleName As String = ""
                If Not IsNothing(e.Exception) AndAlso Not IsDBNull(e.Exception.TargetSite.Module.Name) AndAlso Not IsNothing(e.Exception.TargetSite.Module.Name) Then TargetSiteModuleName = Replace(e.Exception.TargetSite.Module.Name, "'", "")

                ' The true argument asks for file and line information; GetFileLineNumber returns
                ' 0 when no debug symbols are available.
                Dim st As New System.Diagnostics.StackTrace(e.Exception, True)
                Dim errorLine As Integer = st.GetFrame(0).GetFileLineNumber()
                Dim strLineNumber As String = errorLine.ToString

                sqlCreateTable = "INSERT INTO tblErrorLog (HelpLink, Message, Source, StackTrace, TargetSiteName, TargetSiteModuleName, SchoolName, sqlServerDateTime, PCDateTime, erTeacherName) VALUES ('" + HelpLink + "', '" + Message + " At line number:" + strLineNumber + "', '" + Source + "', '" + StackTrace + "', '" + TargetSiteName + "', '" + TargetSiteModuleName + "', '" + Replace(ΣχολείοΚωδικός, "'", "''") + "', '" + CStr(sqlServerDateTime) + "', '" + CStr(PCDateTime) + "', '" + Replace(TeacherName, "'", "''") + "');"
                dt1 = RunSqlOnRemoteServer(sqlCreateTable, LDS, LIC, LUID, LPSW)

            Catch ex As Exception
            End Try

            ' This runs whether or not the log row was written, because the empty Catch above
            ' ignores all logging errors.
            MsgBox(e.Exception.Message, MsgBoxStyle.Critical, "Error")

        End Sub
    End Class
End Namespace
