' Part of the SQL Server stand-in: one client connection speaking TDS 7.1-7.4 (PRELOGIN, LOGIN7, SQL batches,
' RPC, attention, transaction manager requests and bulk loads), handing the SQL to the engine.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions

Friend Class TdsConnection
    ' Message (packet) types.
    Private Const MsgSqlBatch As Byte = 1
    Private Const MsgRpc As Byte = 3
    Private Const MsgTabular As Byte = 4
    Private Const MsgAttention As Byte = 6
    Private Const MsgBulkLoad As Byte = 7
    Private Const MsgTransaction As Byte = 14
    Private Const MsgLogin7 As Byte = 16
    Private Const MsgPrelogin As Byte = 18

    ' Packet status bits.
    Private Const StatusEom As Byte = &H1
    Private Const StatusResetConnection As Byte = &H8
    Private Const StatusResetConnectionSkipTran As Byte = &H10

    Private Const Tds72 As UInteger = &H72000000UI
    Private Const Tds74 As UInteger = &H74000004UI

    Private ReadOnly server As TdsServer
    Private ReadOnly client As TcpClient
    Private ReadOnly net As NetworkStream
    Private ReadOnly session As New SqlSession()
    Private ReadOnly spid As Integer
    Private packetSize As Integer = 4096
    Private tdsVersion As UInteger = Tds74
    Private loggedIn As Boolean
    Private loginDatabase As String
    Private transactionId As Long
    Private nextTransactionId As Long
    Private bulkTarget As TdsBulkTarget
    Private ReadOnly prepared As New Dictionary(Of Integer, String())
    Private nextHandle As Integer
    ''' <summary>The database the client was last told of (ENVCHANGE type 1).</summary>
    Friend ClientDatabase As String

    Public Sub New(server As TdsServer, client As TcpClient)
        Me.server = server
        Me.client = client
        Me.net = client.GetStream()
        Me.spid = server.NewSpid()
    End Sub

    Public ReadOnly Property Owner As TdsServer
        Get
            Return server
        End Get
    End Property

    Public ReadOnly Property ClientSession As SqlSession
        Get
            Return session
        End Get
    End Property

    Public ReadOnly Property InTransaction As Boolean
        Get
            Return transactionId <> 0
        End Get
    End Property

    Public Sub Run()
        Try
            Do
                Dim type As Byte, status As Byte
                Dim payload = ReadMessage(type, status)
                If payload Is Nothing Then Exit Do
                If Not Handle(type, status, payload) Then Exit Do
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        Catch ex As TdsProtocolException
            server.Log("spid " & spid & ": " & ex.Message)
        Catch ex As Exception
            server.Log("spid " & spid & ": " & ex.ToString())
        Finally
            ' A transaction left open by SqlTransaction ends with the connection, rolled back.
            If transactionId <> 0 Then RunQuietly("ROLLBACK TRANSACTION")
            client.Close()
        End Try
    End Sub

    ' ---------------------------------------------------------------- packets

    Private Function ReadExact(buffer As Byte(), count As Integer) As Boolean
        Dim got = 0
        Do While got < count
            Dim n = net.Read(buffer, got, count - got)
            If n <= 0 Then Return False
            got += n
        Loop
        Return True
    End Function

    ''' <summary>Reads one message (all its packets); Nothing when the client has closed the connection.</summary>
    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream()
        Dim header(7) As Byte
        Dim first = True
        Do
            If Not ReadExact(header, 8) Then
                If first Then Return Nothing
                Throw New TdsProtocolException("The client closed the connection in the middle of a message.")
            End If
            Dim length = (CInt(header(2)) << 8) Or header(3)
            If length < 8 Then Throw New TdsProtocolException("Bad TDS packet length " & length & ".")
            Dim body(length - 9) As Byte
            If Not ReadExact(body, length - 8) Then Throw New TdsProtocolException("The client closed the connection in the middle of a packet.")
            If first Then
                type = header(0)
                status = header(1)
                first = False
            End If
            ms.Write(body, 0, body.Length)
            If (header(1) And StatusEom) <> 0 Then Exit Do
        Loop
        Return ms.ToArray()
    End Function

    ''' <summary>Sends a message split into packets of the negotiated size.</summary>
    Private Sub SendMessage(type As Byte, payload As Byte())
        Dim maxBody = packetSize - 8
        Dim offset = 0
        Dim packetId = 1
        Using ms As New MemoryStream()
            Do
                Dim n = Math.Min(maxBody, payload.Length - offset)
                Dim last = offset + n >= payload.Length
                Dim total = n + 8
                ms.WriteByte(type)
                ms.WriteByte(If(last, StatusEom, CByte(0)))
                ms.WriteByte(CByte(total >> 8))
                ms.WriteByte(CByte(total And &HFF))
                ms.WriteByte(CByte((spid >> 8) And &HFF))
                ms.WriteByte(CByte(spid And &HFF))
                ms.WriteByte(CByte(packetId And &HFF))
                ms.WriteByte(0)
                ms.Write(payload, offset, n)
                offset += n
                packetId += 1
                If ms.Length >= 65536 OrElse last Then
                    net.Write(ms.GetBuffer(), 0, CInt(ms.Length))
                    ms.SetLength(0)
                End If
                If last Then Exit Do
            Loop
        End Using
        net.Flush()
    End Sub

    ' ---------------------------------------------------------------- dispatch

    Private Function Handle(type As Byte, status As Byte, payload As Byte()) As Boolean
        If Not loggedIn Then
            Select Case type
                Case MsgPrelogin
                    SendMessage(MsgTabular, PreloginResponse(payload))
                    Return True
                Case MsgLogin7
                    Return HandleLogin(payload)
                Case Else
                    ' An SSPI or federated authentication message, which SQL Server accepts while
                    ' a login is in progress, ends the connection here.
                    Throw New TdsProtocolException("Message type " & type & " before login.")
            End Select
        End If

        Dim w As New TdsResponse(Me)
        If (status And (StatusResetConnection Or StatusResetConnectionSkipTran)) <> 0 Then
            ResetSession(w, (status And StatusResetConnection) <> 0)
        End If
        Select Case type
            Case MsgSqlBatch
                HandleBatch(payload, w)
            Case MsgRpc
                HandleRpc(payload, w)
            ' An attention only gets its DONE with the attention bit set; each message is handled
            ' to the end before the next is read, so nothing is left running to cancel, unlike SQL
            ' Server, which stops the request in progress.
            Case MsgAttention
                w.Done(TdsResponse.TokDone, TdsResponse.DoneAttn, 0, 0)
            Case MsgTransaction
                HandleTransaction(payload, w)
            Case MsgBulkLoad
                HandleBulkLoad(payload, w)
            Case Else
                Throw New TdsProtocolException("Unsupported message type " & type & ".")
        End Select
        SendMessage(MsgTabular, w.ToArray())
        Return True
    End Function

    ''' <summary>A pooled connection handed to a new user: back to the login's state.</summary>
    Private Sub ResetSession(w As TdsResponse, endTransaction As Boolean)
        ' Only NOCOUNT, the last identity, the open transaction, the pending bulk target, the
        ' prepared handles and the database are reset; SQL Server's reset also restores the other
        ' SET options and drops temporary tables.
        session.NoCount = False
        session.LastIdentity = DBNull.Value
        If endTransaction AndAlso transactionId <> 0 Then
            RunQuietly("ROLLBACK TRANSACTION")
            transactionId = 0
        End If
        bulkTarget = Nothing
        prepared.Clear()
        If Not String.IsNullOrEmpty(loginDatabase) AndAlso Not String.Equals(session.Database, loginDatabase, StringComparison.OrdinalIgnoreCase) Then
            Try
                SyncLock server.EngineLock
                    server.Engine.UseDatabase(session, loginDatabase)
                End SyncLock
            Catch ex As SqlServerError
                session.Database = loginDatabase
            End Try
        End If
        w.SyncDatabase()
        ' ENVCHANGE 18: reset connection acknowledged.
        w.Writer.WriteByte(TdsResponse.TokEnvChange)
        w.Writer.WriteUInt16(3)
        w.Writer.WriteByte(18)
        w.Writer.WriteByte(0)
        w.Writer.WriteByte(0)
    End Sub

    ' ---------------------------------------------------------------- PRELOGIN and LOGIN7

    Private Function PreloginResponse(request As Byte()) As Byte()
        ' The client's options are read only to be sure the message is a PRELOGIN; whatever it asks,
        ' encryption is not supported (no TLS), there is one instance, and no MARS.
        Dim r As New TdsReader(request)
        Do While Not r.AtEnd
            Dim token = r.ReadByte()
            If token = &HFF Then Exit Do
            r.ReadUInt16BE()
            r.ReadUInt16BE()
        Loop

        Dim options As New List(Of KeyValuePair(Of Byte, Byte()))
        options.Add(New KeyValuePair(Of Byte, Byte())(0, New Byte() {16, 0, &H3, &HE8, 0, 0})) ' VERSION 16.0.1000.0
        options.Add(New KeyValuePair(Of Byte, Byte())(1, New Byte() {2}))                     ' ENCRYPTION: ENCRYPT_NOT_SUP
        options.Add(New KeyValuePair(Of Byte, Byte())(2, New Byte() {0}))                     ' INSTOPT: instance matches
        options.Add(New KeyValuePair(Of Byte, Byte())(3, New Byte() {}))                     ' THREADID
        options.Add(New KeyValuePair(Of Byte, Byte())(4, New Byte() {0}))                     ' MARS off
        Dim w As New TdsWriter()
        Dim offset = options.Count * 5 + 1
        For Each o In options
            w.WriteByte(o.Key)
            w.WriteUInt16BE(CUShort(offset))
            w.WriteUInt16BE(CUShort(o.Value.Length))
            offset += o.Value.Length
        Next
        w.WriteByte(&HFF)
        For Each o In options
            w.WriteBytes(o.Value)
        Next
        Return w.ToArray()
    End Function

    Private Shared Function DecodePassword(bytes As Byte()) As String
        Dim plain(bytes.Length - 1) As Byte
        For i = 0 To bytes.Length - 1
            Dim b = bytes(i) Xor &HA5
            plain(i) = CByte(((b << 4) Or (b >> 4)) And &HFF)
        Next
        Return Encoding.Unicode.GetString(plain)
    End Function

    Private Function HandleLogin(payload As Byte()) As Boolean
        Dim r As New TdsReader(payload)
        r.ReadUInt32() ' length
        Dim clientVersion = r.ReadUInt32()
        Dim requestedPacketSize = r.ReadInt32()
        r.Skip(4 + 4 + 4) ' client program version, process id, connection id
        ' The option flags are read past unused, the integrated security flag among them, which
        ' SQL Server acts on and this stub never does.
        r.ReadByte()        ' option flags 1
        r.ReadByte()        ' option flags 2
        r.ReadByte()        ' type flags
        r.ReadByte()        ' option flags 3
        r.Skip(4 + 4)       ' time zone, LCID
        Dim fields(8) As KeyValuePair(Of Integer, Integer)
        For i = 0 To 8
            fields(i) = New KeyValuePair(Of Integer, Integer)(r.ReadUInt16(), r.ReadUInt16())
        Next
        Dim field = Function(index As Integer) As String
                        Dim f = fields(index)
                        If f.Value = 0 OrElse f.Key + f.Value * 2 > payload.Length Then Return ""
                        Return Encoding.Unicode.GetString(payload, f.Key, f.Value * 2)
                    End Function
        ' 0 host, 1 user, 2 password, 3 application, 4 server, 5 extension, 6 library, 7 language, 8 database
        Dim user = field(1)
        Dim password = ""
        If fields(2).Value > 0 AndAlso fields(2).Key + fields(2).Value * 2 <= payload.Length Then
            Dim raw(fields(2).Value * 2 - 1) As Byte
            Array.Copy(payload, fields(2).Key, raw, 0, raw.Length)
            password = DecodePassword(raw)
        End If
        ' Of the nine fields only the user, password and database are used; the requested
        ' language, application name, host and the rest are ignored.
        Dim database = field(8)

        Select Case clientVersion
            Case &H71000001UI, &H72090002UI, &H730A0003UI, &H730B0003UI, Tds74
                tdsVersion = clientVersion
            Case Else
                tdsVersion = If(clientVersion < Tds72, &H71000001UI, Tds74)
        End Select
        Dim newPacketSize = If(requestedPacketSize <= 0, 4096, Math.Max(512, Math.Min(32767, requestedPacketSize)))

        Dim w As New TdsResponse(Me)
        Dim ok As Boolean
        SyncLock server.EngineLock
            ok = server.Engine.CheckLogin(user, password)
        End SyncLock
        If Not ok Then
            If server.Trace Then server.Log("spid " & spid & ": login refused for " & user)
            w.ErrorToken(New SqlServerError(18456, "Login failed for user '" & user & "'.", 14))
            w.Done(TdsResponse.TokDone, TdsResponse.DoneError, 0, 0)
            SendMessage(MsgTabular, w.ToArray())
            Return False
        End If
        session.Login = user
        If Not String.IsNullOrEmpty(database) Then
            Try
                SyncLock server.EngineLock
                    server.Engine.UseDatabase(session, database)
                End SyncLock
            Catch ex As SqlServerError
                w.ErrorToken(ex)
                w.ErrorToken(New SqlServerError(18456, "Login failed for user '" & user & "'.", 14))
                w.Done(TdsResponse.TokDone, TdsResponse.DoneError, 0, 0)
                SendMessage(MsgTabular, w.ToArray())
                Return False
            End Try
        End If
        loginDatabase = session.Database
        ClientDatabase = session.Database
        If server.Trace Then server.Log("spid " & spid & ": login " & user & ", database " & session.Database)

        w.EnvChange(1, session.Database, "master")
        w.Info(5701, "Changed database context to '" & session.Database & "'.")
        ' ENVCHANGE 7: collation (new value 5 bytes, no old value).
        w.Writer.WriteByte(TdsResponse.TokEnvChange)
        w.Writer.WriteUInt16(CUShort(1 + 1 + 5 + 1))
        w.Writer.WriteByte(7)
        w.Writer.WriteByte(5)
        w.Writer.WriteBytes(TdsType.DefaultCollation)
        w.Writer.WriteByte(0)
        ' The language is always reported as us_english, whatever the client asked for in its
        ' login, while SQL Server switches to the requested language.
        w.EnvChange(2, "us_english", "")
        ' LOGINACK
        Dim ack As New TdsWriter()
        ack.WriteByte(1) ' SQL_TSQL
        ack.WriteByte(CByte(tdsVersion >> 24))
        ack.WriteByte(CByte((tdsVersion >> 16) And &HFF))
        ack.WriteByte(CByte((tdsVersion >> 8) And &HFF))
        ack.WriteByte(CByte(tdsVersion And &HFF))
        ' The product name and version 16.0.1000 are fixed, as in the PRELOGIN answer, rather than
        ' a real server build.
        ack.WriteBVarChar("Microsoft SQL Server")
        ack.WriteBytes(New Byte() {16, 0, &H3, &HE8})
        Dim ackBytes = ack.ToArray()
        w.Writer.WriteByte(&HAD)
        w.Writer.WriteUInt16(CUShort(ackBytes.Length))
        w.Writer.WriteBytes(ackBytes)
        ' FEATUREEXTACK with no feature (only its terminator) for a TDS 7.4 client that asked for extensions.
        If tdsVersion >= Tds74 AndAlso (payload(27) And &H10) <> 0 Then
            w.Writer.WriteByte(&HAE)
            w.Writer.WriteByte(&HFF)
        End If
        w.EnvChange(4, newPacketSize.ToString(CultureInfo.InvariantCulture), packetSize.ToString(CultureInfo.InvariantCulture))
        w.Done(TdsResponse.TokDone, TdsResponse.DoneFinal, 0, 0)
        SendMessage(MsgTabular, w.ToArray())
        packetSize = newPacketSize
        loggedIn = True
        Return True
    End Function

    Public ReadOnly Property IsTds72OrLater As Boolean
        Get
            Return tdsVersion >= Tds72
        End Get
    End Property

    ' ---------------------------------------------------------------- SQL batch

    Private Sub HandleBatch(payload As Byte(), w As TdsResponse)
        Dim r As New TdsReader(payload)
        If IsTds72OrLater Then r.SkipAllHeaders()
        Dim sql = r.ReadRestAsUnicode()
        If server.Trace Then server.Log("spid " & spid & " batch: " & sql)

        Dim bulk = TdsBulk.HandleBatch(Me, sql, w, bulkTarget)
        If bulk Then Return

        Try
            SyncLock server.EngineLock
                server.Engine.ExecuteBatch(session, sql, New List(Of SqlParam), Sub(o) w.Outcome(o, False))
            End SyncLock
            w.FinishBatch(TdsResponse.TokDone, TdsResponse.DoneFinal)
        Catch ex As Exception
            w.Fail(ex, TdsResponse.TokDone, TdsResponse.DoneFinal)
        End Try
    End Sub

    ' ---------------------------------------------------------------- RPC

    Private Class RpcParam
        Public Param As SqlParam
        Public Type As TdsTypeInfo
        Public IsDefault As Boolean
        Public Ordinal As Integer
    End Class

    Private Sub HandleRpc(payload As Byte(), w As TdsResponse)
        Dim r As New TdsReader(payload)
        If IsTds72OrLater Then r.SkipAllHeaders()
        Do While Not r.AtEnd
            Dim name As String = Nothing
            Dim procId = 0
            Dim params As New List(Of RpcParam)
            Dim more = False
            Try
                Dim nameLength = r.ReadUInt16()
                If nameLength = &HFFFF Then
                    procId = r.ReadUInt16()
                Else
                    name = r.ReadUnicode(nameLength)
                End If
                r.ReadUInt16() ' option flags
                Do While Not r.AtEnd
                    Dim b = r.PeekByte()
                    If b = &H80 OrElse b = &HFE OrElse b = &HFF Then
                        r.ReadByte()
                        more = Not r.AtEnd
                        Exit Do
                    End If
                    Dim p As New RpcParam With {.Param = New SqlParam(), .Ordinal = params.Count}
                    p.Param.Name = r.ReadBVarChar()
                    Dim status = r.ReadByte()
                    p.Param.IsOutput = (status And &H1) <> 0
                    p.IsDefault = (status And &H2) <> 0
                    p.Type = TdsTypeInfo.Read(r)
                    p.Param.SqlType = p.Type.SqlTypeName()
                    p.Param.Value = p.Type.ReadValue(r, False)
                    params.Add(p)
                Loop
            Catch ex As SqlServerError
                w.Fail(ex, TdsResponse.TokDoneProc, TdsResponse.DoneFinal)
                Return
            End Try
            ExecuteRpc(name, procId, params, w, more)
            If Not more Then Exit Do
        Loop
    End Sub

    Private Shared ReadOnly ProcIdNames As New Dictionary(Of Integer, String) From {
        {1, "sp_cursor"}, {2, "sp_cursoropen"}, {3, "sp_cursorprepare"}, {4, "sp_cursorexecute"},
        {5, "sp_cursorprepexec"}, {6, "sp_cursorunprepare"}, {7, "sp_cursorfetch"}, {8, "sp_cursoroption"},
        {9, "sp_cursorclose"}, {10, "sp_executesql"}, {11, "sp_prepare"}, {12, "sp_execute"},
        {13, "sp_prepexec"}, {14, "sp_prepexecrpc"}, {15, "sp_unprepare"}}

    Private Shared Function BareName(name As String) As String
        Dim parts = name.Split("."c)
        Return parts(parts.Length - 1).Trim().Trim("["c, "]"c).ToLowerInvariant()
    End Function

    Private Sub ExecuteRpc(name As String, procId As Integer, params As List(Of RpcParam), w As TdsResponse, more As Boolean)
        If name Is Nothing Then
            If Not ProcIdNames.TryGetValue(procId, name) Then name = "#" & procId
        End If
        Dim finalStatus = If(more, TdsResponse.DoneMore, TdsResponse.DoneFinal)
        Dim bare = BareName(name)
        If server.Trace Then server.Log("spid " & spid & " rpc " & name & ": " & String.Join(", ", params.Select(Function(p) p.Param.Name & "=" & TdsValues.ToText(p.Param.Value))))
        ' The return status is always reported as 0, whereas SQL Server sends the value of the
        ' procedure's RETURN statement.
        Dim returnValue = 0
        Try
            Select Case bare
                Case "sp_executesql"
                    Dim stmt = If(params.Count > 0, TryCast(params(0).Param.Value, String), Nothing)
                    If stmt Is Nothing Then Throw New SqlServerError(214, "Procedure expects parameter '@statement' of type 'ntext/nchar/nvarchar'.")
                    Dim actual = params.Skip(2).ToList()
                    ApplyDeclarations(If(params.Count > 1, TryCast(params(1).Param.Value, String), Nothing), actual)
                    RunStatement(stmt, actual, Nothing, w)
                Case "sp_prepexec", "sp_prepare"
                    ' @handle int OUTPUT, @params nvarchar, @stmt nvarchar, [options int | parameter values]
                    If params.Count < 3 Then Throw New SqlServerError(201, "Procedure or function '" & bare & "' expects parameter '@stmt', which was not supplied.")
                    nextHandle += 1
                    Dim declarations = TryCast(params(1).Param.Value, String)
                    prepared(nextHandle) = {CStr(params(2).Param.Value), declarations}
                    params(0).Param.Value = nextHandle
                    If bare = "sp_prepexec" Then
                        Dim actual = params.Skip(3).ToList()
                        ApplyDeclarations(declarations, actual)
                        RunStatement(CStr(params(2).Param.Value), actual, Nothing, w)
                    End If
                Case "sp_execute"
                    Dim handle = If(params.Count > 0, Convert.ToInt32(params(0).Param.Value, CultureInfo.InvariantCulture), 0)
                    Dim stmt As String() = Nothing
                    If Not prepared.TryGetValue(handle, stmt) Then Throw New SqlServerError(8179, "Could not find prepared statement with handle " & handle & ".")
                    Dim actual = params.Skip(1).ToList()
                    ApplyDeclarations(stmt(1), actual)
                    RunStatement(stmt(0), actual, Nothing, w)
                Case "sp_unprepare"
                    If params.Count > 0 Then prepared.Remove(Convert.ToInt32(params(0).Param.Value, CultureInfo.InvariantCulture))
                Case Else
                    ' Server cursors are not supported: every sp_cursor procedure, whether called
                    ' by name or by id, fails with error 2812, where SQL Server runs it.
                    If name.StartsWith("#", StringComparison.Ordinal) OrElse bare.StartsWith("sp_cursor", StringComparison.Ordinal) Then
                        Throw New SqlServerError(2812, "Could not find stored procedure '" & name & "'.")
                    End If
                    RunStatement(Nothing, params, name, w)
            End Select
        Catch ex As Exception
            w.Fail(ex, TdsResponse.TokDoneProc, finalStatus)
            Return
        End Try

        w.FlushPending(True)
        w.SyncDatabase()
        w.ReturnStatus(returnValue)
        For Each p In params
            If p.Param.IsOutput Then w.ReturnValue(p.Ordinal, p.Param, p.Type)
        Next
        w.Done(TdsResponse.TokDoneProc, finalStatus, 0, 0)
    End Sub

    ''' <summary>Gives each parameter the type that sp_executesql's declaration list names for it
    ''' ("@p1 nvarchar(5),@p2 int output"), as SQL Server types the variables from that list.</summary>
    Private Shared Sub ApplyDeclarations(declarations As String, params As List(Of RpcParam))
        If String.IsNullOrWhiteSpace(declarations) Then Return
        Dim types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim depth = 0
        Dim start = 0
        For i = 0 To declarations.Length
            If i = declarations.Length OrElse (declarations(i) = ","c AndAlso depth = 0) Then
                Dim item = declarations.Substring(start, i - start).Trim()
                start = i + 1
                Dim m = Regex.Match(item, "^(@\S+)\s+(?:as\s+)?(.+?)(?:\s+(?:output|out|readonly))?(?:\s*=.*)?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If m.Success Then types(m.Groups(1).Value) = m.Groups(2).Value.Trim()
            ElseIf declarations(i) = "("c Then
                depth += 1
            ElseIf declarations(i) = ")"c Then
                depth -= 1
            End If
        Next
        For Each p In params
            Dim declared As String = Nothing
            If p.Param.Name IsNot Nothing AndAlso types.TryGetValue(p.Param.Name, declared) Then p.Param.SqlType = declared
        Next
    End Sub

    ''' <summary>Runs a parameterised statement (procedure Nothing) or a stored procedure.</summary>
    Private Sub RunStatement(sql As String, params As List(Of RpcParam), procedure As String, w As TdsResponse)
        Dim list As New List(Of SqlParam)
        For Each p In params
            If p.IsDefault Then
                If procedure Is Nothing Then
                    Throw New SqlServerError(8178, "The parameterized query expects the parameter '" & p.Param.Name & "', which was not supplied.")
                End If
                Continue For
            End If
            list.Add(p.Param)
        Next
        SyncLock server.EngineLock
            If procedure Is Nothing Then
                server.Engine.ExecuteBatch(session, sql, list, Sub(o) w.Outcome(o, True))
            Else
                server.Engine.ExecuteProcedure(session, procedure, list, Sub(o) w.Outcome(o, True))
            End If
        End SyncLock
    End Sub

    ' ---------------------------------------------------------------- transaction manager

    Private Sub HandleTransaction(payload As Byte(), w As TdsResponse)
        Dim r As New TdsReader(payload)
        If IsTds72OrLater Then r.SkipAllHeaders()
        Dim request = r.ReadUInt16()
        Select Case request
            Case 5 ' TM_BEGIN_XACT
                ' The isolation level and name carried by the begin request are not read, so the
                ' transaction keeps the session's isolation level, unlike SQL Server, which
                ' applies the requested one.
                BeginTransaction(w)
            Case 7, 8 ' TM_COMMIT_XACT, TM_ROLLBACK_XACT
                ' The name is discarded, so a rollback naming a savepoint still rolls back the
                ' whole transaction, while SQL Server rolls back only to that savepoint.
                r.ReadBVarChar() ' transaction name
                Dim flags As Byte = 0
                If Not r.AtEnd Then flags = r.ReadByte()
                Dim commit = (request = 7)
                RunQuietly(If(commit, "COMMIT TRANSACTION", "ROLLBACK TRANSACTION"))
                Dim old = transactionId
                transactionId = 0
                w.Writer.WriteByte(TdsResponse.TokEnvChange)
                w.Writer.WriteUInt16(CUShort(1 + 1 + 1 + 8))
                w.Writer.WriteByte(If(commit, CByte(9), CByte(10)))
                w.Writer.WriteByte(0)
                w.Writer.WriteByte(8)
                w.Writer.WriteInt64(old)
                If (flags And 1) <> 0 Then BeginTransaction(w)
            Case Else ' save point, DTC requests: acknowledged, nothing to do
        End Select
        w.Done(TdsResponse.TokDone, TdsResponse.DoneFinal, 0, 0)
    End Sub

    Private Sub BeginTransaction(w As TdsResponse)
        RunQuietly("BEGIN TRANSACTION")
        nextTransactionId += 1
        transactionId = (CLng(spid) << 32) Or nextTransactionId
        w.Writer.WriteByte(TdsResponse.TokEnvChange)
        w.Writer.WriteUInt16(CUShort(1 + 1 + 8 + 1))
        w.Writer.WriteByte(8)
        w.Writer.WriteByte(8)
        w.Writer.WriteInt64(transactionId)
        w.Writer.WriteByte(0)
    End Sub

    ''' <summary>Hands a transaction statement to the engine; an engine that does not know it is not an error
    ''' for the client, whose SqlTransaction only needs the acknowledgement.</summary>
    Private Sub RunQuietly(sql As String)
        Try
            SyncLock server.EngineLock
                server.Engine.ExecuteBatch(session, sql, New List(Of SqlParam), Sub(o)
                                                                                  End Sub)
            End SyncLock
        Catch ex As Exception
            If server.Trace Then server.Log("spid " & spid & ": " & sql & ": " & ex.Message)
        End Try
    End Sub

    ' ---------------------------------------------------------------- bulk load

    Private Sub HandleBulkLoad(payload As Byte(), w As TdsResponse)
        Dim target = bulkTarget
        bulkTarget = Nothing
        TdsBulk.Load(Me, payload, target, w)
    End Sub
End Class
