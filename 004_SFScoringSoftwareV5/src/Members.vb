Option Compare Text

Imports System.Text
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe

''' <summary>
''' Members reads and writes rows of a Member table through two different stores. A SQL Server
''' Compact connection, passed to the constructor, serves the Guid-returning SelectOneInfo,
''' SelectWhereDataTable, Insert and Update. A SQL Server connection held in _cn serves the other
''' lookups and both deletes. Reads come back as a Member, a MemberCollection, a disconnected
''' DataTable or an open SqlDataReader, and each row is copied field by field into Member objects,
''' with Age called on the stored date-of-birth text. Most _cn methods open the connection and close
''' it in Finally; the reader methods leave it open for the caller, and the shared Delete works
''' inside a transaction the caller supplies.
''' </summary>
Public Class Members

    ''' <summary>
    ''' Compact connection supplied by the caller. Insert and Update call ExecuteNonQuery on it
    ''' without opening it, so it must already be open then. The adapter-based reads work either
    ''' way, because Fill opens a closed connection and restores its closed state afterwards.
    ''' </summary>
    Private _cnCE As SqlCeConnection = Nothing         ' Connection object.
    ''' <summary>
    ''' SQL Server connection used by the remaining methods. Most of them call Open and then Close
    ''' in Finally, so it must be closed when they start, since Open on an open connection throws.
    ''' The reader methods open it only when closed and leave it open.
    ''' </summary>
    Private _cn As SqlConnection                       ' Connection object.

    ''' <summary>
    ''' Constructor for Members Data Layer Component
    ''' </summary>
    ''' <param name="cnCE"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal cnCE As SqlCeConnection)
        ' Only the reference is stored, and the connection is not opened here. No method in this
        ' class disposes it, so the caller keeps ownership of its lifetime.
        _cnCE = cnCE
    End Sub


    ''' <summary>
    ''' Returns with an Member object filled with the record whose key is passed in.
    ''' </summary>
    ''' <param name="SystemUserID">Of type Guid</param>
    ''' <returns>MemberDO</returns>
    Public Function SelectOneInfo(ByVal SystemUserID As Guid) As Member

        ' The table is named "Member" and receives the rows that match the key. Only row 0 is ever
        ' read from it.
        Dim sqlcedt As New DataTable("Member")
        Dim index As Guid

        index = SystemUserID

        Dim sqlcmd As New StringBuilder

        ' This compact-store query selects DateOfBirth in its raw form, while the SQL Server
        ' queries below convert it to text with style 101.
        sqlcmd.Append("SELECT DISTINCT ")
        sqlcmd.Append("SystemUserID,")
        sqlcmd.Append("FirstName,")
        sqlcmd.Append("MiddleName,")
        sqlcmd.Append("LastName,")
        sqlcmd.Append("UserID,")
        sqlcmd.Append("Gender,")
        sqlcmd.Append("DateOfBirth, ")
        sqlcmd.Append("LastUpdated,")
        sqlcmd.Append("CreateDate")

        sqlcmd.Append(" FROM ")
        sqlcmd.Append("Member")

        sqlcmd.Append(" WHERE ")
        ' The Guid is written into the SQL as a quoted literal in its default hyphenated hex form.
        ' Guid.ToString yields only hex digits and hyphens, so the value cannot break out of the
        ' quotes.
        sqlcmd.Append("SystemUserID = '" & index.ToString & "'")


        ' The Member is created before the query, so a key with no matching row returns a fresh
        ' Member with its defaults instead of Nothing. IsNewMember becomes False only when a row
        ' is found.
        Dim data As New Member()

        Dim daCE As New SqlCeDataAdapter(sqlcmd.ToString, _cnCE)
        Try
            ' Fill opens the compact connection if it is closed and puts it back in the same state
            ' when done.
            daCE.Fill(sqlcedt)

            If sqlcedt.Rows.Count > 0 Then
                data.SystemUserID = CType(sqlcedt.Rows(0)("SystemUserID"), Guid)
                ' Text columns go through GetStringFromDataTable, so a null column becomes an
                ' empty string instead of causing a cast failure.
                data.FirstName = GetStringFromDataTable(sqlcedt.Rows(0), "FirstName")
                data.MiddleName = GetStringFromDataTable(sqlcedt.Rows(0), "MiddleName")
                data.LastName = GetStringFromDataTable(sqlcedt.Rows(0), "LastName")
                data.UserID = GetStringFromDataTable(sqlcedt.Rows(0), "UserID")
                data.Gender = GetStringFromDataTable(sqlcedt.Rows(0), "Gender")
                If Not sqlcedt.Rows(0)("DateOfBirth") Is System.DBNull.Value Then
                    Try
                        ' The raw value is turned into text, parsed with the current culture, and
                        ' stored as that culture's short date string. For example, 1985-03-07 is
                        ' stored as "3/7/1985" under en-US.
                        data.DOB = Date.Parse((sqlcedt.Rows(0)("DateOfBirth"))).ToShortDateString.ToString()
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
                ' Age is still called when DateOfBirth was null; DOB then keeps whatever value a
                ' new Member starts with. The result is converted with CInt.
                data.Age = CInt(Age(data.DOB, Now().ToShortDateString))
                ' LastUpdated may be null, so it is copied only when present. CreateDate has no
                ' null check, and a null there ends in the outer Catch.
                If Not sqlcedt.Rows(0)("LastUpdated") Is System.DBNull.Value Then data.LastUpdated = CDate(sqlcedt.Rows(0)("LastUpdated"))
                data.CreateDate = CDate(sqlcedt.Rows(0)("CreateDate"))
                ' This flags the object as loaded from storage, which separates it from a Member
                ' built for Insert.
                data.IsNewMember = False
            End If

            Return data
        Catch ex As Exception
            ' Failures are rethrown as a plain Exception that carries only the original message
            ' text; no InnerException is attached.
            Throw New Exception("Exception raised in Members.SelectOneInfo :" & ex.Message)
        Finally
            ' Disposing the adapter does not close or dispose the compact connection it was given.
            daCE.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Fills the Member object passed in with the record whose key is passed in.
    ''' </summary>
    ''' <param name="SystemUserID">Of type Guid</param>
    Public Sub SelectOneInfo(ByRef data As Member, ByVal SystemUserID As Guid)

        Dim cmd As New SqlCommand()
        Dim dt As New DataTable("Member")
        cmd.CommandType = CommandType.Text
        Dim index As Guid

        index = SystemUserID

        Dim sql As New System.Text.StringBuilder()

        sql.Append("SELECT DISTINCT ")
        sql.Append("SystemUserID,")
        sql.Append("FirstName,")
        sql.Append("MiddleName,")
        sql.Append("LastName,")
        sql.Append("UserID,")
        sql.Append("Gender,")
        ' Style 101 returns the date as ten characters of mm/dd/yyyy text. For example, 7 March
        ' 1985 arrives as "03/07/1985" instead of a Date.
        sql.Append("Convert(nCHAR(10), DateOfBirth, 101) as DateOfBirth, ")
        sql.Append("LastUpdated,")
        sql.Append("CreateDate")

        sql.Append(" From ")
        sql.Append("[dbo].[Member]")

        sql.Append(" WHERE ")
        ' The key is sent as a parameter, not pasted into the SQL text as in the compact-store
        ' version.
        sql.Append("SystemUserID = @SystemUserID  ")
        cmd.CommandText = sql.ToString()

        Dim da As New SqlDataAdapter(cmd)
        ' The adapter reads the command's connection at Fill time, so assigning it after the
        ' adapter was built still works.
        cmd.Connection = _cn


        Try
            ' This SqlParameter overload sets the type to UniqueIdentifier, the size to 16 bytes,
            ' input direction, not nullable, precision and scale of 0, no source column, and the
            ' Guid as the value.
            cmd.Parameters.Add(New SqlParameter("@SystemUserID", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, SystemUserID))
            ' The connection is opened explicitly, so Fill leaves it open; the Finally block is
            ' what closes it.
            _cn.Open()

            da.Fill(dt)

            ' When nothing matches, the passed object is left untouched and keeps any values it
            ' already had. When a row matches, its fields are overwritten in place.
            If dt.Rows.Count > 0 Then
                data.SystemUserID = CType(dt.Rows(0)("SystemUserID"), Guid)
                data.FirstName = GetStringFromDataTable(dt.Rows(0), "FirstName")
                data.MiddleName = GetStringFromDataTable(dt.Rows(0), "MiddleName")
                data.LastName = GetStringFromDataTable(dt.Rows(0), "LastName")
                data.UserID = GetStringFromDataTable(dt.Rows(0), "UserID")
                data.Gender = GetStringFromDataTable(dt.Rows(0), "Gender")
                If Not dt.Rows(0)("DateOfBirth") Is System.DBNull.Value Then
                    ' The mm/dd/yyyy text from the query is converted with CDate, which parses
                    ' using the current culture.
                    data.DOB = CDate(dt.Rows(0)("DateOfBirth").ToString)
                End If
                data.Age = CInt(Age(data.DOB, Now().ToShortDateString))
                If Not dt.Rows(0)("LastUpdated") Is System.DBNull.Value Then data.LastUpdated = CDate(dt.Rows(0)("LastUpdated"))
                data.CreateDate = CDate(dt.Rows(0)("CreateDate"))
            End If

        Catch ex As Exception
            ' Unlike the compact-store lookup, this wraps the original failure as InnerException,
            ' so the stack trace is kept.
            Throw New Exception("An exception has been raised in Monstarillo.PersistBase Member::SelectOne.", ex)
        Finally
            ' Close runs on success and failure alike. Calling Close on a connection that never
            ' opened does nothing.
            _cn.Close()
            cmd.Dispose()
            da.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the named column as a string. A DBNull column gives an empty string, and any value
    ''' CType cannot turn into a String also gives an empty string. A column name missing from the
    ''' row throws from dr(sColumn) on the null test, because that test sits outside the Try.
    ''' </summary>
    Public Function GetStringFromDataTable(ByVal dr As DataRow, ByVal sColumn As String) As String
        Dim sReturn As String = String.Empty
        If dr(sColumn) Is DBNull.Value Then
            sReturn = String.Empty
        Else
            Try
                sReturn = CType(dr(sColumn), String)
            Catch ex As Exception
                sReturn = String.Empty
            End Try
        End If
        Return sReturn
    End Function

    ''' <summary>
    ''' Returns with an DataTable object filled with the record whose key is passed in.
    ''' </summary>
    ''' <param name="SystemUserID">Of type Guid</param>
    ''' <returns>DataTable</returns>
    Public Function SelectOneDataTable(ByVal SystemUserID As Guid) As DataTable

        ' Returns the matching rows as a disconnected DataTable. With no match, the table has its
        ' columns but zero rows.
        Dim cmd As New SqlCommand()
        Dim dt As New DataTable("Member")
        cmd.CommandType = CommandType.Text
        Dim da As New SqlDataAdapter(cmd)
        Dim index As Guid


        index = SystemUserID

        Dim sql As New System.Text.StringBuilder()

        sql.Append("SELECT DISTINCT ")
        sql.Append("SystemUserID,")
        sql.Append("FirstName,")
        sql.Append("MiddleName,")
        sql.Append("LastName,")
        sql.Append("UserID,")
        sql.Append("Gender,")
        ' DateOfBirth comes back as mm/dd/yyyy text here too, so the table's column holds strings,
        ' not dates.
        sql.Append("Convert(nCHAR(10), DateOfBirth, 101) as DateOfBirth, ")
        sql.Append("LastUpdated,")
        sql.Append("CreateDate")

        sql.Append(" From ")
        sql.Append("[dbo].[Member]")

        sql.Append(" WHERE ")
        sql.Append("SystemUserID = @SystemUserID  ")

        cmd.CommandText = sql.ToString()
        cmd.Connection = _cn


        Try
            ' The copy of the key in index is what gets bound here. It holds the same value as
            ' SystemUserID.
            cmd.Parameters.Add(New SqlParameter("@SystemUserID", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, index))
            _cn.Open()

            da.Fill(dt)

            ' Finally still runs before the caller receives the table. Closing the connection does
            ' not affect the table, because Fill has already copied the rows into it.
            Return dt
        Catch ex As Exception
            Throw New Exception("An exception has been raised in Monstarillo.PersistBase Member::SelectOne_DataTable.", ex)
        Finally
            _cn.Close()
            cmd.Dispose()
            da.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns a SqlDataReader object with the record whose key is passed in.
    ''' </summary>
    ''' <param name="SystemUserID">Of type Guid</param>
    ''' <returns>SqlDataReader</returns>
    Public Function SelectOneDataReader(ByVal SystemUserID As Guid) As SqlDataReader

        ' Returns a live reader over the matching row, still tied to _cn.
        Dim cmd As New SqlCommand()
        cmd.CommandType = CommandType.Text
        Dim index As Guid


        index = SystemUserID

        Dim sql As New System.Text.StringBuilder()

        sql.Append("SELECT DISTINCT ")
        sql.Append("SystemUserID,")
        sql.Append("FirstName,")
        sql.Append("MiddleName,")
        sql.Append("LastName,")
        sql.Append("UserID,")
        sql.Append("Gender,")
        sql.Append("Convert(nCHAR(10), DateOfBirth, 101) as DateOfBirth, ")
        sql.Append("LastUpdated,")
        sql.Append("CreateDate")

        sql.Append(" From ")
        sql.Append("[dbo].[Member]")

        sql.Append(" WHERE ")
        sql.Append("SystemUserID = @SystemUserID  ")

        cmd.CommandText = sql.ToString()
        cmd.Connection = _cn


        Dim dr As SqlDataReader

        Try
            cmd.Parameters.Add(New SqlParameter("@SystemUserID", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, index))
            ' The connection is opened only when closed and is never closed here, because the
            ' reader needs it open while the caller reads. ExecuteReader gets no
            ' CommandBehavior.CloseConnection, so the caller must close both the reader and _cn,
            ' and the other _cn methods cannot run until then.
            If _cn.State = ConnectionState.Closed Then _cn.Open()

            dr = cmd.ExecuteReader()
            Return dr
        Catch ex As Exception
            Throw New Exception("An exception has been raised in Monstarillo.PersistBase Member::SelectOne_DataReader.", ex)
        Finally
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns with an MemberCollection object filled with all the records in the Member table.
    ''' </summary>
    ''' <returns>MemberCollection</returns>
    Public Function SelectAllInfoCollection() As MemberCollection

        ' Loads every row of the table into a new MemberCollection, one Member per row.
        Dim data As Member
        Dim cmd As New SqlCommand()
        Dim dt As New DataTable("Member")
        cmd.CommandType = CommandType.Text
        Dim dc As New MemberCollection()

        Dim sql As New System.Text.StringBuilder()

        ' These are the same columns as the single-row queries but with no WHERE clause, so every
        ' row is returned.
        sql.Append("SELECT DISTINCT ")
        sql.Append("SystemUserID,")
        sql.Append("FirstName,")
        sql.Append("MiddleName,")
        sql.Append("LastName,")
        sql.Append("UserID,")
        sql.Append("Gender,")
        sql.Append("Convert(nCHAR(10), DateOfBirth, 101) as DateOfBirth, ")
        sql.Append("LastUpdated,")
        sql.Append("CreateDate")

        sql.Append(" From ")
        sql.Append("[dbo].[Member]")

        cmd.CommandText = sql.ToString()
        Dim da As New SqlDataAdapter(cmd)
        cmd.Connection = _cn

        Try
            _cn.Open()
            da.Fill(dt)

            For Each dr As DataRow In dt.Rows
                ' A new Member is created on each pass, so the entries in the collection never
                ' share an object.
                data = New Member
                data.SystemUserID = CType(dr("SystemUserID"), Guid)
                ' The text columns are cast directly here instead of going through
                ' GetStringFromDataTable. A null name, user ID or gender therefore fails the cast
                ' and aborts the whole load through the outer Catch.
                data.FirstName = CType(dr("FirstName"), String)
                data.MiddleName = CType(dr("MiddleName"), String)
                data.LastName = CType(dr("LastName"), String)
                data.UserID = CType(dr("UserID"), String)
                data.Gender = CType(dr("Gender"), String)
                ' A failed date conversion, such as a null DateOfBirth, is ignored, and DOB keeps
                ' the Member's default.
                Try
                    data.DOB = CDate(dr("DateOfBirth")).ToString
                Catch ex As Exception
                End Try
                Try
                    ' If Age fails, the member's age is set to 0 and the load continues.
                    data.Age = CInt(Age(data.DOB, Now().ToShortDateString))
                Catch ex As Exception
                    data.Age = 0
                End Try
                If Not dr("LastUpdated") Is System.DBNull.Value Then data.LastUpdated = CDate(dr("LastUpdated"))
                data.CreateDate = CDate(dr("CreateDate"))
                dc.Add(data)
            Next

            ' Finally still closes _cn and disposes the command and adapter before the collection
            ' reaches the caller.
            Return dc
        Catch ex As Exception
            Throw New Exception("An exception has been raised in Monstarillo.PersistBase Member::SelectAll.", ex)
        Finally
            _cn.Close()
            cmd.Dispose()
            da.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns with an MemberCollection object filled with all the records in the Member table.
    ''' </summary>
    Public Sub SelectAllInfoCollection(ByRef dataCollection As MemberCollection)

        ' Appends to the caller's collection instead of creating a new one, so items already in it
        ' remain. If a row fails partway through, the members added before it stay in the
        ' collection.
        Dim data As Member
        Dim cmd As New SqlCommand()
        Dim dt As New DataTable("Member")
        cmd.CommandType = CommandType.Text

        Dim sql As New System.Text.StringBuilder()

        sql.Append("SELECT DISTINCT ")
        sql.Append("SystemUserID,")
        sql.Append("FirstName,")
        sql.Append("MiddleName,")
        sql.Append("LastName,")
        sql.Append("UserID,")
        sql.Append("Gender,")
        sql.Append("Convert(nCHAR(10), DateOfBirth, 101) as DateOfBirth, ")
        sql.Append("LastUpdated,")
        sql.Append("CreateDate")

        sql.Append(" From ")
        sql.Append("[dbo].[Member]")

        cmd.CommandText = sql.ToString()
        Dim da As New SqlDataAdapter(cmd)
        cmd.Connection = _cn

        Try
            _cn.Open()
            da.Fill(dt)

            For Each dr As DataRow In dt.Rows
                data = New Member
                data.SystemUserID = CType(dr("SystemUserID"), Guid)
                data.FirstName = CType(dr("FirstName"), String)
                data.MiddleName = CType(dr("MiddleName"), String)
                data.LastName = CType(dr("LastName"), String)
                data.UserID = CType(dr("UserID"), String)
                data.Gender = CType(dr("Gender"), String)
                ' This version has no Try around the date, so one null or unparsable DateOfBirth
                ' aborts the load, and Age is also not guarded.
                data.DOB = CDate(dr("DateOfBirth")).ToString
                data.Age = CInt(Age(data.DOB, Now().ToShortDateString))
                If Not dr("LastUpdated") Is System.DBNull.Value Then data.LastUpdated = CDate(dr("LastUpdated"))
                data.CreateDate = CDate(dr("CreateDate"))
                dataCollection.Add(data)
            Next
        Catch ex As Exception
            Throw New Exception("An exception has been raised in Monstarillo.PersistBase Member::SelectAll", ex)
        Finally
            _cn.Close()
            cmd.Dispose()
            da.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Returns with an DataTable object filled with all the records in the Member table.
    ''' </summary>
    ''' <returns>DataTable</returns>
    Public Function SelectAllDataTable() As DataTable

        ' Returns the whole table as a disconnected DataTable, with DateOfBirth as mm/dd/yyyy
        ' text.
        Dim cmd As New SqlCommand()
        Dim dt As New DataTable("Member")
        cmd.CommandType = CommandType.Text
        Dim da As New SqlDataAdapter(cmd)

        Dim sql As New System.Text.StringBuilder()

        sql.Append("SELECT DISTINCT ")
        sql.Append("SystemUserID,")
        sql.Append("FirstName,")
        sql.Append("MiddleName,")
        sql.Append("LastName,")
        sql.Append("UserID,")
        sql.Append("Gender,")
        sql.Append("Convert(nCHAR(10), DateOfBirth, 101) as DateOfBirth, ")
        sql.Append("LastUpdated,")
        sql.Append("CreateDate")

        sql.Append(" From ")
        sql.Append("[dbo].[Member]")

        cmd.CommandText = sql.ToString()
        cmd.Connection = _cn

        Try
            _cn.Open()
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            Throw New Exception("An exception has been raised in Monstarillo.PersistBase Member::SelectAll_DataTable", ex)
        Finally
            _cn.Close()
            cmd.Dispose()
            da.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns with an SqlDataReader object filled with all the records in the Member table.
    ''' </summary>
    ''' <returns>SqlDataReader</returns>
    Public Function SelectAllDataReader() As SqlDataReader

        ' The caller must close the returned reader and then _cn, under the same rules as
        ' SelectOneDataReader.
        Dim cmd As New SqlCommand()
        cmd.CommandType = CommandType.Text

        cmd.Connection = _cn
        Dim dr As SqlDataReader

        Dim sql As New System.Text.StringBuilder()

        sql.Append("SELECT DISTINCT ")
        sql.Append("SystemUserID,")
        sql.Append("FirstName,")
        sql.Append("MiddleName,")
        sql.Append("LastName,")
        sql.Append("UserID,")
        sql.Append("Gender,")
        sql.Append("Convert(nCHAR(10), DateOfBirth, 101) as DateOfBirth, ")
        sql.Append("LastUpdated,")
        sql.Append("CreateDate")

        sql.Append(" From ")
        sql.Append("[dbo].[Member]")

        cmd.CommandText = sql.ToString()

        Try
            ' The connection stays open after this call so the reader can be read.
            If _cn.State = ConnectionState.Closed Then _cn.Open()
            dr = cmd.ExecuteReader()
            Return dr
        Catch ex As Exception
            Throw New Exception("An exception has been raised in Monstarillo.PersistBase Member::SelectAll_DataReader", ex)
        Finally
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns with an MemberCollection object filled with selected records.
    ''' </summary>
    ''' <param name="whereClause">String</param>
    ''' <returns>MemberCollection</returns>
    Public Function SelectWhereInfoCollection(ByVal whereClause As String) As MemberCollection

        ' Loads the members that match a caller-written filter into a new MemberCollection.
        Dim data As Member
        Dim cmd As New SqlCommand()
        Dim dt As New DataTable("Member")
        cmd.CommandType = CommandType.Text
        Dim dc As New MemberCollection()

        Dim sql As New System.Text.StringBuilder()

        sql.Append("SELECT DISTINCT ")
        sql.Append("SystemUserID,")
        sql.Append("FirstName,")
        sql.Append("MiddleName,")
        sql.Append("LastName,")
        sql.Append("UserID,")
        sql.Append("Gender,")
        sql.Append("Convert(nCHAR(10), DateOfBirth, 101) as DateOfBirth, ")
        sql.Append("LastUpdated,")
        sql.Append("CreateDate")

        sql.Append(" From ")
        sql.Append("[dbo].[Member]")

        ' The clause is appended as raw SQL after WHERE. It must be a complete condition over the
        ' selected columns, for example "LastName = 'Smith'". Quoting inside it is the caller's
        ' job, and an empty string leaves a bare WHERE that the server rejects.
        sql.Append(" WHERE " & whereClause)

        cmd.CommandText = sql.ToString()
        Dim da As New SqlDataAdapter(cmd)
        cmd.Connection = _cn

        Try
            cmd.Parameters.Add(New SqlParameter("@WhereClause", SqlDbType.VarChar, 500, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(whereClause.ToString(), String)))
            _cn.Open()

            da.Fill(dt)

            For Each dr As DataRow In dt.Rows
                data = New Member
                data.SystemUserID = CType(dr("SystemUserID"), Guid)
                data.FirstName = CType(dr("FirstName"), String)
                data.MiddleName = CType(dr("MiddleName"), String)
                data.LastName = CType(dr("LastName"), String)
                data.UserID = CType(dr("UserID"), String)
                data.Gender = CType(dr("Gender"), String)
                ' Neither the date conversion nor Age is wrapped in a Try here, so one bad
                ' DateOfBirth makes the whole call throw.
                data.DOB = CDate(dr("DateOfBirth")).ToString
                data.Age = CInt(Age(data.DOB, Now().ToShortDateString))
                If Not dr("LastUpdated") Is System.DBNull.Value Then data.LastUpdated = CDate(dr("LastUpdated"))
                data.CreateDate = CDate(dr("CreateDate"))
                dc.Add(data)
            Next

            ' Finally closes _cn before the collection is returned.
            Return dc
        Catch ex As Exception
            Throw New Exception("An exception has been raised in Monstarillo.PersistBase Member::SelectWhere.", ex)
        Finally
            _cn.Close()
            cmd.Dispose()
            da.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns with an MemberCollection object filled with selected records.
    ''' </summary>
    ''' <param name="whereClause">String</param>
    Public Sub SelectWhereInfoCollection(ByRef dataCollection As MemberCollection, ByVal whereClause As String)

        ' Appends the matching members to the caller's collection. Members added before a failing
        ' row stay in it.
        Dim data As Member
        Dim cmd As New SqlCommand()
        Dim dt As New DataTable("Member")
        cmd.CommandType = CommandType.Text

        Dim sql As New System.Text.StringBuilder()

        sql.Append("SELECT DISTINCT ")
        sql.Append("SystemUserID,")
        sql.Append("FirstName,")
        sql.Append("MiddleName,")
        sql.Append("LastName,")
        sql.Append("UserID,")
        sql.Append("Gender,")
        sql.Append("Convert(nCHAR(10), DateOfBirth, 101) as DateOfBirth, ")
        sql.Append("LastUpdated,")
        sql.Append("CreateDate")

        sql.Append(" From ")
        sql.Append("[dbo].[Member]")

        sql.Append(" WHERE " & whereClause)

        cmd.CommandText = sql.ToString()
        Dim da As New SqlDataAdapter(cmd)
        cmd.Connection = _cn

        Try
            cmd.Parameters.Add(New SqlParameter("@WhereClause", SqlDbType.VarChar, 500, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(whereClause.ToString(), String)))
            _cn.Open()

            da.Fill(dt)

            For Each dr As DataRow In dt.Rows
                data = New Member
                data.SystemUserID = CType(dr("SystemUserID"), Guid)
                data.FirstName = CType(dr("FirstName"), String)
                data.MiddleName = CType(dr("MiddleName"), String)
                data.LastName = CType(dr("LastName"), String)
                data.UserID = CType(dr("UserID"), String)
                data.Gender = CType(dr("Gender"), String)
                Try
                    ' Date failures are ignored here, but the Age call after it has no guard, so
                    ' its failure still aborts the load.
                    data.DOB = CDate(dr("DateOfBirth")).ToString
                Catch ex As Exception
                End Try
                data.Age = CInt(Age(data.DOB, Now().ToShortDateString))
                If Not dr("LastUpdated") Is System.DBNull.Value Then data.LastUpdated = CDate(dr("LastUpdated"))
                data.CreateDate = CDate(dr("CreateDate"))
                dataCollection.Add(data)
            Next
        Catch ex As Exception
            Throw New Exception("An exception has been raised in Monstarillo.PersistBase Member::SelectWhere.", ex)
        Finally
            _cn.Close()
            cmd.Dispose()
            da.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Returns with an DataTable object filled with selected records.
    ''' </summary>
    ''' <param name="whereClause">String</param>
    ''' <returns>DataTable</returns>
    Public Function SelectWhereDataTable(ByVal whereClause As String) As DataTable
        ' Runs against the compact store and returns raw DataTable rows; DateOfBirth is not
        ' converted to text here.
        Dim sqlcedt As New DataTable("Member")
        Dim sqlcmd As New StringBuilder
        sqlcmd.Append("Select DISTINCT ")
        ' The key and timestamp columns are qualified with Member because the optional join brings
        ' in SurveyData, which has a SystemUserID column and may have timestamp columns with the
        ' same names.
        sqlcmd.Append("Member.SystemUserID,")
        sqlcmd.Append("FirstName,")
        sqlcmd.Append("MiddleName,")
        sqlcmd.Append("LastName,")
        sqlcmd.Append("UserID,")
        sqlcmd.Append("Gender,")
        sqlcmd.Append("DateOfBirth,")
        sqlcmd.Append("Member.LastUpdated,")
        sqlcmd.Append("Member.CreateDate")
        sqlcmd.Append(" FROM MEMBER")
        ' The join is added only when the clause text contains "RecordID". String.IndexOf is
        ' case-sensitive regardless of Option Compare Text, so "recordid" would not add it. For
        ' example, "RecordID = 5" lets the condition refer to SurveyData columns.
        If whereClause.IndexOf("RecordID") >= 0 Then
            sqlcmd.Append("  LEFT OUTER JOIN SurveyData on Member.SystemUserID = SurveyData.SystemUserID ")
        End If
        ' An empty clause returns every member. A Nothing clause throws at IndexOf, before the Try
        ' block, so that failure goes straight to the caller.
        If whereClause.Length > 0 Then sqlcmd.Append(" WHERE " & whereClause)

        Dim sqlceda As New SqlCeDataAdapter(sqlcmd.ToString, _cnCE)
        Try
            sqlceda.Fill(sqlcedt)
            Return sqlcedt
        Catch ex As Exception
            ' On failure the user sees a message box and the method does not throw. Execution then
            ' reaches the final Return with a table that is empty or partly filled.
            MsgBox("Unable to save the Respondent Information. Exception raised in Members.SelectWhereDataTable: " & ex.Message, MsgBoxStyle.OkOnly, "Unable to Save Respondent Data")
        Finally
            sqlceda.Dispose()
        End Try
        Return sqlcedt
    End Function

    ''' <summary>
    ''' Inserts a record into the Member table.
    ''' </summary>
    ''' <param name="data">An DO populated with the record data.</param>
    ''' <returns>Boolean</returns>
    Public Function Insert(ByRef data As Member) As Boolean

        ' Builds an INSERT with the values written into the SQL text and runs it on the compact
        ' connection.
        Dim sqlcmd As New StringBuilder
        sqlcmd.Append("INSERT Member ")
        sqlcmd.Append("( ")
        sqlcmd.Append("[SystemUserID],")
        sqlcmd.Append("[FirstName],")
        sqlcmd.Append("[MiddleName],")
        sqlcmd.Append("[LastName],")
        sqlcmd.Append("[UserID],")
        sqlcmd.Append("[Gender],")
        sqlcmd.Append("[DateOfBirth],")
        sqlcmd.Append("[CreateDate]")
        sqlcmd.Append(")")

        sqlcmd.Append(" VALUES ")
        sqlcmd.Append("( ")
        ' The Guid key is inserted as a quoted literal, so the caller must set SystemUserID before
        ' calling.
        sqlcmd.Append("'" & data.SystemUserID.ToString & "', ")
        ' Single quotes are doubled so names keep them as data. For example, O'Brien becomes
        ' 'O''Brien'.
        sqlcmd.Append("'" & Replace(data.FirstName, "'", "''") & "', ")
        sqlcmd.Append("'" & Replace(data.MiddleName, "'", "''") & "', ")
        sqlcmd.Append("'" & Replace(data.LastName, "'", "''") & "', ")
        sqlcmd.Append("'" & Replace(data.UserID, "'", "''") & "', ")
        sqlcmd.Append("'" & Replace(data.Gender, "'", "''") & "', ")
        ' An empty DOB is stored as NULL. Any other DOB is parsed with the current culture and
        ' written in the sortable "s" format, so "3/7/1985" under en-US becomes
        ' '1985-03-07T00:00:00', an ISO 8601 form that does not depend on culture.
        If data.DOB = String.Empty Then
            sqlcmd.Append("NULL,")
        Else
            sqlcmd.Append("'" & Date.Parse(data.DOB).ToString("s") & "', ")
        End If
        ' CreateDate comes from the database clock through getdate(). LastUpdated is not listed,
        ' so the new row gets that column's default.
        sqlcmd.Append("getdate() ")
        sqlcmd.Append(")")

        Dim sqlcecmd As New SqlCeCommand(sqlcmd.ToString, _cnCE)

        Try
            ' The compact connection must already be open here. The method either returns True or
            ' throws; it never returns False.
            sqlcecmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Throw New Exception("Exception raised in Members.Insert :" & ex.Message)
        Finally
            sqlcecmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Updates a record in the Member table.
    ''' </summary>
    ''' <param name="data">An DO populated with the record data.</param>
    ''' <returns>Boolean</returns>
    Public Function Update(ByRef data As Member) As Boolean

        ' Rewrites every editable column of the row whose key matches data.SystemUserID.
        Dim sqlcmd As New StringBuilder
        sqlcmd.Append("UPDATE Member ")
        sqlcmd.Append("Set ")
        sqlcmd.Append("[FirstName] = '" & Replace(data.FirstName, "'", "''") & "', ")
        sqlcmd.Append("[MiddleName] = '" & Replace(data.MiddleName, "'", "''") & "', ")
        sqlcmd.Append("[LastName] = '" & Replace(data.LastName, "'", "''") & "', ")
        sqlcmd.Append("[UserID] = '" & Replace(data.UserID, "'", "''") & "', ")
        sqlcmd.Append("[Gender] = '" & Replace(data.Gender, "'", "''") & "', ")
        ' Same date rule as Insert: an empty DOB clears the column to NULL, and otherwise the
        ' parsed date is written in "s" format.
        If data.DOB = String.Empty Then
            sqlcmd.Append("[DateOfBirth] = NULL,")
        Else
            sqlcmd.Append("[DateOfBirth] = '" & Date.Parse(data.DOB).ToString("s") & "', ")
        End If

        ' Only LastUpdated is stamped from the database clock. CreateDate and the key are left
        ' unchanged.
        sqlcmd.Append("[LastUpdated] = getdate() ")
        sqlcmd.Append(" WHERE ")
        ' If no row has this key, nothing changes and the method still returns True.
        sqlcmd.Append("SystemUserID = '" & data.SystemUserID.ToString & "' ")

        Dim sqlcecmd As New SqlCeCommand(sqlcmd.ToString, _cnCE)

        Try
            sqlcecmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Throw New Exception("Exception raised in Members.Update :" & ex.Message)
        Finally
            sqlcecmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Deletes a record from the Member table by a composite primary key.
    ''' </summary>
    ''' <param name="SystemUserID">Of type Guid</param>
    ''' <returns>Boolean</returns>
    Public Function Delete(ByVal SystemUserID As Guid) As Boolean

        ' Deletes by key through _cn, which must be closed on entry because this method opens it.
        Dim cmd As New SqlCommand()
        Dim da As SqlDataAdapter
        cmd.CommandType = CommandType.Text

        Dim sql As New System.Text.StringBuilder()
        da = New SqlDataAdapter(cmd)

        sql.Append("DELETE from [dbo].[Member] ")
        sql.Append(" WHERE ")
        sql.Append("SystemUserID = @SystemUserID  ")

        cmd.CommandText = sql.ToString()

        ' The key is wrapped in a SqlGuid and bound as a UniqueIdentifier parameter.
        Dim _SystemUserID As New SqlTypes.SqlGuid(SystemUserID)

        cmd.Connection = _cn


        Try
            cmd.Parameters.Add(New SqlParameter("@SystemUserID", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _SystemUserID))
            _cn.Open()

            ' ExecuteNonQuery reports how many rows were deleted, but the result below does not
            ' depend on that count.
            Dim rowCount As Integer = cmd.ExecuteNonQuery()

            ' Returns True whether or not any row matched. Failures surface only as exceptions.
            Return True
        Catch ex As Exception
            Throw New Exception("An exception has been raised in Monstarillo.PersistBase Member::Delete", ex)
        Finally
            ' _cn is closed even if the delete fails.
            _cn.Close()
            cmd.Dispose()
        End Try
    End Function


    '''<param name="transaction">A valid SqlTransaction</param>
    ''' <param name="SystemUserID">Of type Guid</param>
    ''' <returns>Boolean</returns>
    Public Shared Function Delete(ByVal transaction As SqlTransaction, ByVal SystemUserID As Guid) As Boolean

        ' Deletes by key inside a transaction owned by the caller, so the deletion commits or
        ' rolls back together with the caller's other work.
        Dim cmd As New SqlCommand()
        Dim da As SqlDataAdapter
        cmd.CommandType = CommandType.Text

        Dim sql As New System.Text.StringBuilder()
        da = New SqlDataAdapter(cmd)

        sql.Append("DELETE from [dbo].[Member] ")
        sql.Append(" WHERE ")
        sql.Append("SystemUserID = @SystemUserID  ")

        cmd.CommandText = sql.ToString()

        Dim _SystemUserID As New SqlTypes.SqlGuid(SystemUserID)

        ' The command runs on the transaction's own connection, which must be open. SqlClient
        ' rejects a command on a connection with a pending transaction unless the command is
        ' enlisted, which is why Transaction is set on the next line.
        cmd.Connection = transaction.Connection
        cmd.Transaction = transaction


        Try
            cmd.Parameters.Add(New SqlParameter("@SystemUserID", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, SystemUserID))

            ' The connection is not opened or closed here, and the transaction is neither
            ' committed nor rolled back. Both stay with the caller.
            Dim rowCount As Integer = cmd.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            Throw New Exception("An exception has been raised in Monstarillo.PersistBase Member::Delete", ex)
        Finally
            ' Only the command is disposed, so the transaction and its connection remain usable
            ' for further commands.
            cmd.Dispose()
        End Try
    End Function

End Class
