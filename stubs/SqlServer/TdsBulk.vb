' Part of the SQL Server stand-in: SqlBulkCopy's conversation (the table layout query, "insert bulk" and the
' BULK_LOAD message), with the rows handed to the engine as parameterised INSERTs.
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>The table named by the last "insert bulk" statement, waiting for its rows.</summary>
Friend Class TdsBulkTarget
    Public Table As String
    Public KeepNulls As Boolean
End Class

Friend NotInheritable Class TdsBulk
    Private Const NamePart As String = "(?:\[(?:[^\]]|\]\])*\]|""[^""]*""|[^\s(\[""\.;]+)"
    Private Const TableName As String = "(?<t>" & NamePart & "(?:\s*\.\s*" & NamePart & "?)*)"

    ' select @@trancount; SET FMTONLY ON select * from T SET FMTONLY OFF exec db..sp_tablecollations_100 N'schema.T'
    Private Shared ReadOnly LayoutQuery As New Regex(
        "^\s*select\s+@@trancount\s*;\s*SET\s+FMTONLY\s+ON\s+select\s+\*\s+from\s+" & TableName &
        "\s+SET\s+FMTONLY\s+OFF\s+exec\s+\S*sp_tablecollations_(?:90|100)\s+N'.*'\s*$",
        RegexOptions.IgnoreCase Or RegexOptions.Singleline)

    ' insert bulk T ([c] Int, ...) with (KEEP_NULLS, ...)
    Private Shared ReadOnly InsertBulk As New Regex(
        "^\s*insert\s+bulk\s+" & TableName & "\s*\((?<cols>.*)\)\s*(?:with\s*\((?<opts>[^)]*)\))?\s*$",
        RegexOptions.IgnoreCase Or RegexOptions.Singleline)

    ''' <summary>Answers the two batches of a bulk copy; False for any other batch.</summary>
    Public Shared Function HandleBatch(c As TdsConnection, sql As String, w As TdsResponse, ByRef target As TdsBulkTarget) As Boolean
        Dim m = LayoutQuery.Match(sql)
        If m.Success Then
            AnswerLayout(c, m.Groups("t").Value, w)
            Return True
        End If
        m = InsertBulk.Match(sql)
        If m.Success Then
            ' Of the insert bulk options only KEEP_NULLS is read; SQL Server also honours
            ' KEEP_IDENTITY, CHECK_CONSTRAINTS, FIRE_TRIGGERS and TABLOCK, which this stub
            ' ignores.
            target = New TdsBulkTarget With {
                .Table = m.Groups("t").Value,
                .KeepNulls = m.Groups("opts").Value.IndexOf("KEEP_NULLS", StringComparison.OrdinalIgnoreCase) >= 0}
            w.Done(TdsResponse.TokDone, TdsResponse.DoneFinal, 0, 0)
            Return True
        End If
        Return False
    End Function

    ''' <summary>Three result sets: @@trancount, the table's columns (no rows), and each column's collation.</summary>
    Private Shared Sub AnswerLayout(c As TdsConnection, table As String, w As TdsResponse)
        Dim session = c.ClientSession
        ' @@trancount here is only 1 or 0, and it counts only a transaction begun through a
        ' transaction manager request, whereas SQL Server reports the nesting depth and also
        ' counts BEGIN TRANSACTION run inside batches.
        Dim trancount As New List(Of Object()) From {New Object() {If(c.InTransaction, 1, 0)}}
        w.WriteResultSet(New List(Of SqlColumn) From {New SqlColumn("", "int")}, trancount, False)
        w.Done(TdsResponse.TokDone, TdsResponse.DoneMore Or TdsResponse.DoneCount, TdsResponse.CmdSelect, 1)

        Dim columns As List(Of SqlColumn) = Nothing
        Try
            SyncLock c.Owner.EngineLock
                c.Owner.Engine.ExecuteBatch(session, "SELECT TOP 0 * FROM " & table, New List(Of SqlParam),
                    Sub(o)
                        If o.Columns IsNot Nothing AndAlso columns Is Nothing Then columns = o.Columns
                    End Sub)
            End SyncLock
            If columns Is Nothing Then Throw New SqlServerError(208, "Invalid object name '" & table & "'.")
        Catch ex As Exception
            w.Fail(ex, TdsResponse.TokDone, TdsResponse.DoneFinal)
            Return
        End Try
        Dim formats = w.WriteResultSet(columns, New List(Of Object()), True, IdentityColumns(c, table))
        w.Done(TdsResponse.TokDone, TdsResponse.DoneMore Or TdsResponse.DoneCount, TdsResponse.CmdSelect, 0)

        Dim collationColumns As New List(Of SqlColumn) From {
            New SqlColumn("colid", "int"), New SqlColumn("name", "nvarchar"),
            New SqlColumn("tds_collation_100", "varbinary"), New SqlColumn("collation_name", "nvarchar")}
        Dim rows As New List(Of Object())
        For i = 0 To columns.Count - 1
            ' Columns sent as nvarchar all get the one default collation and every other column
            ' gets NULL, whereas SQL Server's sp_tablecollations reports each column's own
            ' collation.
            Dim isText = formats(i).Kind = TdsKind.NVarChar OrElse formats(i).Kind = TdsKind.NVarCharMax
            rows.Add(New Object() {i + 1, columns(i).Name,
                                   If(isText, CObj(TdsType.DefaultCollation), DBNull.Value),
                                   If(isText, CObj(TdsType.DefaultCollationName), DBNull.Value)})
        Next
        w.WriteResultSet(collationColumns, rows, False)
        w.Done(TdsResponse.TokDone, TdsResponse.DoneCount, TdsResponse.CmdSelect, rows.Count)
    End Sub

    ''' <summary>The table's IDENTITY columns (from sys.columns); none if the engine cannot tell.</summary>
    Private Shared Function IdentityColumns(c As TdsConnection, table As String) As HashSet(Of String)
        Dim result As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Try
            Dim params As New List(Of SqlParam) From {New SqlParam With {.Name = "@table", .Value = table, .SqlType = "nvarchar(776)"}}
            SyncLock c.Owner.EngineLock
                c.Owner.Engine.ExecuteBatch(c.ClientSession,
                    "SELECT name FROM sys.columns WHERE object_id = OBJECT_ID(@table) AND is_identity = 1", params,
                    Sub(o)
                        If o.Columns Is Nothing Then Return
                        For Each row In o.Rows
                            If row IsNot Nothing AndAlso row.Length > 0 AndAlso TypeOf row(0) Is String Then result.Add(CStr(row(0)))
                        Next
                    End Sub)
            End SyncLock
        Catch ex As Exception
            If c.Owner.Trace Then c.Owner.Log("identity columns of " & table & ": " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>A BULK_LOAD message: COLMETADATA, ROW tokens, DONE. Each row becomes an INSERT; identity
    ''' values that the client sends (SqlBulkCopyOptions.KeepIdentity) are kept through IDENTITY_INSERT.</summary>
    Public Shared Sub Load(c As TdsConnection, payload As Byte(), target As TdsBulkTarget, w As TdsResponse)
        Dim rowsDone As Long = 0
        Try
            If target Is Nothing Then
                Throw New SqlServerError(4804, "Bulk load data was sent without a preceding INSERT BULK statement.")
            End If
            Dim r As New TdsReader(payload)
            If r.ReadByte() <> TdsResponse.TokColMetadata Then Throw New SqlServerError(4804, "Bulk load data does not start with column metadata.")
            Dim count As Integer = r.ReadUInt16()
            Dim names As New List(Of String)
            Dim types As New List(Of TdsTypeInfo)
            If count <> &HFFFF Then
                For i = 0 To count - 1
                    If c.IsTds72OrLater Then r.ReadUInt32() Else r.ReadUInt16() ' user type
                    r.ReadUInt16() ' flags
                    Dim t = TdsTypeInfo.Read(r)
                    If t.TypeCode = TdsType.Text OrElse t.TypeCode = TdsType.NText OrElse t.TypeCode = TdsType.Image Then
                        Dim parts = r.ReadByte()
                        For p = 1 To parts
                            r.ReadUsVarChar()
                        Next
                    End If
                    types.Add(t)
                    names.Add(r.ReadBVarChar())
                Next
            End If

            Dim rows As New List(Of Object())
            Do While Not r.AtEnd
                Dim token = r.ReadByte()
                If token = TdsResponse.TokRow Then
                    Dim values(types.Count - 1) As Object
                    For i = 0 To types.Count - 1
                        values(i) = types(i).ReadValue(r, True)
                    Next
                    rows.Add(values)
                ElseIf token = TdsResponse.TokDone Then
                    Exit Do
                Else
                    Throw New SqlServerError(4804, "Unexpected token 0x" & token.ToString("X2") & " in bulk load data.")
                End If
            Loop

            If c.Owner.Trace Then c.Owner.Log("bulk load into " & target.Table & ": " & rows.Count & " rows")
            Dim identity = IdentityColumns(c, target.Table)
            ' Identity values are kept whenever the client sends an identity column, because the
            ' KEEP_IDENTITY option is never read; without that option, SQL Server ignores the sent
            ' values and assigns new ones.
            Dim keepIdentity = names.Any(Function(n) identity.Contains(n))
            Dim noParams As New List(Of SqlParam)
            Dim ignore As Action(Of SqlOutcome) = Sub(o)
                                                  End Sub
            SyncLock c.Owner.EngineLock
                If keepIdentity Then c.Owner.Engine.ExecuteBatch(c.ClientSession, "SET IDENTITY_INSERT " & target.Table & " ON", noParams, ignore)
                Try
                    ' Rows go in one INSERT at a time, so rows inserted before a failing one stay
                    ' in the table, while SQL Server rolls back the whole insert bulk statement
                    ' when a row fails.
                    InsertRows(c, target, names, types, rows, ignore, rowsDone)
                Finally
                    If keepIdentity Then c.Owner.Engine.ExecuteBatch(c.ClientSession, "SET IDENTITY_INSERT " & target.Table & " OFF", noParams, ignore)
                End Try
            End SyncLock
        Catch ex As Exception
            w.Fail(ex, TdsResponse.TokDone, TdsResponse.DoneFinal)
            Return
        End Try
        w.Done(TdsResponse.TokDone, TdsResponse.DoneCount, TdsResponse.CmdInsert, rowsDone)
    End Sub

    Private Shared Sub InsertRows(c As TdsConnection, target As TdsBulkTarget, names As List(Of String), types As List(Of TdsTypeInfo),
                                  rows As List(Of Object()), ignore As Action(Of SqlOutcome), ByRef rowsDone As Long)
        For Each values In rows
            Dim sql As New StringBuilder("INSERT INTO " & target.Table)
            Dim cols As New List(Of String)
            Dim params As New List(Of SqlParam)
            For i = 0 To values.Length - 1
                Dim isNull = values(i) Is Nothing OrElse TypeOf values(i) Is DBNull
                ' Without KEEP_NULLS a NULL takes the column's default, as SQL Server does.
                If isNull AndAlso Not target.KeepNulls Then Continue For
                cols.Add("[" & names(i).Replace("]", "]]") & "]")
                params.Add(New SqlParam With {.Name = "@p" & i, .Value = If(isNull, DBNull.Value, values(i)), .SqlType = types(i).SqlTypeName()})
            Next
            If cols.Count = 0 Then
                sql.Append(" DEFAULT VALUES")
            Else
                sql.Append(" (").Append(String.Join(", ", cols)).Append(") VALUES (")
                sql.Append(String.Join(", ", params.Select(Function(p) p.Name))).Append(")")
            End If
            c.Owner.Engine.ExecuteBatch(c.ClientSession, sql.ToString(), params, ignore)
            rowsDone += 1
        Next
    End Sub
End Class
