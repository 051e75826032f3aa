' Stand-in for SQL Server Compact (System.Data.SqlServerCe) on Mono.Data.Sqlite: SqlCeDataReader.
' It wraps a SqliteDataReader together with the SqliteCommand that made it, and is closed with its
' connection. GetDataTypeName gives the SQL Server Compact base type name.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Public Class SqlCeDataReader
    Inherits DbDataReader

    Private ReadOnly drSqlite As SqliteDataReader
    Private ReadOnly cmdSqlite As SqliteCommand
    Private ReadOnly cnOwner As SqlCeConnection

    Friend Sub New(ByVal reader As SqliteDataReader, ByVal command As SqliteCommand, ByVal connection As SqlCeConnection)
        drSqlite = reader
        cmdSqlite = command
        cnOwner = connection
        cnOwner.OpenReaders.Add(Me)
    End Sub

    Public Overrides Function Read() As Boolean
        Try
            Return drSqlite.Read()
        Catch ex As SqliteException
            Throw New SqlCeException(ex.Message, ex)
        End Try
    End Function

    Public Overrides Function NextResult() As Boolean
        Try
            Return drSqlite.NextResult()
        Catch ex As SqliteException
            Throw New SqlCeException(ex.Message, ex)
        End Try
    End Function

    Public Overrides Sub Close()
        drSqlite.Close()
        cmdSqlite.Dispose()
        cnOwner.OpenReaders.Remove(Me)
    End Sub

    ''' <summary>
    ''' The declared column type, lower-cased and cut at "(" or a space: nvarchar(50) gives
    ''' nvarchar, and INTEGER gives int.
    ''' </summary>
    Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
        Dim sType As String = drSqlite.GetDataTypeName(ordinal).ToLowerInvariant()
        Dim iCut As Integer = sType.IndexOfAny({"("c, " "c})

        If iCut >= 0 Then sType = sType.Substring(0, iCut)
        If sType = "integer" Then Return "int"
        Return sType
    End Function

    Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
        Get
            Return drSqlite.GetValue(ordinal)
        End Get
    End Property

    Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
        Get
            Return drSqlite.GetValue(drSqlite.GetOrdinal(name))
        End Get
    End Property

    Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
        Return drSqlite.GetValue(ordinal)
    End Function

    Public Overrides Function GetValues(ByVal values() As Object) As Integer
        Return drSqlite.GetValues(values)
    End Function

    ''' <summary>
    ''' GUIDs come back as text here, since SqlCeConnection opens SQLite with BinaryGUID off and
    ''' SqlCeCommand stores them as strings, so a string value is parsed back into a Guid.
    ''' </summary>
    Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
        Dim oValue As Object = drSqlite.GetValue(ordinal)
        If TypeOf oValue Is Guid Then Return CType(oValue, Guid)
        Return New Guid(CStr(oValue))
    End Function

    ' COUNT(*) and INTEGER columns come back as Int64, so the typed getters convert.
    Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
        ' SQL Server Compact's typed getters throw InvalidCastException when the column holds
        ' another type. Convert changes the type here instead, so a text column holding 42 also
        ' gives 42.
        Return Convert.ToInt32(drSqlite.GetValue(ordinal))
    End Function

    Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
        Return Convert.ToBoolean(drSqlite.GetValue(ordinal))
    End Function

    Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
        Return Convert.ToDouble(drSqlite.GetValue(ordinal))
    End Function

    Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
        Return Convert.ToInt16(drSqlite.GetValue(ordinal))
    End Function

    Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
        Return Convert.ToInt64(drSqlite.GetValue(ordinal))
    End Function

    Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
        Return Convert.ToSingle(drSqlite.GetValue(ordinal))
    End Function

    Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
        Return Convert.ToDecimal(drSqlite.GetValue(ordinal))
    End Function

    Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
        Return Convert.ToByte(drSqlite.GetValue(ordinal))
    End Function

    Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
        Return Convert.ToChar(drSqlite.GetValue(ordinal))
    End Function

    Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
        Return Convert.ToDateTime(drSqlite.GetValue(ordinal))
    End Function

    Public Overrides Function GetString(ByVal ordinal As Integer) As String
        ' A null column gives an empty string here, as Convert.ToString does with DBNull, where
        ' SQL Server Compact throws.
        Return Convert.ToString(drSqlite.GetValue(ordinal))
    End Function

    Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
        Return drSqlite.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
    End Function

    Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
        Return drSqlite.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
    End Function

    Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
        Return drSqlite.GetFieldType(ordinal)
    End Function

    Public Overrides Function GetName(ByVal ordinal As Integer) As String
        Return drSqlite.GetName(ordinal)
    End Function

    Public Overrides Function GetOrdinal(ByVal name As String) As Integer
        Return drSqlite.GetOrdinal(name)
    End Function

    Public Overrides Function GetSchemaTable() As DataTable
        Return drSqlite.GetSchemaTable()
    End Function

    Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
        Return drSqlite.IsDBNull(ordinal)
    End Function

    Public Overrides Function GetEnumerator() As IEnumerator
        Return New DbEnumerator(Me)
    End Function

    Public Overrides ReadOnly Property FieldCount() As Integer
        Get
            Return drSqlite.FieldCount
        End Get
    End Property

    Public Overrides ReadOnly Property HasRows() As Boolean
        Get
            Return drSqlite.HasRows
        End Get
    End Property

    Public Overrides ReadOnly Property IsClosed() As Boolean
        Get
            Return drSqlite.IsClosed
        End Get
    End Property

    Public Overrides ReadOnly Property RecordsAffected() As Integer
        Get
            Return drSqlite.RecordsAffected
        End Get
    End Property

    Public Overrides ReadOnly Property Depth() As Integer
        Get
            Return drSqlite.Depth
        End Get
    End Property

End Class
