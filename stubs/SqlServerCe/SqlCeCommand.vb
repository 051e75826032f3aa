' Stand-in for SQL Server Compact (System.Data.SqlServerCe) on Mono.Data.Sqlite: SqlCeCommand.
' Each execution runs a fresh SqliteCommand on the connection's SQLite connection. The SQL is
' translated only where the program's SQL Server Compact dialect is not SQLite, and only outside
' quoted literals. Parameter values are stored the way the program's SQL literals compare:
' GUIDs as lowercase text, dates as yyyy-MM-ddTHH:mm:ss[.fff].
Imports System.Data.Common
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Class SqlCeCommand
    Inherits DbCommand

    Private Const GETDATE_SQLITE As String = "(strftime('%Y-%m-%dT%H:%M:%f','now','localtime'))"
    Private Const TABLES_SQLITE As String = "(SELECT name AS TABLE_NAME, 'TABLE' AS TABLE_TYPE FROM sqlite_master WHERE type='table')"

    Private ReadOnly colParameters As New SqlCeParameterCollection

    Public Sub New()
    End Sub

    Public Sub New(ByVal commandText As String, ByVal connection As SqlCeConnection)
        Me.CommandText = commandText
        Me.Connection = connection
    End Sub

    Public Overrides Property CommandText() As String
    Public Overrides Property CommandTimeout() As Integer = 30
    Public Overrides Property CommandType() As CommandType = CommandType.Text
    Public Overrides Property DesignTimeVisible() As Boolean
    Public Overrides Property UpdatedRowSource() As UpdateRowSource
    Public Shadows Property Connection() As SqlCeConnection

    Public Shadows ReadOnly Property Parameters() As SqlCeParameterCollection
        Get
            Return colParameters
        End Get
    End Property

    Protected Overrides Property DbConnection() As DbConnection
        Get
            Return Connection
        End Get
        Set(ByVal value As DbConnection)
            Connection = CType(value, SqlCeConnection)
        End Set
    End Property

    Protected Overrides ReadOnly Property DbParameterCollection() As DbParameterCollection
        Get
            Return colParameters
        End Get
    End Property

    Protected Overrides Property DbTransaction() As DbTransaction

    Public Overrides Function ExecuteNonQuery() As Integer
        Using cmd As SqliteCommand = SqliteCommandFor()
            Try
                Return cmd.ExecuteNonQuery()
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message, ex)
            End Try
        End Using
    End Function

    Public Overrides Function ExecuteScalar() As Object
        Using cmd As SqliteCommand = SqliteCommandFor()
            Try
                Return cmd.ExecuteScalar()
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message, ex)
            End Try
        End Using
    End Function

    Public Shadows Function ExecuteReader() As SqlCeDataReader
        Return CType(ExecuteDbDataReader(CommandBehavior.Default), SqlCeDataReader)
    End Function

    ''' <summary>
    ''' The reader owns its SqliteCommand, so it stays usable after this command is disposed.
    ''' </summary>
    Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
        Dim cmd As SqliteCommand = SqliteCommandFor()

        Try
            Return New SqlCeDataReader(cmd.ExecuteReader(behavior), cmd, Connection)
        Catch ex As SqliteException
            cmd.Dispose()
            Throw New SqlCeException(ex.Message, ex)
        End Try
    End Function

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return New SqlCeParameter()
    End Function

    Public Overrides Sub Prepare()
    End Sub

    Public Overrides Sub Cancel()
    End Sub

    Private Function SqliteCommandFor() As SqliteCommand
        Dim cmd As New SqliteCommand(ToSqlite(CommandText), Connection.Sqlite)

        For Each oParameter As SqlCeParameter In colParameters
            cmd.Parameters.Add(New SqliteParameter(oParameter.ParameterName, StoredValue(oParameter)))
        Next
        Return cmd
    End Function

    Private Shared Function StoredValue(ByVal oParameter As SqlCeParameter) As Object
        Dim oValue As Object = oParameter.Value

        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return DBNull.Value
        If TypeOf oValue Is Guid Then Return CType(oValue, Guid).ToString("D")
        If TypeOf oValue Is Boolean Then Return If(CBool(oValue), 1, 0)
        If TypeOf oValue Is Date OrElse oParameter.SqlDbType = SqlDbType.DateTime Then
            Dim dValue As Date = CDate(oValue)
            Return dValue.ToString(If(dValue.Millisecond = 0, "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.fff"), CultureInfo.InvariantCulture)
        End If
        Return oValue
    End Function

    ''' <summary>
    ''' Rewrites getdate(), CONVERT(nvarchar, col), INSERT without INTO, DELETE without FROM and
    ''' INFORMATION_SCHEMA.TABLES, and in CREATE TABLE puts COLLATE NOCASE after each text or GUID
    ''' column type, since SQL Server Compact compares text without regard to case. Text inside
    ''' '...' literals is left as it is.
    ''' </summary>
    Friend Shared Function ToSqlite(ByVal sql As String) As String
        Dim asPieces() As String = Regex.Split(sql, "('(?:[^']|'')*')")
        Dim bCreateTable As Boolean = Regex.IsMatch(sql, "^\s*CREATE\s+TABLE\b", RegexOptions.IgnoreCase)

        ' Regex.Split keeps the captured literals at the odd positions.
        For i As Integer = 0 To asPieces.Length - 1 Step 2
            Dim s As String = asPieces(i)
            s = Regex.Replace(s, "\bgetdate\s*\(\s*\)", GETDATE_SQLITE, RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\bCONVERT\s*\(\s*n?(?:var)?char\s*(?:\(\s*\d+\s*\)\s*)?,\s*([\w.\[\]]+)\s*\)", "$1", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\bINFORMATION_SCHEMA\.TABLES\b", TABLES_SQLITE, RegexOptions.IgnoreCase)
            If i = 0 Then
                s = Regex.Replace(s, "^(\s*INSERT)(?>\s+)(?!INTO\b)", "$1 INTO ", RegexOptions.IgnoreCase)
                s = Regex.Replace(s, "^(\s*DELETE)(?>\s+)(?!FROM\b)", "$1 FROM ", RegexOptions.IgnoreCase)
            End If
            If bCreateTable Then
                ' A column definition starts after "(" or ","; its second token is the type.
                s = Regex.Replace(s, "([(,]\s*(?:\[[^\]]*\]|\w+)\s+(?:n?varchar|n?char|n?text|uniqueidentifier)(?:\s*\(\s*\w+\s*\))?)(?=[\s,)]|$)", "$1 COLLATE NOCASE", RegexOptions.IgnoreCase)
            End If
            asPieces(i) = s
        Next
        Return String.Concat(asPieces)
    End Function

End Class
