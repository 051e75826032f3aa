' Stand-in for SQL Server Compact (System.Data.SqlServerCe) on Mono.Data.Sqlite: SqlCeConnection.
' It wraps a SqliteConnection opened on the file named by Data Source. Closing it also closes the
' readers still open on it, as the program closes connections with readers left open.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Public Class SqlCeConnection
    Inherits DbConnection

    Private sConnectionString As String = String.Empty
    Private cnSqlite As SqliteConnection
    Friend ReadOnly OpenReaders As New List(Of SqlCeDataReader)

    Public Sub New()
    End Sub

    Public Sub New(ByVal connectionString As String)
        sConnectionString = connectionString
    End Sub

    ''' <summary>
    ''' Reads Data Source from the three forms the program builds: quoted, unquoted and with a
    ''' leading semicolon.
    ''' </summary>
    Friend Shared Function DataSourceOf(ByVal connectionString As String) As String
        Dim oBuilder As New DbConnectionStringBuilder()
        Dim oValue As Object = Nothing

        oBuilder.ConnectionString = connectionString
        If oBuilder.TryGetValue("Data Source", oValue) Then Return CStr(oValue)
        Return String.Empty
    End Function

    ''' <summary>
    ''' SQLite opens files natively, where MONO_IOMAP does not apply, so backslashes become
    ''' slashes.
    ''' </summary>
    Friend Shared Function FilePath(ByVal dataSource As String) As String
        Return dataSource.Replace("\"c, "/"c)
    End Function

    Friend ReadOnly Property Sqlite() As SqliteConnection
        Get
            Return cnSqlite
        End Get
    End Property

    Public Overrides Property ConnectionString() As String
        Get
            Return sConnectionString
        End Get
        Set(ByVal value As String)
            sConnectionString = value
        End Set
    End Property

    Public Overrides ReadOnly Property DataSource() As String
        Get
            Return DataSourceOf(sConnectionString)
        End Get
    End Property

    Public Overrides ReadOnly Property Database() As String
        Get
            Return String.Empty
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion() As String
        Get
            Return cnSqlite.ServerVersion
        End Get
    End Property

    Public Overrides ReadOnly Property State() As ConnectionState
        Get
            If cnSqlite Is Nothing Then Return ConnectionState.Closed
            Return cnSqlite.State
        End Get
    End Property

    Public Overrides Sub Open()
        Dim oBuilder As New SqliteConnectionStringBuilder()

        oBuilder.DataSource = FilePath(DataSource)
        oBuilder.BinaryGUID = False
        oBuilder.DefaultTimeout = 30
        oBuilder.FailIfMissing = True
        cnSqlite = New SqliteConnection(oBuilder.ConnectionString)
        Try
            cnSqlite.Open()
        Catch ex As SqliteException
            cnSqlite = Nothing
            Throw New SqlCeException(ex.Message, ex)
        End Try
    End Sub

    Public Overrides Sub Close()
        For Each oReader As SqlCeDataReader In OpenReaders.ToArray()
            oReader.Close()
        Next
        If cnSqlite IsNot Nothing Then cnSqlite.Close()
        cnSqlite = Nothing
    End Sub

    Public Shadows Function CreateCommand() As SqlCeCommand
        Return New SqlCeCommand(String.Empty, Me)
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return CreateCommand()
    End Function

    Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
        Throw New NotSupportedException()
    End Function

    Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
        Throw New NotSupportedException()
    End Sub

End Class
