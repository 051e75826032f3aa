Option Compare Text

''' <summary>
''' Keeps a single shared connection for the whole program, so opening a different data source
''' closes the current one.
''' </summary>
Friend Module modDBAccess

    'Private member variables for the current module containing file access routines
    Private engine As New SqlServerCe.SqlCeEngine()
    ''' <summary>
    ''' Stays Nothing until OpenConnection succeeds, and every Execute method and NewCommand assumes
    ''' it is open.
    ''' </summary>
    Private connection As SqlServerCe.SqlCeConnection = Nothing

    '------------------------------------------------------------------------------------
    'Purpose: Return the current DBConnection if it has already been opened
    '------------------------------------------------------------------------------------
    Public ReadOnly Property DBConnection() As SqlServerCe.SqlCeConnection
        Get
            Return connection
        End Get
    End Property

    '-----------------------------------------------------------------------
    'Purpose: This routine creates the database file specified in the
    'sDatabase parameter if it does not exist yet.
    '-----------------------------------------------------------------------
    Public Sub CreateDatabase(ByVal sDatabase As String)

        'If the database does not exist then create it.
        If Not My.Computer.FileSystem.FileExists(sDatabase) Then
            'Create the database itself
            Try
                engine = New SqlServerCe.SqlCeEngine("Data Source='" & sDatabase & "'")
                engine.CreateDatabase()
            Catch ex As Exception
                Throw ex
            Finally
                'Clean up the engine object
                If Not engine Is Nothing Then engine = Nothing
            End Try
        End If

    End Sub

    '----------------------------------------------------------------------------
    'Purpose: Tries to open the db connection to the given data source and
    ' rethrows the exception if it does not open successfully. It returns
    ' True if it was successful.
    '----------------------------------------------------------------------------
    Public Function OpenConnection(ByVal sDataSourceName As String) As Boolean

        'Close the current connection if it is open.
        If IsConnectionOpen() = True Then

            'See if the current connection points to the same database source
            If connection.DataSource = sDataSourceName Then Return True

            ' Only one connection is kept, so the old one is closed before the new one replaces
            ' it.
            CloseConnection()
        End If

        Try
            engine = New SqlServerCe.SqlCeEngine("Data Source='" & sDataSourceName & "'")
            connection = New SqlServerCe.SqlCeConnection(engine.LocalConnectionString)

            connection.Open()

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '---------------------------------------------------------------------------------
    'Purpose: Checks to see if the connection is already opened or not, and returns 
    ' false if no connection has yet been opened and true if the connection
    ' is already open.
    '---------------------------------------------------------------------------------
    Public Function IsConnectionOpen() As Boolean
        Try
            If connection Is Nothing Then Return False

            ' Any state other than Closed, such as Connecting or Broken, counts as open here.
            If connection.State = ConnectionState.Closed Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    '--------------------------------------------------------------
    'Purpose: Closes the current connection with the database
    '--------------------------------------------------------------
    Public Sub CloseConnection()
        Try
            If IsConnectionOpen() Then
                connection.Close()

                'Release the open connection to the database.
                connection = Nothing
            End If
        Catch ex As Exception
            'Just ignore errors on close.
        End Try
    End Sub


    '--------------------------------------------------------------
    'Purpose: Execute a SQL command.
    '--------------------------------------------------------------
    Public Function ExecuteSQLReturnDataReader(ByVal sCommandText As String) As SqlServerCe.SqlCeDataReader
        Dim oCommand As SqlServerCe.SqlCeCommand
        Dim dataReader As SqlServerCe.SqlCeDataReader

        ' The caller receives the reader and is responsible for closing it.
        oCommand = connection.CreateCommand()
        oCommand.CommandText = sCommandText
        dataReader = oCommand.ExecuteReader()

        oCommand.Dispose()
        oCommand = Nothing

        Return dataReader
    End Function

    '-----------------------------------------------------------------
    'Purpose:   Execute query command on the current connection and
    '           return the first column of the first row
    '-----------------------------------------------------------------
    Public Function ExecuteSQLReturnScalar(ByVal sCommandText As String) As Object
        Dim oCommand As New SqlServerCe.SqlCeCommand()
        Dim result As Object = Nothing

        oCommand = connection.CreateCommand()

        oCommand.CommandText = sCommandText

        Try
            result = oCommand.ExecuteScalar()
        Catch ex As Exception
            ' Only the message text of the original error is carried into the new exception.
            Throw New Exception("Error in ExecuteSQLReturnScalar() " & ex.Message)
        Finally
            oCommand.Dispose()
        End Try
        Return result
    End Function

    Public Function ExecuteSQLReturnNothing(ByVal sCommandText As String) As Integer
        Dim oCommand As New SqlServerCe.SqlCeCommand
        Dim iReturn As Integer = -1

        Try
            oCommand = connection.CreateCommand()
            oCommand.CommandText = sCommandText

            ' ExecuteNonQuery gives the affected row count for INSERT, UPDATE and DELETE, and -1
            ' for other statements.
            iReturn = oCommand.ExecuteNonQuery()
        Catch ex As Exception
            Throw ex
        Finally
            oCommand.Dispose()
            oCommand = Nothing
        End Try

        Return iReturn 'Return the number of records that were successfully updated.
    End Function

    Public Function NewCommand() As SqlServerCe.SqlCeCommand
        Dim oCommand As New SqlServerCe.SqlCeCommand

        ' The command is bound to the current shared connection, and the caller must dispose it.
        oCommand = connection.CreateCommand

        Return oCommand
    End Function

    Public Function GetColumnData(ByVal dataReader As SqlServerCe.SqlCeDataReader, ByVal sColumnName As String) As Object

        Dim sDataTypeName As String

        'Careful not to trigger some unexpected event.
        If IsDBNull(dataReader(sColumnName)) = True Then Return DBNull.Value

        ' A null value has already returned DBNull, so callers cannot tell a null from an
        ' unsupported type or a failed read.
        Try
            Dim iColIndex As Integer = dataReader.GetOrdinal(sColumnName)
            sDataTypeName = dataReader.GetDataTypeName(iColIndex).ToLower

            ' Only these six type names are mapped; any other column type comes back as DBNull.
            Select Case sDataTypeName
                Case "uniqueidentifier"
                    Return dataReader.GetGuid(iColIndex)

                Case "nvarchar", "ntext" 'Handle both nvarchar and NText datatype columns the same way.
                    Return dataReader.GetValue(iColIndex).ToString()

                Case "int"
                    Return dataReader.GetInt32(iColIndex)

                Case "bit"
                    Return dataReader.GetBoolean(iColIndex)

                Case "float"
                    Return dataReader.GetDouble(iColIndex)

                Case "datetime"
                    ' The value passes through a string and back using the current culture, so
                    ' fractional seconds are dropped.
                    Return CDate(dataReader.GetValue(iColIndex).ToString())

                Case Else
                    Return DBNull.Value 'Unsupported column datatype.

            End Select

        Catch ex As Exception
            Return DBNull.Value 'An exception occurred attempting to test the column's datatype.
        End Try

    End Function

    ''' <summary>
    ''' Uses the same type mapping as the by-name overload; keep both Select Case blocks in step.
    ''' </summary>
    Public Function GetColumnData(ByVal dataReader As SqlServerCe.SqlCeDataReader, ByVal iColIndex As Integer) As Object

        Dim sDataTypeName As String

        'Careful not to trigger some unexpected event.
        If IsDBNull(dataReader(iColIndex)) = True Then Return DBNull.Value

        'Get a string representing the data type stored in this column.
        Try
            sDataTypeName = dataReader.GetDataTypeName(iColIndex).ToLower

            Select Case sDataTypeName
                Case "uniqueidentifier"
                    Return dataReader.GetGuid(iColIndex)

                Case "nvarchar", "ntext" 'Handle both nvarchar and NText datatype columns the same way.
                    Return dataReader.GetValue(iColIndex).ToString()

                Case "int"
                    Return dataReader.GetInt32(iColIndex)

                Case "bit"
                    Return dataReader.GetBoolean(iColIndex)

                Case "float"
                    Return dataReader.GetDouble(iColIndex)

                Case "datetime"
                    Return CDate(dataReader.GetValue(iColIndex).ToString())

                Case Else
                    Return DBNull.Value 'Unsupported column datatype.

            End Select

        Catch ex As Exception
            Return DBNull.Value 'An exception occurred attempting to test the column's datatype.
        End Try

    End Function

    Public Function GetDataTableSchema(ByVal tableName As String, ByVal datasourceName As String) As DataTable
        ' Uses its own connection string built from the data source name, separate from the shared
        ' connection.
        Dim dataAdapter As New SqlServerCe.SqlCeDataAdapter( _
            "SELECT * FROM " & tableName, "Data Source='" & datasourceName & "'")

        Dim dataTable As New DataTable()

        Try
            ' Reads column definitions and keys without loading any rows.
            dataAdapter.FillSchema(dataTable, SchemaType.Source)
        Catch ex As Exception
            Throw ex
        End Try

        Return dataTable

    End Function

End Module
