' Stand-in for Microsoft SQL Server: the types shared by the TDS listener (Tds*.vb) and the
' T-SQL engine (Engine*.vb) that runs each batch on SQLite.

''' <summary>One column of a result set, typed as SQL Server names its types.</summary>
Public Class SqlColumn
    Public Name As String
    ''' <summary>int, bigint, smallint, tinyint, bit, float, real, decimal, money, datetime, date, time,
    ''' nvarchar, varbinary, uniqueidentifier.</summary>
    Public SqlType As String
    Public Sub New(name As String, sqlType As String)
        Me.Name = name
        Me.SqlType = sqlType
    End Sub
End Class

''' <summary>What one statement gives back: a result set (Columns not Nothing) or only a row count.</summary>
Public Class SqlOutcome
    Public Columns As List(Of SqlColumn)
    ''' <summary>Values are Integer, Long, Short, Byte, Boolean, Double, Single, Decimal, DateTime, String,
    ''' Byte(), Guid or DBNull.Value.</summary>
    Public Rows As New List(Of Object())
    ''' <summary>Rows touched; -1 when the statement counts none.</summary>
    Public RowCount As Long = -1
End Class

''' <summary>A parameter of an RPC request (sp_executesql or a stored procedure call).</summary>
Public Class SqlParam
    Public Name As String
    Public Value As Object
    Public SqlType As String
    Public IsOutput As Boolean
End Class

''' <summary>An error with SQL Server's number, severity and text; the listener sends it as an ERROR token.</summary>
Public Class SqlServerError
    Inherits Exception
    Public Number As Integer
    Public Severity As Byte
    Public Sub New(number As Integer, message As String, Optional severity As Byte = 16)
        MyBase.New(message)
        Me.Number = number
        Me.Severity = severity
    End Sub
End Class

''' <summary>The state of one client connection.</summary>
Public Class SqlSession
    Public Login As String
    Public Database As String = "master"
    Public LastIdentity As Object = DBNull.Value
    Public NoCount As Boolean
End Class
