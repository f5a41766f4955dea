''' <summary>
''' Runs simple SELECT queries against sheets of Excel workbooks and returns the results as
''' text-only DataTables, and backs up or restores SQL Server tables through a DataSet saved as XML.
''' The public RunSqlExcel variants pick a workbook and header mode and pass the query to
''' RunSqlExcelSheet, which loads the whole sheet and then applies WHERE, ORDER BY and the column
''' list in memory. BackupTablesToXml and RestoreTablesFromXml share the module-level
''' connectionString and use QuoteName to bracket table and schema names. A file written by the
''' backup, with its inline schema, is what the restore reads back.
''' </summary>
Module MySqlModule
    ''' <summary>
    ''' Built once, when the module is first used, from the DataSource, InitialCatalog, UserID and
    ''' Password values; later changes to those values do not reach it.
    ''' </summary>
    Dim connectionString As String = $"Server={DataSource};Database={InitialCatalog};User Id={UserID};Password={Password};"
    ''' <summary>
    ''' Reads Program.xlsx with HDR off, so columns are F1, F2 and so on. Any failure shows a
    ''' message box with an extra line of text and then ends the whole process through End, so
    ''' callers never see an exception.
    ''' </summary>
    Public Function RunSqlExcel(strSql As String)
        Dim myDs = New DataTable
        Try
            myDs = RunSqlExcelSheet("Program.xlsx", strSql, False)
        Catch ex As Exception
            MsgBox(Err.Description & vbNewLine & "Η εφαρμογή θα κλείσει.", vbCritical, "Error: " & Err.Number)
            End
        End Try
        Return myDs
    End Function
    ''' <summary>
    ''' Same as the other RunSqlExcel, but for a caller-supplied workbook with HDR on, so the first
    ''' sheet row names the columns and is not returned as data.
    ''' </summary>
    Public Function RunSqlExcel(strSql As String, DatabaseFileName As String)
        Dim myDs = New DataTable
        Try
            myDs = RunSqlExcelSheet(DatabaseFileName, strSql, True)
        Catch ex As Exception
            MsgBox(Err.Description, vbCritical, "Error: " & Err.Number)
            End
        End Try
        Return myDs
    End Function
    ''' <summary>
    ''' On failure this only shows the message and does not end the program; the caller gets the
    ''' empty DataTable from the line below, with no columns and no rows.
    ''' </summary>
    Public Function RunSqlExceltt(strSql As String)
        Dim myDs = New DataTable
        Try
            myDs = RunSqlExcelSheet("TimeTable.xlsx", strSql, False)
        Catch ex As Exception
            MsgBox(Err.Description, vbCritical, "Error: " & Err.Number)
        End Try
        Return myDs
    End Function
    Public Function RunSqlExcelMP(strSql As String)
        Dim myDs = New DataTable
        Try
            myDs = RunSqlExcelSheet("MobilePhones.xlsx", strSql, False)
        Catch ex As Exception
            MsgBox(Err.Description, vbCritical, "Error: " & Err.Number)
        End Try
        Return myDs
    End Function

    ''' <summary>
    ''' Reads a sheet of an Excel workbook with ExcelDataReader as the ACE provider read it with
    ''' "Excel 12.0;IMEX=1;HDR=…": every value is text (IMEX=1) and an empty cell is DBNull; with
    ''' HDR=YES the first row names the columns ('.' becomes '#', a blank name becomes Fn), with
    ''' HDR=NO the columns are F1, F2 and so on. Runs the SELECT the callers send:
    ''' SELECT * | col [AS alias], … FROM [Sheet$] | `file`.`Sheet$` [`Sheet$`]
    ''' [WHERE (col op 'text') [AND …]] [ORDER BY col [ASC|DESC], …], where col may be written
    ''' `Sheet$`.col and op is =, &lt;&gt;, &lt;, &gt;, &lt;= or &gt;= (text compared without case; an
    ''' empty cell matches nothing).
    ''' </summary>
    Private Function RunSqlExcelSheet(FileName As String, strSql As String, HDR As Boolean) As DataTable
        ' Splits the query into its clauses; WHERE and ORDER BY are optional. For example, "SELECT
        ' F1, F2 FROM [Data$] WHERE (F1 = 'a') ORDER BY F2 DESC" gives cols "F1, F2", from
        ' "[Data$]", where "(F1 = 'a')" and order "F2 DESC".
        Dim q = System.Text.RegularExpressions.Regex.Match(strSql, "^\s*SELECT\s+(?<cols>.+?)\s+FROM\s+(?<from>.+?)(\s+WHERE\s+(?<where>.+?))?(\s+ORDER\s+BY\s+(?<order>.+?))?\s*;?\s*$",
                                                           System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        If Not q.Success Then Throw New Exception("Syntax error in query: " & strSql)
        Dim SheetName As String = Nothing
        ' The first bracketed or back-quoted name that ends in '$' is the sheet. For
        ' `Book`.`Data$` the first match, Book, has no '$' and is passed over; the second match
        ' gives SheetName "Data".
        For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(q.Groups("from").Value, "\[([^\]]+)\]|`([^`]+)`")
            Dim n As String = m.Groups(1).Value & m.Groups(2).Value
            If n.EndsWith("$") Then SheetName = n.TrimEnd("$"c) : Exit For
        Next
        If SheetName Is Nothing Then Throw New Exception("Syntax error in FROM clause.")

        ' The whole sheet, as text.
        Dim sheet As New DataTable
        ' The ReadWrite share mode lets the file open even when another process already has it
        ' open for writing.
        Using stream As New System.IO.FileStream(FileName.Trim(), System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
            Using reader = ExcelDataReader.ExcelReaderFactory.CreateReader(stream)
                Dim found As Boolean = False
                ' Do…Loop While tests the first sheet before NextResult moves on, so the first
                ' sheet can be chosen. The match ignores case.
                Do
                    If String.Equals(reader.Name, SheetName, StringComparison.OrdinalIgnoreCase) Then found = True : Exit Do
                Loop While reader.NextResult()
                If Not found Then Throw New Exception("The Microsoft Access database engine could not find the object '" & SheetName & "$'. Make sure the object exists and that you spell its name and the path name correctly.")
                ' The reader's column count for the chosen sheet fixes the table's width. Every
                ' column starts with the name F1 to Fn and the type String.
                For i As Integer = 1 To reader.FieldCount
                    sheet.Columns.Add("F" & i, GetType(String))
                Next
                Dim FirstRow As Boolean = HDR
                While reader.Read()
                    Dim values(reader.FieldCount - 1) As Object
                    For i As Integer = 0 To reader.FieldCount - 1
                        Dim v As Object = reader.GetValue(i)
                        ' Each value becomes its text form through CStr, which uses the current
                        ' culture. Nothing and empty text become DBNull, so later filters and
                        ' trims can treat blank cells alike.
                        values(i) = If(IsNothing(v) OrElse CStr(v) = "", DBNull.Value, CStr(v))
                    Next
                    If FirstRow Then
                        FirstRow = False
                        For i As Integer = 0 To values.Length - 1
                            ' With HDR on, the first row is used only for column names. A blank
                            ' header becomes F(i+1) and '.' becomes '#', so no column name holds a
                            ' dot and ColumnOf can split on one.
                            Dim ColName As String = If(IsDBNull(values(i)), "F" & (i + 1), Replace(CStr(values(i)), ".", "#"))
                            ' A header that names some other column falls back to F(i+1). For
                            ' example, a first header of "F2" clashes with the existing column F2
                            ' and becomes F1; a repeated "Name" in the second column becomes F2.
                            If sheet.Columns.Contains(ColName) AndAlso sheet.Columns.IndexOf(ColName) <> i Then ColName = "F" & (i + 1)
                            sheet.Columns(i).ColumnName = ColName
                        Next
                    Else
                        sheet.Rows.Add(values)
                    End If
                End While
            End Using
        End Using
        ' Empty rows after the last filled one are not part of the sheet's data.
        While sheet.Rows.Count > 0 AndAlso sheet.Rows(sheet.Rows.Count - 1).ItemArray.All(Function(v) IsDBNull(v))
            sheet.Rows.RemoveAt(sheet.Rows.Count - 1)
        End While

        ' `Sheet1$`.F1, [F1] or F1 → F1
        Dim ColumnOf = Function(expr As String) As String
                           Dim c As String = expr.Trim()
                           Dim dot As Integer = c.LastIndexOf(".")
                           ' With dot > 0 a leading dot is kept. A prefix that does not end in
                           ' '$', as in t.F1, is left in place, so the lookup below fails.
                           If dot > 0 AndAlso c.Substring(0, dot).TrimEnd("`"c, "]"c).EndsWith("$") Then c = c.Substring(dot + 1)
                           c = c.Trim("["c, "]"c, "`"c)
                           If Not sheet.Columns.Contains(c) Then Throw New Exception("No value given for one or more required parameters. (" & c & ")")
                           Return c
                       End Function

        ' Materialized so that each filter below runs over a fixed list of rows.
        Dim rows As IEnumerable(Of DataRow) = sheet.Rows.Cast(Of DataRow)().ToList()
        If q.Groups("where").Success Then
            ' Conditions are joined only by AND; any piece that does not fit the
            ' column-operator-literal pattern raises a syntax error.
            For Each cond As String In System.Text.RegularExpressions.Regex.Split(q.Groups("where").Value.Trim(), "\s+AND\s+", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                ' The value may be a quoted literal, with '' for a quote, or a bare number. Both
                ' are compared as text: F1 < 9 matches a cell of "10", because "10" sorts before
                ' "9".
                Dim cm = System.Text.RegularExpressions.Regex.Match(cond.Trim().TrimStart("("c).TrimEnd(")"c), "^(?<col>.+?)\s*(?<op><>|<=|>=|=|<|>)\s*(?<val>'(?:[^']|'')*'|[-0-9.]+)$", System.Text.RegularExpressions.RegexOptions.Singleline)
                If Not cm.Success Then Throw New Exception("Syntax error in WHERE clause: " & cond)
                Dim col As String = ColumnOf(cm.Groups("col").Value)
                Dim op As String = cm.Groups("op").Value
                Dim lit As String = cm.Groups("val").Value
                ' Removes the outer quotes and unescapes, so 'O''Neil' becomes O'Neil.
                If lit.StartsWith("'") Then lit = lit.Substring(1, lit.Length - 2).Replace("''", "'")
                ' ToList runs the filter now, on each pass, and each pass narrows the result of
                ' the one before.
                rows = rows.Where(Function(r)
                                      ' A blank cell fails every operator, <> included.
                                      If IsDBNull(r(col)) Then Return False
                                      Dim cmp As Integer = String.Compare(CStr(r(col)), lit, StringComparison.CurrentCultureIgnoreCase)
                                      Select Case op
                                          Case "=" : Return cmp = 0
                                          Case "<>" : Return cmp <> 0
                                          Case "<" : Return cmp < 0
                                          Case ">" : Return cmp > 0
                                          Case "<=" : Return cmp <= 0
                                          Case Else : Return cmp >= 0
                                      End Select
                                  End Function).ToList()
            Next
        End If
        If q.Groups("order").Success Then
            Dim ordered As IOrderedEnumerable(Of DataRow) = Nothing
            ' The first key uses OrderBy and later keys use ThenBy, so earlier keys take priority.
            ' Only the word after the column is checked for DESC; anything else, or nothing, sorts
            ' ascending.
            For Each item As String In q.Groups("order").Value.Split(","c)
                Dim parts() As String = item.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim col As String = ColumnOf(parts(0))
                Dim desc As Boolean = parts.Length > 1 AndAlso parts(1).ToUpperInvariant() = "DESC"
                ' Blank cells give a Nothing key, and the comparer puts Nothing before any text,
                ' so blanks come first when ascending and last when descending.
                Dim key As Func(Of DataRow, String) = Function(r As DataRow) If(IsDBNull(r(col)), Nothing, CStr(r(col)))
                If ordered Is Nothing Then
                    ordered = If(desc, rows.OrderByDescending(key, StringComparer.CurrentCultureIgnoreCase), rows.OrderBy(key, StringComparer.CurrentCultureIgnoreCase))
                Else
                    ordered = If(desc, ordered.ThenByDescending(key, StringComparer.CurrentCultureIgnoreCase), ordered.ThenBy(key, StringComparer.CurrentCultureIgnoreCase))
                End If
            Next
            rows = ordered.ToList()
        End If

        Dim result As New DataTable
        Dim sources As New List(Of String)
        ' * copies every sheet column in sheet order, including the F-named columns.
        If q.Groups("cols").Value.Trim() = "*" Then
            For Each c As DataColumn In sheet.Columns
                result.Columns.Add(c.ColumnName, GetType(String))
                sources.Add(c.ColumnName)
            Next
        Else
            For Each item As String In q.Groups("cols").Value.Split(","c)
                ' An optional AS gives the output name, and brackets or back quotes around it are
                ' removed. "F1 AS [Name]" makes a column Name filled from F1. Two outputs with the
                ' same name make Columns.Add throw.
                Dim am = System.Text.RegularExpressions.Regex.Match(item.Trim(), "^(?<col>.+?)(\s+AS\s+(?<alias>.+))?$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Dim col As String = ColumnOf(am.Groups("col").Value)
                result.Columns.Add(If(am.Groups("alias").Success, am.Groups("alias").Value.Trim().Trim("["c, "]"c, "`"c), col), GetType(String))
                sources.Add(col)
            Next
        End If
        For Each r As DataRow In rows
            ' Each output row takes its values in select-list order from the filtered, sorted
            ' rows.
            result.Rows.Add(sources.Select(Function(c) r(c)).ToArray())
        Next
        Return result
    End Function

    ''' <summary>
    ''' backUpWhat 0 backs up every base table, and 1 backs up a fixed list of tables. Any other
    ''' value gives an empty list, so the XML file holds a DataSet with no tables.
    ''' </summary>
    Public Sub BackupTablesToXml(ByVal filePath As String, ByVal backUpWhat As Integer)
        Dim tablesList As New List(Of String)
        Dim tableSchemas As New Dictionary(Of String, String)
        Dim dataSet As New DataSet("BackupData")

        Using connection As New SqlClient.SqlConnection(connectionString)
            connection.Open()
            Dim sqlString As String
            Select Case backUpWhat
                Case 0
                    sqlString = "SELECT TABLE_SCHEMA, TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE'"
                    Using command As New SqlClient.SqlCommand(sqlString, connection)
                        Using reader As SqlClient.SqlDataReader = command.ExecuteReader()
                            While reader.Read()
                                tablesList.Add(reader("TABLE_NAME").ToString())
                                ' Schemas are stored under the table name only; a name that
                                ' appears in two schemas keeps the schema read last.
                                tableSchemas(reader("TABLE_NAME").ToString()) = reader("TABLE_SCHEMA").ToString()
                            End While
                        End Using
                    End Using
                Case 1
                    ' Tables added here have no schema entry, so their query below is not
                    ' schema-qualified.
                    tablesList.Add("tblExams_AbscentStudents")
                    tablesList.Add("tblExams_AvailableTeachers")
                    tablesList.Add("tblExams_ExtraRooms")
                    tablesList.Add("tblExams_Students")
                    tablesList.Add("tblExams_SubjectOfficialName")
                    tablesList.Add("tblExams_Subjects")
                    tablesList.Add("tblExams_TimeTable")
            End Select


            For Each tableName As String In tablesList
                ' 3. Query the data from the table
                Dim query As String = String.Format("SELECT * FROM {0}{1}", If(tableSchemas.ContainsKey(tableName), QuoteName(tableSchemas(tableName)) & ".", ""), QuoteName(tableName))
                Dim adapter As New SqlClient.SqlDataAdapter(query, connection)

                ' 4. Fill the DataTable with the data
                Dim dataTable As New DataTable(tableName)
                ' The connection is already open, so Fill uses it and leaves it open for the next
                ' table.
                adapter.Fill(dataTable)

                ' 5. Add the DataTable to the DataSet
                dataSet.Tables.Add(dataTable)
            Next
        End Using

        ' 6. Write the entire DataSet to an XML file
        dataSet.WriteXml(filePath, XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>
    ''' Every table in the file is written into dbo under its own name. Tables that do not exist
    ''' there are skipped; for each one that does exist, all its rows are replaced.
    ''' </summary>
    Public Sub RestoreTablesFromXml(ByVal filePath As String)
        Dim ds As New DataSet
        ' ReadSchema applies the schema stored by WriteSchema, so column types come back as they
        ' were backed up.
        ds.ReadXml(filePath, XmlReadMode.ReadSchema)
        Using sqlConnection As New SqlClient.SqlConnection(connectionString)
            sqlConnection.Open()

            For Each dataTable As DataTable In ds.Tables
                Dim query2 As String = String.Format("dbo.{0}", QuoteName(dataTable.TableName))

                ' First, check if the destination table exists
                Dim checkTableExists As String = "IF OBJECT_ID(@objectName, 'U') IS NOT NULL SELECT 1 ELSE SELECT 0"

                Using checkTableCommand As New SqlClient.SqlCommand(checkTableExists, sqlConnection)
                    checkTableCommand.Parameters.AddWithValue("@objectName", query2)
                    ' OBJECT_ID with type 'U' is non-null only for a user table, so views and
                    ' missing names give 0.
                    Dim tableExists As Integer = CInt(checkTableCommand.ExecuteScalar())

                    If tableExists = 0 Then
                        Continue For
                    End If
                End Using

                ' Every row is removed with DELETE before the bulk load. The OBJECT_ID test
                ' repeats the check made above.
                Dim query As String = String.Format("IF OBJECT_ID(@objectName, 'U') IS NOT NULL DELETE FROM {0};", query2)
                ' Clear the existing data in the destination table
                Using truncateCommand As New SqlClient.SqlCommand(query, sqlConnection)
                    truncateCommand.Parameters.AddWithValue("@objectName", query2)
                    truncateCommand.ExecuteNonQuery()
                End Using


                ' Retrieve column names from the destination table's schema, ignoring case
                Dim columnNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                ' TOP 0 returns no rows but still gives the column schema, which is read to find
                ' the destination column names.
                Using schemaCommand As New SqlClient.SqlCommand($"SELECT TOP 0 * FROM {QuoteName(dataTable.TableName)}", sqlConnection)
                    Using schemaReader As SqlClient.SqlDataReader = schemaCommand.ExecuteReader()
                        Dim schemaTable As DataTable = schemaReader.GetSchemaTable()

                        For Each row As DataRow In schemaTable.Rows
                            columnNames.Add(row("ColumnName").ToString())
                        Next
                    End Using
                End Using

                ' Use SqlBulkCopy to import data into the table quickly
                Using bulkCopy As New SqlClient.SqlBulkCopy(sqlConnection, SqlClient.SqlBulkCopyOptions.KeepIdentity, Nothing)
                bulkCopy.DestinationTableName = QuoteName(dataTable.TableName)

                ' Clear existing column mappings
                bulkCopy.ColumnMappings.Clear()

                ' Explicitly map columns based on names (ignoring case)
                For Each column As DataColumn In dataTable.Columns
                    ' Only file columns whose names match a destination column, ignoring case, are
                    ' mapped; other file columns are dropped.
                    If columnNames.Contains(column.ColumnName) Then
                        bulkCopy.ColumnMappings.Add(column.ColumnName, column.ColumnName)
                    End If
                Next
                ' Timeout in seconds for the whole bulk write of this table.
                bulkCopy.BulkCopyTimeout = 300
                ' Write the data to the table
                bulkCopy.WriteToServer(dataTable)
                End Using
            Next
        End Using
    End Sub

    Private Function QuoteName(name As String) As String
        ' Doubles any ']' so the name stays one identifier: "a]b" becomes "[a]]b]".
        Return "[" & name.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Reverse lookup: returns the first key whose value equals the argument. With no match,
    ''' FirstOrDefault yields a pair whose Key is Nothing, so the argument comes back unchanged; an
    ''' empty-string key also returns the argument. With {"GR","Greece"}, "Greece" gives "GR" and
    ''' "Spain" gives "Spain".
    ''' </summary>
    Public Function GetKeyOrValue(dict As Dictionary(Of String, String), value As String) As String
        Dim key = dict.FirstOrDefault(Function(x) x.Value = value).Key

        ' If the key is not found, return the value
        Return If(String.IsNullOrEmpty(key), value, key)
    End Function

End Module
