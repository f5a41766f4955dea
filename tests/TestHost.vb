Imports System.Data.SqlClient
Imports System.Reflection
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Puts the program behind its expiry check as frmMain's Load would: MyModule points at a fresh
''' catalog on the SQL Server stand-in, the program prepares it (AlterDatabase.caa and
''' CreateStoredProcedures) and the in-memory tables are filled as frmMain's workers fill them.
''' Message boxes the program shows are answered and recorded by Dialogs.
''' </summary>
Public Module TestHost
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)
    Private Prepared As Boolean
    Private WithEvents Watcher As Timer

    Public ReadOnly Property Server As String
        Get
            Return "127.0.0.1\SQLEXPRESS," & If(Environment.GetEnvironmentVariable("MELVIREL_SQL_PORT"), "14330")
        End Get
    End Property

    ''' <summary>Runs SQL on the test catalog with parameters @p0, @p1, … and returns the first result.</summary>
    Public Function Sql(text As String, ParamArray values() As Object) As DataTable
        Using cn As New SqlConnection($"Data Source={Server};Initial Catalog={Melvirel.MyModule.InitialCatalog};User ID={Melvirel.MyModule.UserID};Password={Melvirel.MyModule.Password}")
            cn.Open()
            Dim cmd As New SqlCommand(text, cn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            Dim dt As New DataTable
            Call New SqlDataAdapter(cmd).Fill(dt)
            Return dt
        End Using
    End Function

    ''' <summary>Creates the test catalog once per run and lets the program prepare it.</summary>
    Public Sub Prepare()
        Messages.Clear()
        Answers.Clear()
        If Watcher Is Nothing Then
            Watcher = New Timer With {.Interval = 50}
            Watcher.Start()
        End If
        If Prepared Then Return
        Dim catalog = "MelvirelTest" & DateTime.Now.ToString("HHmmssfff")
        Melvirel.MyModule.DataSource = Server
        Melvirel.MyModule.UserID = If(Environment.GetEnvironmentVariable("MELVIREL_SQL_LOGIN"), "sa")
        Melvirel.MyModule.Password = If(Environment.GetEnvironmentVariable("MELVIREL_SQL_PASSWORD"), "StandIn-Pass1")
        Melvirel.MyModule.InitialCatalog = "master"
        Sql("CREATE DATABASE [" & catalog & "]")
        Melvirel.MyModule.InitialCatalog = catalog
        Melvirel.AlterDatabase.caa()
        Melvirel.CreateStoredProcedures.DropStoredProcedure()
        Melvirel.CreateStoredProcedures.CreateStoredProcedure()
        Prepared = True
    End Sub

    ''' <summary>Answers each message box the program opens, with the next queued answer or OK.</summary>
    Private Sub Watcher_Tick(sender As Object, e As EventArgs) Handles Watcher.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                Dim field = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Messages.Add(f.Text & ": " & If(field IsNot Nothing, CStr(field.GetValue(f)), ""))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            End If
        Next
    End Sub
End Module
