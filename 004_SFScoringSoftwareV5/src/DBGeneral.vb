Imports System.Data.SqlServerCe

''' <summary>
''' Runs SQL Server Compact queries. SQLStatus and SQLErrors describe only the most recent call.
''' </summary>
Friend Class DBGeneral

    'Purpose:   Provide a container for commonly used objects and methods related
    '           to accessing relational database data.

    Friend Enum Status As Integer
        Success = 1
        Failure = -1
        Pending = 0
    End Enum

    Private _DBConnectionString As String

#Region "Public"

    Friend ReadOnly Property SQLStatus() As DBGeneral.Status

        Get
            Return _SQLStatus
        End Get

    End Property

    Friend ReadOnly Property SQLErrors() As SqlCeErrorCollection

        Get
            Return _SQLErrors
        End Get

    End Property

    ''' <summary>
    ''' The setter is private and only ever sets empty, so every connection string here is just
    ''' ";Data Source=" plus the data source.
    ''' </summary>
    Public Sub New()

        'Parameters:    none
        'Purpose:       Constructor
        'Returns:       none

        DBConnectionString = String.Empty

    End Sub

    ''' <summary>
    ''' Always returns a table. On failure it is empty or partly filled, so callers must check
    ''' SQLStatus.
    ''' </summary>
    Friend Function getDBRecords(ByVal SQLStatement As String, ByVal DataSource As String) As DataTable

        'Parameters:    SQLStatement - represents a query statement used to
        '                   acquire desired records from a database
        '               DataSource - represents a data source name used to
        '                   connect to a database
        'Purpose:       Provide a means to acquire DataTable objects that
        '               represent desired records from a database.
        'Returns:       DataTable

        'Local definitions...
        Dim oSQLConnection As SqlCeConnection
        Dim oSQLDataAdapter As SqlCeDataAdapter
        Dim oSQLCommand As SqlCeCommand
        Dim oDataTable As DataTable

        'Create an instance of each necessary object...
        oSQLConnection = New SqlCeConnection(DBConnectionString & ";Data Source=" & DataSource)
        oSQLDataAdapter = New SqlCeDataAdapter
        oDataTable = New DataTable

        'Assign the command text to the string
        'param passed in by 'SQLStatement'
        oSQLCommand = New SqlCeCommand(SQLStatement, oSQLConnection)

        ' Status and errors are reset before each query, so results from an earlier call do not
        ' carry over.
        _SQLStatus = DBGeneral.Status.Pending
        _SQLErrors = Nothing

        'Establish command properties...
        oSQLCommand.CommandType = CommandType.Text

        'Tie the connection and command together...
        oSQLDataAdapter.SelectCommand = oSQLCommand

        'Fill the DataTable with records...on error record the failure
        Try

            ' Fill opens and closes the connection itself.
            oSQLDataAdapter.Fill(oDataTable)

            _SQLStatus = DBGeneral.Status.Success

        Catch exSQLCE As SqlCeException

            ' Only SqlCeException is caught. Any other exception propagates and leaves the status
            ' at Pending.
            _SQLStatus = DBGeneral.Status.Failure
            _SQLErrors = exSQLCE.Errors

        Finally

            'Release the database objects...
            oSQLDataAdapter.Dispose()
            oSQLCommand.Dispose()
            oSQLConnection.Dispose()

        End Try

        'Return the recordset...
        Return oDataTable

    End Function

#End Region

#Region "Private"

    Private _SQLStatus As DBGeneral.Status = DBGeneral.Status.Pending

    Private _SQLErrors As SqlCeErrorCollection

    Private Property DBConnectionString() As String

        Get
            Return _DBConnectionString
        End Get
        Set(ByVal Value As String)
            _DBConnectionString = Value
        End Set

    End Property

#End Region

End Class
