' Stand-in for SQL Server Compact (System.Data.SqlServerCe) on Mono.Data.Sqlite: SqlCeDataAdapter
' and SqlCeCommandBuilder. DbDataAdapter does Fill and FillSchema through SqlCeCommand and
' SqlCeDataReader, so SQLite errors there also surface as SqlCeException.
Imports System.Data.Common

Public Class SqlCeDataAdapter
    Inherits DbDataAdapter

    Public Event RowUpdating As EventHandler(Of RowUpdatingEventArgs)

    Public Sub New()
    End Sub

    Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As SqlCeConnection)
        SelectCommand = New SqlCeCommand(selectCommandText, selectConnection)
    End Sub

    Public Sub New(ByVal selectCommandText As String, ByVal selectConnectionString As String)
        Me.New(selectCommandText, New SqlCeConnection(selectConnectionString))
    End Sub

    Public Shadows Property SelectCommand() As SqlCeCommand
        Get
            Return CType(MyBase.SelectCommand, SqlCeCommand)
        End Get
        Set(ByVal value As SqlCeCommand)
            MyBase.SelectCommand = value
        End Set
    End Property

    Protected Overrides Sub OnRowUpdating(ByVal value As RowUpdatingEventArgs)
        RaiseEvent RowUpdating(Me, value)
    End Sub

End Class

Public Class SqlCeCommandBuilder
    Inherits DbCommandBuilder

    Public Sub New(ByVal adapter As SqlCeDataAdapter)
        DataAdapter = adapter
    End Sub

    Protected Overrides Sub SetRowUpdatingHandler(ByVal adapter As DbDataAdapter)
        If adapter Is DataAdapter Then
            RemoveHandler CType(adapter, SqlCeDataAdapter).RowUpdating, AddressOf OnRowUpdating
        Else
            AddHandler CType(adapter, SqlCeDataAdapter).RowUpdating, AddressOf OnRowUpdating
        End If
    End Sub

    Private Sub OnRowUpdating(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)
        RowUpdatingHandler(e)
    End Sub

    ''' <summary>
    ''' The generated parameters are left untouched here, where the SQL Server Compact builder sets
    ''' each parameter's type from the schema row, so no SqlDbType reaches SqlCeCommand from this
    ''' builder.
    ''' </summary>
    Protected Overrides Sub ApplyParameterInfo(ByVal parameter As DbParameter, ByVal row As DataRow, ByVal statementType As StatementType, ByVal whereClause As Boolean)
    End Sub

    Protected Overloads Overrides Function GetParameterName(ByVal parameterOrdinal As Integer) As String
        Return "@p" & parameterOrdinal
    End Function

    Protected Overloads Overrides Function GetParameterName(ByVal parameterName As String) As String
        Return "@" & parameterName
    End Function

    Protected Overrides Function GetParameterPlaceholder(ByVal parameterOrdinal As Integer) As String
        Return "@p" & parameterOrdinal
    End Function

End Class
