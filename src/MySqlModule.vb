Imports System.Data.OleDb

Module MySqlModule
    ''' <summary>
    ''' Built once, when the module is first used, so later changes to these values are not picked
    ''' up.
    ''' </summary>
    Dim connectionString As String = $"Server={DataSource};Database={InitialCatalog};User Id={UserID};Password={Password};"
    Public Function RunSqlExcel(strSql As String)
        Dim myDs = New DataTable
        Dim ACEcon As OleDbConnection = Nothing
        Dim CMD As OleDbCommand
        Try
            ' HDR=NO treats the first row as data, so columns are named F1, F2 and so on. IMEX=1
            ' reads mixed-type columns as text. The file path is relative to the current
            ' directory.
            ACEcon = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source= Program.xlsx;Extended Properties=""Excel 12.0;IMEX=1;HDR=NO;""")
            ACEcon.Open()
            CMD = New OleDbCommand(strSql, ACEcon)
            CMD.CommandType = CommandType.Text
            Dim RDA As New OleDbDataAdapter(CMD)
            RDA.Fill(myDs)
            ACEcon.Close()
        Catch ex As Exception
            ' Any failure ends the whole application after the message.
            MsgBox(Err.Description & vbNewLine & "Η εφαρμογή θα κλείσει.", vbCritical, "Error: " & Err.Number)
            End
        Finally
            ACEcon.Close()
        End Try
        Return myDs
    End Function
    Public Function RunSqlExcel(strSql As String, DatabaseFileName As String)
        Dim myDs = New DataTable
        Dim ACEcon As OleDbConnection = Nothing
        Dim CMD As OleDbCommand
        Try
            ' HDR=YES takes column names from the first row of the sheet.
            ACEcon = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source= " & DatabaseFileName & ";Extended Properties=""Excel 12.0;IMEX=1;HDR=YES;""")
            ACEcon.Open()
            CMD = New OleDbCommand(strSql, ACEcon)

            CMD.CommandType = CommandType.Text
            Dim RDA As New OleDbDataAdapter(CMD)
            RDA.Fill(myDs)
            ACEcon.Close()
        Catch ex As Exception
            MsgBox(Err.Description, vbCritical, "Error: " & Err.Number)
            End
        Finally
            ACEcon.Close()
        End Try
        Return myDs
    End Function
    Public Function RunSqlExceltt(strSql As String)
        Dim myDs = New DataTable
        Dim ACEcon As OleDbConnection = Nothing
        Dim CMD As OleDbCommand
        Try
            ' Unlike the first overload, errors do not end the application, and the caller gets
            ' back an empty or partly filled table.
            ACEcon = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source= TimeTable.xlsx;Extended Properties=""Excel 12.0;IMEX=1;HDR=NO;""")
            ACEcon.Open()
            CMD = New OleDbCommand(strSql, ACEcon)

            CMD.CommandType = CommandType.Text
            Dim RDA As New OleDbDataAdapter(CMD)
            RDA.Fill(myDs)
            ACEcon.Close()
        Catch ex As Exception
            MsgBox(Err.Description, vbCritical, "Error: " & Err.Number)
        Finally
            ACEcon.Close()
        End Try
        Return myDs
    End Function
    Public Function RunSqlExcelMP(strSql As String)
        Dim myDs = New DataTable
        Dim ACEcon As OleDbConnection = Nothing
        Dim CMD As OleDbCommand
        Try
            ACEcon = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source= MobilePhones.xlsx;Extended Properties=""Excel 12.0;IMEX=1;HDR=NO;""")
            ACEcon.Open()
            CMD = New OleDbCommand(strSql, ACEcon)

            CMD.CommandType = CommandType.Text
            Dim RDA As New OleDbDataAdapter(CMD)
            RDA.Fill(myDs)
            ACEcon.Close()
        Catch ex As Exception
            MsgBox(Err.Description, vbCritical, "Error: " & Err.Number)
        Finally
            ACEcon.Close()
        End Try
        Return myDs
    End Function

    Public Sub BackupTablesToXml(ByVal filePath As String, ByVal backUpWhat As Integer)
        Dim tablesList As New List(Of String)
        Dim dataSet As New DataSet("BackupData")

        Using connection As New SqlClient.SqlConnection(connectionString)
            connection.Open()
            Dim sqlString As String
            ' 0 backs up every base table and 1 only the exam tables. Any other value writes a
            ' file with no tables.
            Select Case backUpWhat
                Case 0
                    sqlString = "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE'"
                    Using command As New SqlClient.SqlCommand(sqlString, connection)
                        Using reader As SqlClient.SqlDataReader = command.ExecuteReader()
                            While reader.Read()
                                tablesList.Add(reader("TABLE_NAME").ToString())
                            End While
                        End Using
                    End Using
                Case 1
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
                Dim query As String = String.Format("SELECT * FROM {0}", tableName)
                Dim adapter As New SqlClient.SqlDataAdapter(query, connection)

                ' 4. Fill the DataTable with the data
                Dim dataTable As New DataTable(tableName)
                adapter.Fill(dataTable)

                ' 5. Add the DataTable to the DataSet
                dataSet.Tables.Add(dataTable)
            Next
        End Using

        ' 6. Write the entire DataSet to an XML file
        dataSet.WriteXml(filePath, XmlWriteMode.WriteSchema)
    End Sub

    Public Sub RestoreTablesFromXml(ByVal filePath As String)
        Dim ds As New DataSet
        ds.ReadXml(filePath, XmlReadMode.ReadSchema)
        Using sqlConnection As New SqlClient.SqlConnection(connectionString)
            sqlConnection.Open()

            For Each dataTable As DataTable In ds.Tables
                ' Builds the schema-qualified name for OBJECT_ID, e.g. "Exam]s" becomes
                ' "dbo.[Exam]]s]".
                Dim query2 As String = String.Format("dbo.{0}", QuoteName(dataTable.TableName))

                ' First, check if the destination table exists
                Dim checkTableExists As String = "IF OBJECT_ID(@objectName, 'U') IS NOT NULL SELECT 1 ELSE SELECT 0"

                Using checkTableCommand As New SqlClient.SqlCommand(checkTableExists, sqlConnection)
                    checkTableCommand.Parameters.AddWithValue("@objectName", query2)
                    Dim tableExists As Integer = CInt(checkTableCommand.ExecuteScalar())

                    ' Tables in the file that are not in the database are skipped, not created.
                    If tableExists = 0 Then
                        Continue For
                    End If
                End Using

                ' Rows are deleted so the restore replaces data instead of adding to it. Each
                ' table is emptied and loaded on its own with no transaction, so an error while
                ' loading leaves earlier tables restored and this one empty.
                Dim query As String = String.Format("IF OBJECT_ID(@objectName, 'U') IS NOT NULL DELETE FROM {0};", query2)
                ' Clear the existing data in the destination table
                Using truncateCommand As New SqlClient.SqlCommand(query, sqlConnection)
                    truncateCommand.Parameters.AddWithValue("@objectName", query2)
                    truncateCommand.ExecuteNonQuery()
                End Using


                ' Retrieve column names from the destination table's schema, ignoring case
                Dim columnNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                ' TOP 0 returns only the column layout, with no rows.
                Using schemaCommand As New SqlClient.SqlCommand($"SELECT TOP 0 * FROM {QuoteName(dataTable.TableName)}", sqlConnection)
                    Using schemaReader As SqlClient.SqlDataReader = schemaCommand.ExecuteReader()
                        Dim schemaTable As DataTable = schemaReader.GetSchemaTable()

                        For Each row As DataRow In schemaTable.Rows
                            columnNames.Add(row("ColumnName").ToString())
                        Next
                    End Using
                End Using

                ' Use SqlBulkCopy to import data into the table quickly
                Dim bulkCopy As New SqlClient.SqlBulkCopy(sqlConnection, SqlClient.SqlBulkCopyOptions.KeepIdentity, Nothing)
                bulkCopy.DestinationTableName = QuoteName(dataTable.TableName)

                ' Clear existing column mappings
                bulkCopy.ColumnMappings.Clear()

                ' Explicitly map columns based on names (ignoring case)
                For Each column As DataColumn In dataTable.Columns
                    ' Mapping by name makes column order irrelevant. File columns missing from the
                    ' table are dropped, and table columns missing from the file get their default
                    ' or NULL.
                    If columnNames.Contains(column.ColumnName) Then
                        bulkCopy.ColumnMappings.Add(column.ColumnName, column.ColumnName)
                    End If
                Next
                ' Timeout in seconds, raised from the default of 30 for large tables.
                bulkCopy.BulkCopyTimeout = 300
                ' Write the data to the table
                bulkCopy.WriteToServer(dataTable)
            Next
        End Using
    End Sub

    Private Function QuoteName(name As String) As String
        Return "[" & name.Replace("]", "]]") & "]"
    End Function

    Public Function GetKeyOrValue(dict As Dictionary(Of String, String), value As String) As String
        ' With no match, FirstOrDefault yields a pair whose key is Nothing. If several keys share
        ' the value, the first one enumerated wins.
        Dim key = dict.FirstOrDefault(Function(x) x.Value = value).Key

        ' If the key is not found, return the value
        Return If(String.IsNullOrEmpty(key), value, key)
    End Function

End Module
