' Prepares this machine for Melvirel, run under Mono by scripts/setup.sh and scripts/start.sh; not
' part of the program.
'   Prepare registry  writes a Greek Windows' locale values, as frmMain.StartupSequence.vb reads them, into Mono's
'                     registry store.
'   Prepare settings  gives the program its settings in Melvirel.exe.config (its user settings'
'                     defaults; the connection values encrypted with the program's own
'                     MyModule.Encrypt and key, as it stores them; SpecialNeedsTemplateUrl a
'                     file URL of the shipped Templates\SpecialNeedsEvaluation.docx) and creates
'                     the catalog with its schema (src/Database/Schema.sql, batches split at GO as
'                     AlterDatabase.UpdateSchema splits them), since LookUpDatabase reads Settings before
'                     AlterDatabase.UpdateSchema runs.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq
Imports Microsoft.Win32

Module Prepare
    Sub Main(args As String())
        If args(0) = "registry" Then
            Dim codePage = Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Control\Nls\CodePage")
            codePage.SetValue("ACP", "1253")
            codePage.SetValue("OEMCP", "737")
            codePage.SetValue("MACCP", "10006")
            Dim language = Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Control\Nls\Language")
            language.SetValue("Default", "0408")
            language.SetValue("InstallLanguage", "0408")
        Else
            Settings()
        End If
    End Sub

    Private Function Env(name As String) As String
        Return Environment.GetEnvironmentVariable(name)
    End Function

    Private Sub Settings()
        Dim exe = Env("MELVIREL_EXE")
        Dim encrypt = Assembly.LoadFrom(exe).GetType("Melvirel.MyModule").GetMethod("Encrypt", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
        Dim Enc = Function(v As String) CStr(encrypt.Invoke(Nothing, New Object() {v, "ENCRYPTION_KEY_PLACEHOLDER"}))
        Dim server = "127.0.0.1\SQLEXPRESS," & Env("MELVIREL_SQL_PORT")
        Dim nowhere = "http://" & Env("MELVIREL_NOWHERE") & "/"
        Dim values As New Dictionary(Of String, String) From {
            {"DataSource", Enc(server)}, {"InitialCatalog", Enc(Env("MELVIREL_CATALOG"))},
            {"UserID", Enc(Env("MELVIREL_SQL_LOGIN"))}, {"Password", Enc(Env("MELVIREL_SQL_PASSWORD"))},
            {"DatabasePath", Enc("\\127.0.0.1\Melvirel\")}, {"ServerUserName", Enc("")}, {"ServerPassword", Enc("")},
            {"DS_Public", "127.0.0.1\SQLEXPRESS,1"}, {"DS_Local", "127.0.0.1\SQLEXPRESS,1"},
            {"UpdateUrl", nowhere}, {"UpdateMirrorUrl", nowhere & "files/"}, {"InternetCheckUrl", nowhere},
            {"PublicIPResolver", "127.0.0.1"}, {"PublicIPUrl", nowhere}, {"PublicIPUrl2", nowhere & "ip.php"},
            {"Melvirel_cy_com_websms_www_WebsmsService", If(Env("MELVIREL_WEBSMS_URL"), nowhere & "webservices/soap.php")},
            {"SmsCytaUrl", nowhere & "sendsms.aspx"}, {"SmsMicroSmsUrl", nowhere & "sendapixmlsms.asp"}, {"SmsEasySmsUrl", nowhere & "api"},
            {"SmsSendMeSmsUrl", nowhere & "sendapixmlsms.asp"}, {"SmsGtDigitalUrl", nowhere & "sendsms.aspx"},
            {"SpecialNeedsTemplateUrl", New Uri(Path.Combine(Path.GetDirectoryName(exe), "Templates", "SpecialNeedsEvaluation.docx")).AbsoluteUri}}
        Dim sys = ", System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089"
        Dim config = XDocument.Load(exe & ".config")
        config.Root.Elements().Where(Function(e) {"configSections", "userSettings", "applicationSettings", "dllmap"}.Contains(e.Name.LocalName)).Remove()
        ' Mono takes the defaults of user-scoped settings, too, from the applicationSettings section
        ' (it reads userSettings only from user.config).
        config.Root.AddFirst(New XElement("configSections",
            New XElement("sectionGroup", New XAttribute("name", "applicationSettings"), New XAttribute("type", "System.Configuration.ApplicationSettingsGroup" & sys),
                New XElement("section", New XAttribute("name", "Melvirel.My.MySettings"), New XAttribute("type", "System.Configuration.ClientSettingsSection" & sys),
                    New XAttribute("requirePermission", "false")))))
        config.Root.Add(New XElement("applicationSettings", New XElement("Melvirel.My.MySettings", values.Select(Function(kv) _
                New XElement("setting", New XAttribute("name", kv.Key), New XAttribute("serializeAs", "String"), New XElement("value", kv.Value))))),
            New XElement("dllmap", New XAttribute("dll", "user32.dll"), New XAttribute("target", Env("MELVIREL_USER32"))))
        config.Save(exe & ".config")

        Dim login = ";User ID=" & Env("MELVIREL_SQL_LOGIN") & ";Password=" & Env("MELVIREL_SQL_PASSWORD")
        Using cn As New SqlConnection("Data Source=" & server & ";Initial Catalog=master" & login)
            cn.Open()
            Dim exists As New SqlCommand("SELECT COUNT(*) FROM sys.databases WHERE name = @name", cn)
            exists.Parameters.AddWithValue("@name", Env("MELVIREL_CATALOG"))
            If CInt(exists.ExecuteScalar()) = 0 Then
                Call New SqlCommand("CREATE DATABASE [" & Env("MELVIREL_CATALOG").Replace("]", "]]") & "]", cn).ExecuteNonQuery()
            End If
        End Using
        Using cn As New SqlConnection("Data Source=" & server & ";Initial Catalog=" & Env("MELVIREL_CATALOG") & login)
            cn.Open()
            Dim batch = ""
            For Each line In File.ReadAllLines(Path.Combine(Path.GetDirectoryName(exe), "Database", "Schema.sql")).Concat({"GO"})
                If line.Trim().ToUpper() = "GO" Then
                    If batch.Trim() <> "" Then Call New SqlCommand(batch, cn).ExecuteNonQuery()
                    batch = ""
                Else
                    batch &= line & vbLf
                End If
            Next
        End Using
    End Sub
End Module
