' Part of the SQL Server stand-in: the command line; starts the T-SQL engine and the TDS listener on 127.0.0.1.
Imports System.IO
Imports System.Text

''' <summary>
''' Reads options pairwise: --port, --data, --login and --password each take the next argument, and
''' --trace takes none. A missing or bad value, or an unknown argument, prints the usage and returns
''' 2. It then makes the data folder absolute, creates it, hands SqlEngine to TdsServer and listens,
''' returning 1 when the socket fails.
''' </summary>
Module Program
    Private Const DefaultPort As Integer = 1433
    Private Const DefaultLogin As String = "sa"
    Private Const DefaultPassword As String = "Melvirel#2024"

    Private Sub Usage()
        Console.Error.WriteLine("Stand-in for Microsoft SQL Server: speaks TDS on 127.0.0.1 and runs T-SQL on SQLite.")
        Console.Error.WriteLine()
        Console.Error.WriteLine("usage: dotnet SqlServer.dll [--port N] [--data DIR] [--login NAME] [--password PW] [--trace]")
        Console.Error.WriteLine("  --port N       TCP port on 127.0.0.1 (default " & DefaultPort & ")")
        Console.Error.WriteLine("  --data DIR     folder of the catalogs, one SQLite file each (default ./data)")
        Console.Error.WriteLine("  --login NAME   the administrator login (default " & DefaultLogin & ")")
        Console.Error.WriteLine("  --password PW  its password (default " & DefaultPassword & ")")
        Console.Error.WriteLine("  --trace        print every login, batch and RPC call")
        Console.Error.WriteLine("Clients connect with e.g. Data Source=127.0.0.1\SQLEXPRESS," & DefaultPort &
                                ";User ID=" & DefaultLogin & ";Password=" & DefaultPassword & " (no encryption, no SQL Browser).")
    End Sub

    Function Main(args As String()) As Integer
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        Dim port = DefaultPort
        Dim dataFolder = "data"
        Dim login = DefaultLogin
        Dim password = DefaultPassword
        Dim trace = False
        Dim i = 0
        Do While i < args.Length
            Dim name = args(i).ToLowerInvariant()
            Dim value = If(i + 1 < args.Length, args(i + 1), Nothing)
            Select Case name
                Case "--port"
                    If value Is Nothing OrElse Not Integer.TryParse(value, port) OrElse port <= 0 OrElse port > 65535 Then
                        Usage()
                        Return 2
                    End If
                    i += 1
                Case "--data"
                    If value Is Nothing Then Usage() : Return 2
                    dataFolder = value
                    i += 1
                Case "--login"
                    If value Is Nothing Then Usage() : Return 2
                    login = value
                    i += 1
                Case "--password"
                    If value Is Nothing Then Usage() : Return 2
                    password = value
                    i += 1
                Case "--trace"
                    trace = True
                Case "-h", "--help", "/?"
                    Usage()
                    Return 0
                Case Else
                    Console.Error.WriteLine("unknown argument: " & args(i))
                    Usage()
                    Return 2
            End Select
            i += 1
        Loop

        dataFolder = Path.GetFullPath(dataFolder)
        Directory.CreateDirectory(dataFolder)
        Dim engine As New SqlEngine(dataFolder, login, password)
        Dim server As New TdsServer(engine, trace)
        Console.WriteLine("SQL Server stand-in: data in " & dataFolder & ", login " & login)
        Try
            server.Listen(port)
        Catch ex As Net.Sockets.SocketException
            Console.Error.WriteLine("cannot listen on 127.0.0.1:" & port & ": " & ex.Message)
            Return 1
        End Try
        Return 0
    End Function
End Module
