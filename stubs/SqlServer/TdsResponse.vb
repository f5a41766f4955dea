' Part of the SQL Server stand-in: builds the token stream of one TDS response (result sets, DONE tokens,
' errors, environment changes, return values).

Friend Class TdsResponse
    Public Const TokColMetadata As Byte = &H81
    Public Const TokError As Byte = &HAA
    Public Const TokInfo As Byte = &HAB
    Public Const TokReturnValue As Byte = &HAC
    Public Const TokRow As Byte = &HD1
    Public Const TokEnvChange As Byte = &HE3
    Public Const TokReturnStatus As Byte = &H79
    Public Const TokDone As Byte = &HFD
    Public Const TokDoneProc As Byte = &HFE
    Public Const TokDoneInProc As Byte = &HFF

    Public Const DoneFinal As UShort = 0
    Public Const DoneMore As UShort = &H1
    Public Const DoneError As UShort = &H2
    Public Const DoneCount As UShort = &H10
    Public Const DoneAttn As UShort = &H20

    ''' <summary>DONE's CurCmd for a SELECT: SqlClient does not add its count to RecordsAffected.</summary>
    Public Const CmdSelect As UShort = &HC1
    Public Const CmdInsert As UShort = &HC3

    Public ReadOnly Writer As New TdsWriter()
    Private ReadOnly connection As TdsConnection
    Private hasPending As Boolean
    Private pendingToken As Byte
    Private pendingStatus As UShort
    Private pendingCmd As UShort
    Private pendingCount As Long

    Public Sub New(connection As TdsConnection)
        Me.connection = connection
    End Sub

    Public Function ToArray() As Byte()
        Return Writer.ToArray()
    End Function

    Private ReadOnly Property Session As SqlSession
        Get
            Return connection.ClientSession
        End Get
    End Property

    ' ---------------------------------------------------------------- statement outcomes

    ''' <summary>Writes one statement's outcome; its DONE token waits until it is known whether more follows.</summary>
    Public Sub Outcome(o As SqlOutcome, inProc As Boolean)
        FlushPending(True)
        SyncDatabase()
        Dim token = If(inProc, TokDoneInProc, TokDone)
        If o.Columns IsNot Nothing AndAlso o.Columns.Count > 0 Then
            Dim start = Writer.Length
            Try
                WriteResultSet(o.Columns, o.Rows, False)
            Catch
                ' A result set that could not be written whole is not sent at all; the error follows.
                Writer.Truncate(start)
                Throw
            End Try
            SetPending(token, If(Session.NoCount, DoneFinal, DoneCount), CmdSelect, o.Rows.Count)
        Else
            Dim counted = o.RowCount >= 0 AndAlso Not Session.NoCount
            SetPending(token, If(counted, DoneCount, DoneFinal), CmdInsert, Math.Max(0, o.RowCount))
        End If
    End Sub

    Private Sub SetPending(token As Byte, status As UShort, cmd As UShort, count As Long)
        hasPending = True
        pendingToken = token
        pendingStatus = status
        pendingCmd = cmd
        pendingCount = count
    End Sub

    ''' <summary>Writes the waiting DONE token, if any.</summary>
    Public Sub FlushPending(more As Boolean)
        If Not hasPending Then Return
        hasPending = False
        Done(pendingToken, If(more, pendingStatus Or DoneMore, pendingStatus), pendingCmd, pendingCount)
    End Sub

    ''' <summary>Ends a batch that ran without error: the last statement's DONE closes it.</summary>
    Public Sub FinishBatch(token As Byte, finalStatus As UShort)
        SyncDatabase()
        If hasPending AndAlso pendingToken = token Then
            hasPending = False
            Done(pendingToken, pendingStatus Or finalStatus, pendingCmd, pendingCount)
        Else
            FlushPending(True)
            Done(token, finalStatus, 0, 0)
        End If
    End Sub

    ''' <summary>Ends a request that failed: ERROR token, then DONE with the error flag.</summary>
    Public Sub Fail(ex As Exception, token As Byte, finalStatus As UShort)
        FlushPending(True)
        SyncDatabase()
        Dim sqlError = TryCast(ex, SqlServerError)
        If sqlError Is Nothing Then
            connection.Owner.Log("engine failure: " & ex.ToString())
            sqlError = New SqlServerError(50000, ex.GetType().Name & ": " & ex.Message)
        ElseIf connection.Owner.Trace Then
            connection.Owner.Log("error " & sqlError.Number & ": " & sqlError.Message)
        End If
        ErrorToken(sqlError)
        Done(token, DoneError Or finalStatus, 0, 0)
    End Sub

    ' ---------------------------------------------------------------- tokens

    Public Sub Done(token As Byte, status As UShort, cmd As UShort, count As Long)
        Writer.WriteByte(token)
        Writer.WriteUInt16(status)
        Writer.WriteUInt16(cmd)
        If connection.IsTds72OrLater Then
            Writer.WriteInt64(count)
        Else
            Writer.WriteInt32(CInt(Math.Min(count, Integer.MaxValue)))
        End If
    End Sub

    Public Sub ErrorToken(e As SqlServerError)
        Message(TokError, e.Number, Math.Max(CByte(11), e.Severity), e.Message)
    End Sub

    Public Sub Info(number As Integer, text As String)
        Message(TokInfo, number, 0, text)
    End Sub

    Private Sub Message(token As Byte, number As Integer, severity As Byte, text As String)
        Dim t As New TdsWriter()
        t.WriteInt32(number)
        t.WriteByte(1) ' state
        t.WriteByte(severity)
        t.WriteUsVarChar(If(text, ""))
        t.WriteBVarChar(connection.Owner.ServerName)
        t.WriteBVarChar("")
        If connection.IsTds72OrLater Then t.WriteInt32(1) Else t.WriteUInt16(1)
        Dim bytes = t.ToArray()
        Writer.WriteByte(token)
        Writer.WriteUInt16(CUShort(bytes.Length))
        Writer.WriteBytes(bytes)
    End Sub

    ''' <summary>ENVCHANGE with two B_VARCHAR values (database, language, packet size).</summary>
    Public Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        Dim t As New TdsWriter()
        t.WriteByte(type)
        t.WriteBVarChar(newValue)
        t.WriteBVarChar(oldValue)
        Dim bytes = t.ToArray()
        Writer.WriteByte(TokEnvChange)
        Writer.WriteUInt16(CUShort(bytes.Length))
        Writer.WriteBytes(bytes)
    End Sub

    ''' <summary>Tells the client when a statement (USE) changed the session's database.</summary>
    Public Sub SyncDatabase()
        Dim known = connection.ClientDatabase
        If known Is Nothing OrElse Session.Database Is Nothing Then Return
        If Not String.Equals(known, Session.Database, StringComparison.Ordinal) Then
            EnvChange(1, Session.Database, known)
            connection.ClientDatabase = Session.Database
        End If
    End Sub

    Public Sub ReturnStatus(value As Integer)
        Writer.WriteByte(TokReturnStatus)
        Writer.WriteInt32(value)
    End Sub

    ''' <summary>RETURNVALUE for an output parameter, typed from what the engine left in it.</summary>
    Public Sub ReturnValue(ordinal As Integer, p As SqlParam, clientType As TdsTypeInfo)
        Dim format = TdsColumnFormat.Choose(If(p.SqlType, clientType?.SqlTypeName()), {p.Value}, False)
        LimitToVersion(format)
        Writer.WriteByte(TokReturnValue)
        Writer.WriteUInt16(CUShort(ordinal))
        Writer.WriteBVarChar(p.Name)
        Writer.WriteByte(1) ' output parameter
        WriteUserType()
        Writer.WriteUInt16(1) ' nullable
        format.WriteTypeInfo(Writer)
        format.WriteValue(Writer, p.Value)
    End Sub

    Private Sub WriteUserType()
        If connection.IsTds72OrLater Then Writer.WriteUInt32(0) Else Writer.WriteUInt16(0)
    End Sub

    Private Sub LimitToVersion(f As TdsColumnFormat)
        If connection.IsTds72OrLater Then Return
        If f.Kind = TdsKind.NVarCharMax Then f.Kind = TdsKind.NVarChar
        If f.Kind = TdsKind.VarBinaryMax Then f.Kind = TdsKind.VarBinary
    End Sub

    ''' <summary>COLMETADATA and ROW tokens of one result set. forceMax types strings and binaries as (max)
    ''' (used for the table layout a bulk copy asks for).</summary>
    Public Function WriteResultSet(columns As List(Of SqlColumn), rows As List(Of Object()), forceMax As Boolean,
                                   Optional identity As HashSet(Of String) = Nothing) As TdsColumnFormat()
        Dim formats(columns.Count - 1) As TdsColumnFormat
        For i = 0 To columns.Count - 1
            Dim index = i
            formats(i) = TdsColumnFormat.Choose(columns(i).SqlType,
                rows.Select(Function(r) If(r IsNot Nothing AndAlso index < r.Length, r(index), Nothing)), forceMax)
            LimitToVersion(formats(i))
        Next
        Writer.WriteByte(TokColMetadata)
        Writer.WriteUInt16(CUShort(columns.Count))
        For i = 0 To columns.Count - 1
            WriteUserType()
            ' nullable, updatability unknown; IDENTITY columns flagged (SqlBulkCopy leaves them out unless KeepIdentity)
            Dim isIdentity = identity IsNot Nothing AndAlso columns(i).Name IsNot Nothing AndAlso identity.Contains(columns(i).Name)
            Writer.WriteUInt16(If(isIdentity, CUShort(&H18), CUShort(&H9)))
            formats(i).WriteTypeInfo(Writer)
            Writer.WriteBVarChar(columns(i).Name)
        Next
        For Each row In rows
            Writer.WriteByte(TokRow)
            For i = 0 To columns.Count - 1
                formats(i).WriteValue(Writer, If(row IsNot Nothing AndAlso i < row.Length, row(i), Nothing))
            Next
        Next
        Return formats
    End Function
End Class
