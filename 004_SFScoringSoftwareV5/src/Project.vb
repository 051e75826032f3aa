' Represents one scoring project: its identity, survey, recall period, norm set, scoring method,
' option flags and timestamps, plus the benchmarks chosen for it. Load reads the matching row from
' the Project table of the given data source into the private fields, then asks the owned
' ProjectBenchmarks collection to load the rows for the same ProjectID. Load returns no value, so
' callers check Loaded and, inside the assembly, LoadErrorEncountered and LoadErrorMessage after
' each call.
Option Compare Text
Option Explicit On
Option Strict On
Imports System.Data.SqlServerCe

Public Class Project

    Private gProjectID As System.Guid
    Private sProjectName As String
    Private sProjectDescription As String
    ''' <summary>
    ''' Not read from the database by Load; it must be set by the caller and is left unchanged by a
    ''' reload.
    ''' </summary>
    Private sProjectPath As String
    Private sSurveyName As String
    Private iSurveyID As Integer
    Private iRecallPeriodID As Integer
    Private sNormSet As String
    Private iNormSetID As Integer
    Private bCollectMemberInfoFlag As Boolean
    Private bMedicalExpenditureFlag As Boolean
    Private bIncludeObliqueFlag As Boolean
    Private iScoringMethodID As Integer
    Private sScoringMethodName As String
    ''' <summary>
    ''' Starts at 0; Load never touches this field or sDQEStatus, so they keep whatever a caller
    ''' last set.
    ''' </summary>
    Private iDQEStatusID As Integer = 0
    Private sDQEStatus As String
    Private dtLastUpdate As Date
    Private dtCreateDate As Date
    Private sProjectAction As String
    Private dCurrentResults As Scripting.Dictionary = New Scripting.DictionaryClass()
    Private oSurvey As Survey

    ''' <summary>
    ''' Created with the project, so ProjectBenchmarks is not Nothing unless a caller assigns
    ''' Nothing; Load refills this same instance each time.
    ''' </summary>
    Private oProjectBenchmarks As New ProjectBenchmarks
    ''' <summary>
    ''' These three describe the most recent Load only; Load resets all of them before it queries.
    ''' </summary>
    Private bLoaded As Boolean = False
    Private bLoadErrorEncountered As Boolean = False
    Private sLoadErrorMessage As String = String.Empty

    Public Property ProjectID() As System.Guid
        Get
            Return gProjectID
        End Get
        Set(ByVal Value As System.Guid)
            gProjectID = Value
        End Set
    End Property

    Public Property ProjectName() As String
        Get
            Return sProjectName
        End Get
        Set(ByVal Value As String)
            sProjectName = Value
        End Set
    End Property

    Public Property ProjectDescription() As String
        Get
            Return sProjectDescription
        End Get
        Set(ByVal Value As String)
            sProjectDescription = Value
        End Set
    End Property

    Public Property ProjectPath() As String
        Get
            Return sProjectPath
        End Get
        Set(ByVal Value As String)
            sProjectPath = Value
        End Set
    End Property

    Public Property SurveyName() As String
        Get
            Return sSurveyName
        End Get
        Set(ByVal Value As String)
            sSurveyName = Value
        End Set
    End Property

    Public Property SurveyID() As Integer
        Get
            Return iSurveyID
        End Get
        Set(ByVal Value As Integer)
            iSurveyID = Value
        End Set
    End Property

    Public Property ScoringMethodName() As String
        Get
            Return sScoringMethodName
        End Get
        Set(ByVal Value As String)
            sScoringMethodName = Value
        End Set
    End Property

    Public Property RecallPeriodID() As Integer
        Get
            Return iRecallPeriodID
        End Get
        Set(ByVal Value As Integer)
            iRecallPeriodID = Value
        End Set
    End Property

    Public Property NormSet() As String
        Get
            Return sNormSet
        End Get
        Set(ByVal Value As String)
            sNormSet = Value
        End Set
    End Property

    Public Property NormSetID() As Integer
        Get
            Return iNormSetID
        End Get
        Set(ByVal Value As Integer)
            iNormSetID = Value
        End Set
    End Property

    Public Property CollectMemberInfoFlag() As Boolean
        Get
            Return bCollectMemberInfoFlag
        End Get
        Set(ByVal Value As Boolean)
            bCollectMemberInfoFlag = Value
        End Set
    End Property

    Public Property ScoringMethodID() As Integer
        Get
            Return iScoringMethodID
        End Get
        Set(ByVal Value As Integer)
            iScoringMethodID = Value
        End Set
    End Property

    Public Property DQEStatusID() As Integer
        Get
            Return iDQEStatusID
        End Get
        Set(ByVal Value As Integer)
            iDQEStatusID = Value
        End Set
    End Property
    Public Property DQEStatus() As String
        Get
            Return sDQEStatus
        End Get
        Set(ByVal Value As String)
            sDQEStatus = Value
        End Set
    End Property

    Public Property MedicalExpenditureFlag() As Boolean
        Get
            Return bMedicalExpenditureFlag
        End Get
        Set(ByVal Value As Boolean)
            bMedicalExpenditureFlag = Value
        End Set
    End Property

    Public Property IncludeObliqueFlag() As Boolean
        Get
            Return bIncludeObliqueFlag
        End Get
        Set(ByVal Value As Boolean)
            bIncludeObliqueFlag = Value
        End Set
    End Property

    Public Property LastUpdate() As Date
        Get
            Return dtLastUpdate
        End Get
        Set(ByVal Value As Date)
            dtLastUpdate = Value
        End Set
    End Property

    Public Property CreateDate() As Date
        Get
            Return dtCreateDate
        End Get
        Set(ByVal Value As Date)
            dtCreateDate = Value
        End Set
    End Property

    Public Property ProjectBenchmarks() As ProjectBenchmarks
        Get
            Return oProjectBenchmarks
        End Get
        Set(ByVal value As ProjectBenchmarks)
            oProjectBenchmarks = value
        End Set
    End Property

    Public Property ProjectAction() As String
        Get
            Return sProjectAction
        End Get
        Set(ByVal Value As String)
            sProjectAction = Value
        End Set
    End Property

    Public Property Survey() As Survey
        Get
            Return oSurvey
        End Get
        Set(ByVal value As Survey)
            oSurvey = value
        End Set
    End Property

    Public ReadOnly Property Loaded() As Boolean
        Get
            Return bLoaded
        End Get
    End Property

    ''' <summary>
    ''' Friend, so only code in this assembly can read the error state.
    ''' </summary>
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
    ''' <summary>
    ''' ProjectID must be the 36-character hyphenated text of the Guid, since it is matched against
    ''' CONVERT(nvarchar(36), ProjectID); surrounding spaces are trimmed first. DataSource is passed
    ''' straight to DBGeneral.getDBRecords.
    ''' </summary>
    Public Sub Load(ByVal ProjectID As String, ByVal DataSource As String)
        Dim sSQL As String
        Dim oTbl As DataTable
        Dim oRow As DataRow

        Dim sLoadError As String = String.Empty
        Dim dbGeneralObj As New DBGeneral
        Dim oSQLError As SqlCeError

        ' Reset first so a failed or empty reload does not leave the results of an earlier call
        ' showing as current.
        bLoaded = False
        bLoadErrorEncountered = False
        sLoadErrorMessage = String.Empty
        ' Single quotes are doubled, so an input such as ab'c becomes ab''c and stays inside the
        ' string literal.
        sSQL = "SELECT * FROM Project WHERE CONVERT(nvarchar(36), ProjectID) = '" & ProjectID.Trim.Replace("'", "''") & "'"

        oTbl = dbGeneralObj.getDBRecords(sSQL, DataSource)
        ' On failure the data fields keep their earlier values; only the error flag and message
        ' change.
        If dbGeneralObj.SQLStatus = DBGeneral.Status.Failure Then
            bLoadErrorEncountered = True
            ' Every SqlCeError message is joined, each followed by a newline, so two errors give
            ' the first message, a newline, the second message and a newline.
            For Each oSQLError In dbGeneralObj.SQLErrors
                sLoadError = sLoadError & oSQLError.Message & vbNewLine
            Next
            sLoadErrorMessage = sLoadError
        Else
            ' No matching row is not an error: Loaded and LoadErrorEncountered both stay False,
            ' which callers must tell apart from a failed query.
            If oTbl.Rows.Count > 0 Then
                ' If more than one row matched, each overwrites the fields in turn and reloads the
                ' benchmarks, so the last row wins.
                For Each oRow In oTbl.Rows
                    With Me
                        ' Null columns map to sentinels rather than throwing: Guid.Empty,
                        ' String.Empty, Integer.MinValue for IDs and Date.MinValue for dates. IIf
                        ' evaluates both branches, which does no harm here because reading a null
                        ' column yields DBNull instead of failing.
                        .gProjectID = CType(IIf(oRow.IsNull("ProjectID"), Guid.Empty, oRow("ProjectID")), Guid)
                        .sProjectName = CType(IIf(oRow.IsNull("ProjectName"), String.Empty, oRow("ProjectName")), String)
                        .sProjectDescription = CType(IIf(oRow.IsNull("ProjectDescription"), String.Empty, oRow("ProjectDescription")), String)
                        ' Integer.MinValue marks a missing SurveyID; a test for zero will not
                        ' catch it.
                        .iSurveyID = CType(IIf(oRow.IsNull("SurveyID"), Integer.MinValue, oRow("SurveyID")), Integer)
                        .sSurveyName = CType(IIf(oRow.IsNull("SurveyName"), String.Empty, oRow("SurveyName")), String)
                        .iRecallPeriodID = CType(IIf(oRow.IsNull("RecallPeriodID"), Integer.MinValue, oRow("RecallPeriodID")), Integer)
                        .sNormSet = CType(IIf(oRow.IsNull("NormSet"), String.Empty, oRow("NormSet")), String)
                        ' Flags are stored as integers: null or 0 gives False and any other value
                        ' gives True, e.g. 2 gives True. AndAlso keeps the cast from running on a
                        ' null column.
                        .bCollectMemberInfoFlag = (Not oRow.IsNull("CollectMemberInfoFlag")) AndAlso CType(oRow("CollectMemberInfoFlag"), Integer) <> 0
                        .iScoringMethodID = CType(IIf(oRow.IsNull("ScoringMethodID"), Integer.MinValue, oRow("ScoringMethodID")), Integer)
                        .bMedicalExpenditureFlag = (Not oRow.IsNull("MedicalExpenditureFlag")) AndAlso CType(oRow("MedicalExpenditureFlag"), Integer) <> 0
                        .bIncludeObliqueFlag = (Not oRow.IsNull("IncludeObliqueFlag")) AndAlso CType(oRow("IncludeObliqueFlag"), Integer) <> 0
                        ' Read from the LastUpdated column, though the property is named
                        ' LastUpdate.
                        .dtLastUpdate = CType(IIf(oRow.IsNull("LastUpdated"), Date.MinValue, oRow("LastUpdated")), Date)
                        .dtCreateDate = CType(IIf(oRow.IsNull("CreateDate"), Date.MinValue, oRow("CreateDate")), Date)

                    End With
                    ' ProjectBenchmarks.Load replaces the list. Its errors stay on that
                    ' collection and do not set LoadErrorEncountered here. If the ProjectID
                    ' column was null, the benchmarks are loaded for Guid.Empty.
                    Me.ProjectBenchmarks.Load(gProjectID, DataSource)
                Next
                ' Set once at least one row was copied and its benchmarks load was called,
                ' whatever that benchmarks load reported.
                bLoaded = True
            End If
        End If

    End Sub
End Class
