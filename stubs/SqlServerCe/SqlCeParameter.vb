' Stand-in for SQL Server Compact (System.Data.SqlServerCe) on Mono.Data.Sqlite: SqlCeParameter
' and its collection. The values are handed on to SQLite by SqlCeCommand.
Imports System.Data.Common

Public Class SqlCeParameter
    Inherits DbParameter

    Public Sub New()
    End Sub

    Public Sub New(ByVal parameterName As String, ByVal dbType As SqlDbType)
        Me.ParameterName = parameterName
        Me.SqlDbType = dbType
    End Sub

    ''' <summary>
    ''' SqlDbType and DbType are separate here: setting one leaves the other alone, where SQL Server
    ''' Compact keeps them in step, and setting Value does not infer either type.
    ''' </summary>
    Public Property SqlDbType() As SqlDbType
    Public Overrides Property DbType() As DbType
    Public Overrides Property Direction() As ParameterDirection = ParameterDirection.Input
    Public Overrides Property IsNullable() As Boolean
    Public Overrides Property ParameterName() As String
    Public Overrides Property Size() As Integer
    Public Overrides Property SourceColumn() As String
    Public Overrides Property SourceColumnNullMapping() As Boolean
    Public Overrides Property SourceVersion() As DataRowVersion = DataRowVersion.Current
    Public Overrides Property Value() As Object

    Public Overrides Sub ResetDbType()
        DbType = DbType.String
    End Sub

End Class

Public Class SqlCeParameterCollection
    Inherits DbParameterCollection

    Private ReadOnly colItems As New List(Of SqlCeParameter)

    Public Overloads Function Add(ByVal parameterName As String, ByVal dbType As SqlDbType) As SqlCeParameter
        Dim oParameter As New SqlCeParameter(parameterName, dbType)
        colItems.Add(oParameter)
        Return oParameter
    End Function

    Default Public Shadows ReadOnly Property Item(ByVal parameterName As String) As SqlCeParameter
        Get
            Return colItems(IndexOf(parameterName))
        End Get
    End Property

    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return colItems.Count
        End Get
    End Property

    Public Overrides ReadOnly Property SyncRoot() As Object
        Get
            Return colItems
        End Get
    End Property

    Public Overloads Overrides Function Add(ByVal value As Object) As Integer
        colItems.Add(CType(value, SqlCeParameter))
        Return colItems.Count - 1
    End Function

    Public Overrides Sub AddRange(ByVal values As Array)
        For Each oValue As Object In values
            Add(oValue)
        Next
    End Sub

    Public Overrides Sub Clear()
        colItems.Clear()
    End Sub

    Public Overloads Overrides Function Contains(ByVal value As Object) As Boolean
        Return colItems.Contains(TryCast(value, SqlCeParameter))
    End Function

    Public Overloads Overrides Function Contains(ByVal value As String) As Boolean
        Return IndexOf(value) >= 0
    End Function

    Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
        CType(colItems, ICollection).CopyTo(array, index)
    End Sub

    Public Overrides Function GetEnumerator() As IEnumerator
        Return colItems.GetEnumerator()
    End Function

    Public Overloads Overrides Function IndexOf(ByVal value As Object) As Integer
        Return colItems.IndexOf(TryCast(value, SqlCeParameter))
    End Function

    Public Overloads Overrides Function IndexOf(ByVal parameterName As String) As Integer
        Return colItems.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
        colItems.Insert(index, CType(value, SqlCeParameter))
    End Sub

    Public Overrides Sub Remove(ByVal value As Object)
        colItems.Remove(CType(value, SqlCeParameter))
    End Sub

    Public Overloads Overrides Sub RemoveAt(ByVal index As Integer)
        colItems.RemoveAt(index)
    End Sub

    Public Overloads Overrides Sub RemoveAt(ByVal parameterName As String)
        colItems.RemoveAt(IndexOf(parameterName))
    End Sub

    Protected Overloads Overrides Function GetParameter(ByVal index As Integer) As DbParameter
        Return colItems(index)
    End Function

    Protected Overloads Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
        Return colItems(IndexOf(parameterName))
    End Function

    Protected Overloads Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
        colItems(index) = CType(value, SqlCeParameter)
    End Sub

    Protected Overloads Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
        colItems(IndexOf(parameterName)) = CType(value, SqlCeParameter)
    End Sub

End Class
