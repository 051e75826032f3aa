' Stand-in for SQL Server Compact (System.Data.SqlServerCe) on Mono.Data.Sqlite: SqlCeEngine.
' CreateDatabase makes an empty SQLite file under the .sdf name the program chose.
Imports System.IO
Imports Mono.Data.Sqlite

Public Class SqlCeEngine

    Private sConnectionString As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal connectionString As String)
        sConnectionString = connectionString
    End Sub

    Public ReadOnly Property LocalConnectionString() As String
        Get
            Return sConnectionString
        End Get
    End Property

    Public Sub CreateDatabase()
        Dim sPath As String = SqlCeConnection.FilePath(SqlCeConnection.DataSourceOf(sConnectionString))

        If File.Exists(sPath) Then
            Throw New SqlCeException("The database file already exists: " & sPath, Nothing)
        End If
        SqliteConnection.CreateFile(sPath)
    End Sub

End Class
