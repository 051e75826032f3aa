' Holds one member's identity and profile fields and fills them from the Member table, either by
' user ID or by system GUID, or checks whether a user ID is already present. Both load methods
' first reset every field and then copy columns from each returned row, so after a call Loaded
' tells whether any row matched. Initialize sets the blank state of a member not yet stored, with
' IsNewMember True. Queries are built as text and run through ExecuteSQLReturnDataReader, and each
' reader is closed afterwards with close errors ignored. Option Compare Text makes string =
' comparisons case-insensitive.
Option Compare Text
Option Strict On

Imports System.Data.SqlServerCe

Public Class Member
    Private gSystemUserID As Guid
    Private sFirstName As String
    Private sMiddleName As String
    Private sLastName As String
    Private sUserID As String
    ''' <summary>
    ''' Date of birth is kept as the column's text, and Age is derived from it only at load time.
    ''' </summary>
    Private sDOB As String
    Private sGender As String
    Private iAge As Integer

    ''' <summary>
    ''' Only Initialize, and so New, sets this True; both load methods set it False even when no row
    ''' matches.
    ''' </summary>
    Private bIsNewMember As Boolean = True
    Private dteLastUpdated As Date
    Private dteCreateDate As Date
    Private bLoaded As Boolean = False

    Private bLoadErrorEncountered As Boolean = False
    Private sLoadErrorMessage As String = String.Empty

#Region "Properties"
    Public Property SystemUserID() As Guid
        Get
            Return gSystemUserID
        End Get
        Set(ByVal Value As Guid)
            gSystemUserID = Value
        End Set
    End Property

    Public Property FirstName() As String
        Get
            Return sFirstName
        End Get
        Set(ByVal Value As String)
            sFirstName = Value
        End Set
    End Property

    Public Property MiddleName() As String
        Get
            Return sMiddleName
        End Get
        Set(ByVal Value As String)
            sMiddleName = Value
        End Set
    End Property

    Public Property LastName() As String
        Get
            Return sLastName
        End Get
        Set(ByVal Value As String)
            sLastName = Value
        End Set
    End Property

    Public Property DOB() As String
        Get
            Return sDOB
        End Get
        Set(ByVal Value As String)
            sDOB = Value
        End Set
    End Property

    Public Property UserID() As String
        Get
            Return sUserID
        End Get
        Set(ByVal Value As String)
            sUserID = Value
        End Set
    End Property

    Public Property Gender() As String
        Get
            Return sGender
        End Get
        Set(ByVal Value As String)
            sGender = Value
        End Set
    End Property

    Public Property Age() As Integer
        Get
            Return iAge
        End Get
        Set(ByVal Value As Integer)
            iAge = Value
        End Set
    End Property

    Public Property IsNewMember() As Boolean
        Get
            Return bIsNewMember
        End Get
        Set(ByVal Value As Boolean)
            bIsNewMember = Value
        End Set
    End Property

    Public Property LastUpdated() As Date
        Get
            Return dteLastUpdated
        End Get
        Set(ByVal Value As Date)
            dteLastUpdated = Value
        End Set
    End Property

    Public Property CreateDate() As Date
        Get
            Return dteCreateDate
        End Get
        Set(ByVal Value As Date)
            dteCreateDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Reset to False at the start of each load and by Initialize, then set True inside the read
    ''' loop once a row has been copied.
    ''' </summary>
    ReadOnly Property Loaded() As Boolean
        Get
            Return bLoaded
        End Get
    End Property

    Friend ReadOnly Property LoadErrorEncountered() As Boolean
        Get
            Return bLoadErrorEncountered
        End Get
    End Property

    Friend ReadOnly Property LoadErrorMessage() As String
        Get
            Return sLoadErrorMessage
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Returns True if at least one Member row has this UserID. A blank or all-whitespace UserID
    ''' returns False without querying, and a Nothing UserID throws at Trim.
    ''' </summary>
    Public Function Exists(ByVal UserID As String, ByVal DataSource As String) As Boolean
        Dim sSQL As String = String.Empty
        Dim oReader As SqlCeDataReader

        Exists = False

        If UserID.Trim() = String.Empty Then
            Exists = False
            Exit Function
        End If

        ' Single quotes are doubled so the value stays inside the SQL string literal, e.g. O'Neil
        ' is sent as 'O''Neil'.
        sSQL = "SELECT SystemUserID FROM Member WHERE UserID = '" & UserID.Replace("'", "''") & "'"

        oReader = ExecuteSQLReturnDataReader(sSQL)
        ' Only the existence of a first row matters, so the loop stops after one Read.
        While oReader.Read()
            Exists = True
            Exit While
        End While

        ' Failures while closing are swallowed so they cannot change the result already decided.
        Try
            oReader.Close()
            oReader.Dispose()
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Fields are cleared first, so a miss leaves an empty member with Loaded False. If several
    ''' rows match, the last one read wins because each row overwrites the fields.
    ''' </summary>
    Public Sub LoadByUserID(ByVal UserID As String, ByVal DataSource As String)
        Dim sSQL As String = String.Empty
        Dim oReader As SqlCeDataReader

        gSystemUserID = Nothing
        sFirstName = String.Empty
        sMiddleName = String.Empty
        sLastName = String.Empty
        sUserID = String.Empty
        sDOB = String.Empty
        sGender = String.Empty
        iAge = 0

        ' Unlike Initialize, the load methods leave IsNewMember False whether or not a row is
        ' found.
        bIsNewMember = False

        dteLastUpdated = Nothing
        dteCreateDate = Nothing

        bLoaded = False

        sSQL = "SELECT * FROM Member WHERE UserID = '" & UserID.Replace("'", "''") & "'"

        oReader = ExecuteSQLReturnDataReader(sSQL)
        While oReader.Read()
            gSystemUserID = CType(oReader("SystemUserID"), Guid)
            ' IIf swaps DBNull for an empty string before CStr, which cannot convert DBNull.
            sFirstName = CStr(IIf(IsDBNull(oReader("FirstName")), "", oReader("FirstName")))
            sMiddleName = CStr(IIf(IsDBNull(oReader("MiddleName")), "", oReader("MiddleName")))
            sLastName = CStr(IIf(IsDBNull(oReader("LastName")), "", oReader("LastName")))
            sUserID = CStr(IIf(IsDBNull(oReader("UserID")), "", oReader("UserID")))
            sDOB = CStr(IIf(IsDBNull(oReader("DateOfBirth")), "", oReader("DateofBirth")))
            sGender = CStr(IIf(IsDBNull(oReader("Gender")), "", oReader("Gender")))
            ' Age comes from the stored date-of-birth text and today's date formatted as a short
            ' date in the current culture.
            iAge = CInt(modMain.Age(sDOB, Now().ToShortDateString()))

            bIsNewMember = False

            ' A DBNull or unconvertible value makes CDate throw. The date then falls back to
            ' Nothing, which for Date is 1/1/0001.
            Try
                dteLastUpdated = CDate(oReader("LastUpdated"))
            Catch ex As Exception
                dteLastUpdated = Nothing
            End Try

            Try
                dteCreateDate = CDate(oReader("CreateDate"))
            Catch ex As Exception
                dteCreateDate = Nothing
            End Try

            bLoaded = True
        End While

        Try
            oReader.Close()
            oReader.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Follows the same reset-then-fill steps as LoadByUserID, but matches on the GUID key given as
    ''' text.
    ''' </summary>
    Public Sub LoadBySystemUserID(ByVal SystemUserID As String, ByVal DataSource As String)
        Dim sSQL As String = String.Empty
        Dim oReader As SqlCeDataReader

        gSystemUserID = Nothing
        sFirstName = String.Empty
        sMiddleName = String.Empty
        sLastName = String.Empty
        sUserID = String.Empty
        sDOB = String.Empty
        sGender = String.Empty
        iAge = 0

        bIsNewMember = False

        dteLastUpdated = Nothing
        dteCreateDate = Nothing

        bLoaded = False

        ' The GUID column is converted to its hyphenated text form, 32 hex digits plus 4 hyphens =
        ' 36 characters, so it can be compared with the trimmed argument.
        sSQL = "SELECT * FROM Member WHERE CONVERT(nvarchar(36), SystemUserID) = '" & SystemUserID.Trim().Replace("'", "''") & "'"

        oReader = ExecuteSQLReturnDataReader(sSQL)
        While oReader.Read()
            gSystemUserID = CType(oReader("SystemUserID"), Guid)
            sFirstName = CStr(IIf(IsDBNull(oReader("FirstName")), "", oReader("FirstName")))
            sMiddleName = CStr(IIf(IsDBNull(oReader("MiddleName")), "", oReader("MiddleName")))
            sLastName = CStr(IIf(IsDBNull(oReader("LastName")), "", oReader("LastName")))
            sUserID = CStr(IIf(IsDBNull(oReader("UserID")), "", oReader("UserID")))
            sDOB = CStr(IIf(IsDBNull(oReader("DateOfBirth")), "", oReader("DateofBirth")))
            sGender = CStr(IIf(IsDBNull(oReader("Gender")), "", oReader("Gender")))
            iAge = CInt(modMain.Age(sDOB, Now().ToShortDateString()))

            bIsNewMember = False

            Try
                dteLastUpdated = CDate(oReader("LastUpdated"))
            Catch ex As Exception
                dteLastUpdated = Nothing
            End Try

            Try
                dteCreateDate = CDate(oReader("CreateDate"))
            Catch ex As Exception
                dteCreateDate = Nothing
            End Try

            bLoaded = True
        End While

        Try
            oReader.Close()
            oReader.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns every field to the blank state of a member not yet saved: Guid.Empty key, empty
    ''' strings, age 0, Nothing dates, IsNewMember True and Loaded False.
    ''' </summary>
    Public Sub Initialize()
        gSystemUserID = Nothing
        sFirstName = String.Empty
        sMiddleName = String.Empty
        sLastName = String.Empty
        sUserID = String.Empty
        sDOB = String.Empty
        sGender = String.Empty
        iAge = 0

        bIsNewMember = True

        dteLastUpdated = Nothing
        dteCreateDate = Nothing

        bLoaded = False
    End Sub

    Public Sub New()
        Call Me.Initialize()
    End Sub
End Class
