' Part of the SQL Server stand-in: the TCP listener on 127.0.0.1 that gives each client connection its own thread.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Friend Class TdsServer
    Public ReadOnly Engine As SqlEngine
    ''' <summary>Engine calls are made one at a time across all connections; responses are sent
    ''' after the lock is released, so a client that reads slowly holds up no other.</summary>
    Public ReadOnly EngineLock As New Object()
    Public ReadOnly ServerName As String
    Public ReadOnly Trace As Boolean
    Private nextSpid As Integer = 50

    Public Sub New(engine As SqlEngine, trace As Boolean)
        Me.Engine = engine
        Me.Trace = trace
        Me.ServerName = Environment.MachineName
    End Sub

    Public Function NewSpid() As Integer
        Return Interlocked.Increment(nextSpid)
    End Function

    Public Sub Log(text As String)
        Console.WriteLine(Date.Now.ToString("HH:mm:ss.fff") & " " & text)
    End Sub

    ''' <summary>Listens until the process ends.</summary>
    Public Sub Listen(port As Integer)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim connection As New TdsConnection(Me, client)
            Dim thread As New Thread(AddressOf connection.Run) With {.IsBackground = True, .Name = "TDS " & port}
            thread.Start()
        Loop
    End Sub
End Class
