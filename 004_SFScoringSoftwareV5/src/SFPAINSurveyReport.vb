' Assembles everything a pain survey report shows for one survey record. LoadReport loads the
' project, the current survey and the member. It stops when a summary or pain score is missing or
' a known age lies outside 18 to 200. Otherwise it fills read-only properties with rounded scores,
' HTML sections, bullet text from an XML bullets file, norm comparisons from an XML norms file and
' up to four sessions of score history. Failures are recorded in LoadErrorEncountered and
' LoadErrorMessage rather than thrown, and the private helpers set the same pair, so later steps
' check it. Option Compare Text makes string equality ignore case.
Option Compare Text
Option Strict Off
Option Explicit On 

Imports System.Data

''' <summary>
''' Fields start at sentinels that mean unknown: Integer.MinValue or Double.MinValue for numbers,
''' DateTime.MinValue for dates and String.Empty for text. Several getters turn those sentinels into
''' the word Unknown, so consumers must not compare those properties with the raw sentinel.
''' LoadReport resets only the load flags before filling fields, and the history strings are
''' prepended to whatever they already hold, so one instance serves one LoadReport call.
''' </summary>
Public Class [SFPAINSurveyReport]

    'SurveyData properties
    Private _SystemUserID As String = String.Empty

    'Member properties
    Private _FullName As String = String.Empty
    Public ReadOnly Property SystemUserID() As String
        Get
            Return _SystemUserID
        End Get
    End Property
    ''' <summary>
    ''' First and last name are joined with a space and trimmed before being stored. A member with
    ''' neither name therefore stores an empty string and shows Unknown, and a member with only a
    ''' last name gets no leading space.
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            Return IIf(_FullName = String.Empty, "Unknown", _FullName)
        End Get
    End Property
    Private _Age As Integer = Integer.MinValue
    ''' <summary>
    ''' Returned as String rather than Integer so it can carry the word Unknown; with Option Strict
    ''' Off the IIf result is converted, so an age of 40 becomes "40". LoadReport relies on this by
    ''' testing IsNumeric(Me.Age) before its range check, which therefore skips members of unknown
    ''' age.
    ''' </summary>
    Public ReadOnly Property Age() As String
        Get
            Return IIf(_Age = Integer.MinValue, "Unknown", _Age)
        End Get
    End Property
    Private _Gender As String = String.Empty
    Public ReadOnly Property Gender() As String
        Get
            ' Trims before testing, so a gender made only of spaces also reads as Unknown.
            ' LoadReport stores only Male, Female or Unknown here.
            Return IIf(_Gender.Trim = String.Empty, "Unknown", _Gender)
        End Get
    End Property

    'Survey identification properties
    Private _SurveyID As Integer = Integer.MinValue
    Private _ReportType As String
    Private _SurveyName As String = String.Empty
    Public ReadOnly Property SurveyID() As Integer
        Get
            Return _SurveyID
        End Get
    End Property
    ''' <summary>
    ''' Setting this to provider, in any case because of Option Compare Text, switches the generated
    ''' sentences from second person to this individual's. Every other value, including Nothing,
    ''' gives the patient wording. LoadReport overwrites it with its sReportType argument once the
    ''' project loads.
    ''' </summary>
    Public Property ReportType() As String
        Get
            Return _ReportType
        End Get
        Set(ByVal value As String)
            _ReportType = value
        End Set
    End Property
    Public ReadOnly Property SurveyName() As String
        Get
            Return _SurveyName
        End Get
    End Property

    'Project identification properties
    Public _ProjectName As String = String.Empty
    Public ReadOnly Property ProjectName() As String
        Get
            Return _ProjectName
        End Get
    End Property

    'Member/Survey identification properties
    Public _SystemRecordID As String = String.Empty
    Public _RecordID As String = String.Empty
    Public _UserID As String = String.Empty
    Private _ReportDate As DateTime = DateTime.MinValue
    Private _CurrentSurveyDate As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Unlike the date and score getters, these three identifiers return Unknown when empty, which
    ''' is their state until LoadReport reaches a loaded survey or member.
    ''' </summary>
    Public ReadOnly Property SystemRecordID() As String
        Get
            Return IIf(_SystemRecordID = String.Empty, "Unknown", _SystemRecordID)
        End Get
    End Property
    Public ReadOnly Property RecordID() As String
        Get
            Return IIf(_RecordID = String.Empty, "Unknown", _RecordID)
        End Get
    End Property
    Public ReadOnly Property UserID() As String
        Get
            Return IIf(_UserID = String.Empty, "Unknown", _UserID)
        End Get
    End Property
    Public ReadOnly Property ReportDate() As DateTime
        Get
            Return _ReportDate
        End Get
    End Property
    Public ReadOnly Property CurrentSurveyDate() As DateTime
        Get
            Return _CurrentSurveyDate
        End Get
    End Property

    Private _PageTitle As String
    Private _ReportTitle As String
    Private _ReportConditions As String

    'Score and details
    Private _PHSScore As Integer = Integer.MinValue
    Private _PHSYourScores As String
    Private _PHSWhatMean As String
    Private _PHSWhatDo As String
    Private _PHSHistory As String
    Private _MHSScore As Integer = Integer.MinValue
    Private _MHSYourScores As String
    Private _MHSWhatMean As String
    Private _MHSWhatDo As String
    Private _MHSHistory As String
    Private _PSScore As Integer = Integer.MinValue
    Private _PSYourScores As String
    Private _PSWhatMean As String
    Private _PSWhatDo As String
    Private _PSHistory As String
    Private _PIScore As Integer = Integer.MinValue
    Private _PIYourScores As String
    Private _PIWhatMean As String
    Private _PIWhatDo As String
    Private _PIHistory As String

    Public Property PageTitle() As String
        Get
            Return _PageTitle
        End Get
        Set(ByVal Value As String)
            _PageTitle = Value
        End Set
    End Property
    Public Property ReportTitle() As String
        Get
            Return _ReportTitle
        End Get
        Set(ByVal Value As String)
            _ReportTitle = Value
        End Set
    End Property
    Public Property ReportConditions() As String
        Get
            Return _ReportConditions
        End Get
        Set(ByVal Value As String)
            _ReportConditions = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the physical summary score rounded to a whole number, Integer.MinValue until
    ''' LoadReport succeeds. Math.Round rounds halves to even, so a PCS of 42.5 becomes 42 and 43.5
    ''' becomes 44. The What You Should Do thresholds and the chart description all read this
    ''' rounded value, not the raw PCS.
    ''' </summary>
    Public Property PHSScore() As Integer
        Get
            Return _PHSScore
        End Get
        Set(ByVal Value As Integer)
            _PHSScore = Value
        End Set
    End Property
    Public Property PHSYourScores() As String
        Get
            Return _PHSYourScores
        End Get
        Set(ByVal Value As String)
            _PHSYourScores = Value
        End Set
    End Property
    Public Property PHSWhatMean() As String
        Get
            Return _PHSWhatMean
        End Get
        Set(ByVal Value As String)
            _PHSWhatMean = Value
        End Set
    End Property
    Public Property PHSWhatDo() As String
        Get
            Return _PHSWhatDo
        End Get
        Set(ByVal Value As String)
            _PHSWhatDo = Value
        End Set
    End Property
    ''' <summary>
    ''' Pipe-separated sessions, each written as score,short date,scaled value. LoadReport builds it
    ''' with item 1, the report's own record, last. A missing score appears as -1 in both the first
    ''' and third fields.
    ''' </summary>
    Public Property PHSHistory() As String
        Get
            Return _PHSHistory
        End Get
        Set(ByVal Value As String)
            _PHSHistory = Value
        End Set
    End Property
    Public Property MHSScore() As Integer
        Get
            Return _MHSScore
        End Get
        Set(ByVal Value As Integer)
            _MHSScore = Value
        End Set
    End Property
    Public Property MHSYourScores() As String
        Get
            Return _MHSYourScores
        End Get
        Set(ByVal Value As String)
            _MHSYourScores = Value
        End Set
    End Property
    Public Property MHSWhatMean() As String
        Get
            Return _MHSWhatMean
        End Get
        Set(ByVal Value As String)
            _MHSWhatMean = Value
        End Set
    End Property
    Public Property MHSWhatDo() As String
        Get
            Return _MHSWhatDo
        End Get
        Set(ByVal Value As String)
            _MHSWhatDo = Value
        End Set
    End Property
    Public Property MHSHistory() As String
        Get
            Return _MHSHistory
        End Get
        Set(ByVal Value As String)
            _MHSHistory = Value
        End Set
    End Property
    Public Property PSScore() As Integer
        Get
            Return _PSScore
        End Get
        Set(ByVal Value As Integer)
            _PSScore = Value
        End Set
    End Property
    Public Property PSYourScores() As String
        Get
            Return _PSYourScores
        End Get
        Set(ByVal Value As String)
            _PSYourScores = Value
        End Set
    End Property
    Public Property PSWhatMean() As String
        Get
            Return _PSWhatMean
        End Get
        Set(ByVal Value As String)
            _PSWhatMean = Value
        End Set
    End Property
    Public Property PSWhatDo() As String
        Get
            Return _PSWhatDo
        End Get
        Set(ByVal Value As String)
            _PSWhatDo = Value
        End Set
    End Property
    Public Property PSHistory() As String
        Get
            Return _PSHistory
        End Get
        Set(ByVal Value As String)
            _PSHistory = Value
        End Set
    End Property
    Public Property PIScore() As Integer
        Get
            Return _PIScore
        End Get
        Set(ByVal Value As Integer)
            _PIScore = Value
        End Set
    End Property
    Public Property PIYourScores() As String
        Get
            Return _PIYourScores
        End Get
        Set(ByVal Value As String)
            _PIYourScores = Value
        End Set
    End Property
    Public Property PIWhatMean() As String
        Get
            Return _PIWhatMean
        End Get
        Set(ByVal Value As String)
            _PIWhatMean = Value
        End Set
    End Property
    Public Property PIWhatDo() As String
        Get
            Return _PIWhatDo
        End Get
        Set(ByVal Value As String)
            _PIWhatDo = Value
        End Set
    End Property
    Public Property PIHistory() As String
        Get
            Return _PIHistory
        End Get
        Set(ByVal Value As String)
            _PIHistory = Value
        End Set
    End Property
    'Last and previous survey information
    Private _PreviousSurveyDate As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Filled only when the member has a second session with both PCS and MCS known; otherwise
    ''' these stay at their sentinels and HasMultipleSessions stays False.
    ''' </summary>
    Private _PreviousPhysicalHealthSummary As Integer = Integer.MinValue
    Private _PreviousMentalHealthSummary As Integer = Integer.MinValue
    Public ReadOnly Property PreviousSurveyDate() As DateTime
        Get
            Return _PreviousSurveyDate
        End Get
    End Property
    Public ReadOnly Property PreviousPhysicalHealthSummary() As Integer
        Get
            Return _PreviousPhysicalHealthSummary
        End Get
    End Property
    Public ReadOnly Property PreviousMentalHealthSummary() As Integer
        Get
            Return _PreviousMentalHealthSummary
        End Get
    End Property

    'Current SF Bullets
    Private _Scale_GH_Bullet As String = String.Empty
    Private _Scale_PF_Bullet As String = String.Empty
    Private _Scale_RP_Bullet As String = String.Empty
    Private _Scale_BP_Bullet As String = String.Empty
    Private _Scale_VT_Bullet As String = String.Empty
    Private _Scale_SF_Bullet As String = String.Empty
    Private _Scale_MH_Bullet As String = String.Empty
    Private _Scale_RE_Bullet As String = String.Empty
    ''' <summary>
    ''' Sentences comparing the PCS and MCS with the norm for the age, gender category and recall
    ''' period, or empty when no norm row matched or an error was already recorded.
    ''' </summary>
    Private _Scale_MCS_SFNormComparison As String = String.Empty
    Private _Scale_PCS_SFNormComparison As String = String.Empty

    Public ReadOnly Property Scale_GH_Bullet() As String
        Get
            Return _Scale_GH_Bullet
        End Get
    End Property
    Public ReadOnly Property Scale_PF_Bullet() As String
        Get
            Return _Scale_PF_Bullet
        End Get
    End Property
    Public ReadOnly Property Scale_RP_Bullet() As String
        Get
            Return _Scale_RP_Bullet
        End Get
    End Property
    Public ReadOnly Property Scale_BP_Bullet() As String
        Get
            Return _Scale_BP_Bullet
        End Get
    End Property
    Public ReadOnly Property Scale_VT_Bullet() As String
        Get
            Return _Scale_VT_Bullet
        End Get
    End Property
    Public ReadOnly Property Scale_SF_Bullet() As String
        Get
            Return _Scale_SF_Bullet
        End Get
    End Property
    Public ReadOnly Property Scale_MH_Bullet() As String
        Get
            Return _Scale_MH_Bullet
        End Get
    End Property
    Public ReadOnly Property Scale_RE_Bullet() As String
        Get
            Return _Scale_RE_Bullet
        End Get
    End Property
    Public ReadOnly Property Scale_MCS_SFNormComparison() As String
        Get
            Return _Scale_MCS_SFNormComparison
        End Get
    End Property
    Public ReadOnly Property Scale_PCS_SFNormComparison() As String
        Get
            Return _Scale_PCS_SFNormComparison
        End Get
    End Property

    'Summary scores "WYSD" bullets
    Private _SummaryScoresWYSDBullet1 As String = String.Empty
    Private _SummaryScoresWYSDBullet2 As String = String.Empty
    Private _SummaryScoresWYSDBullet3 As String = String.Empty

    ''' <summary>
    ''' Three What You Should Do sentences produced by getWhatYouShouldDoSummaryScoresBullet from
    ''' the rounded summary scores; bullets 1 and 2 can be empty, bullet 3 is fixed text.
    ''' </summary>
    Public ReadOnly Property SummaryScoresWYSDBullet1() As String
        Get
            Return _SummaryScoresWYSDBullet1
        End Get
    End Property
    Public ReadOnly Property SummaryScoresWYSDBullet2() As String
        Get
            Return _SummaryScoresWYSDBullet2
        End Get
    End Property
    Public ReadOnly Property SummaryScoresWYSDBullet3() As String
        Get
            Return _SummaryScoresWYSDBullet3
        End Get
    End Property

    'Summary scores progress bullets
    Private _SummaryScoresProgressBullet1 As String = String.Empty
    Private _SummaryScoresProgressBullet2 As String = String.Empty

    ''' <summary>
    ''' Bullet 1 names which summary scores moved by five points or more since the previous session,
    ''' and bullet 2 is a fixed margin-of-error note. A member without a usable previous session
    ''' gets the first-time message in bullet 1 and an empty bullet 2.
    ''' </summary>
    Public ReadOnly Property SummaryScoresProgressBullet1() As String
        Get
            Return _SummaryScoresProgressBullet1
        End Get
    End Property
    Public ReadOnly Property SummaryScoresProgressBullet2() As String
        Get
            Return _SummaryScoresProgressBullet2
        End Get
    End Property

    Private _MentalHealthSummaryProgressChangeText As String = String.Empty
    ''' <summary>
    ''' Holds better, same or worse from getSummaryScaleScoreChangeText, or stays empty when there
    ''' is no usable previous session.
    ''' </summary>
    Public ReadOnly Property MentalHealthSummaryProgressChangeText() As String
        Get
            Return _MentalHealthSummaryProgressChangeText
        End Get
    End Property

    Private _PhysicalHealthSummaryProgressChangeText As String = String.Empty
    Public ReadOnly Property PhysicalHealthSummaryProgressChangeText() As String
        Get
            Return _PhysicalHealthSummaryProgressChangeText
        End Get
    End Property

    'Summary score chart description text
    Private _MentalHealthChartSummaryText As String = String.Empty
    Private _PhysicalHealthChartSummaryText As String = String.Empty

    Public ReadOnly Property MentalHealthChartSummaryText() As String
        Get
            Return _MentalHealthChartSummaryText
        End Get
    End Property
    Public ReadOnly Property PhysicalHealthChartSummaryText() As String
        Get
            Return _PhysicalHealthChartSummaryText
        End Get
    End Property

    Private _HasMultipleSessions As Boolean = False
    ''' <summary>
    ''' True only when the session list has a second entry whose PCS and MCS are both known.
    ''' getProgressSummaryScoresBullet reads it to choose between first-time and change wording, so
    ''' it must be set before those calls.
    ''' </summary>
    Public ReadOnly Property HasMultipleSessions() As Boolean
        Get
            Return _HasMultipleSessions
        End Get
    End Property
    Private _HasMemberInfo As Boolean = False
    Public ReadOnly Property HasMemberInfo() As Boolean
        Get
            Return _HasMemberInfo
        End Get
    End Property

    Private _SurveyRecallText As String = String.Empty
    ''' <summary>
    ''' Recall period phrase chosen from the project's RecallPeriodID 0, 1 or 2; any other ID leaves
    ''' the field as it was.
    ''' </summary>
    Public ReadOnly Property SurveyRecallText() As String
        Get
            Return _SurveyRecallText
        End Get
    End Property

    Private _Loaded As Boolean = False
    ''' <summary>
    ''' Becomes True only when LoadReport reaches its final step. It can be True while
    ''' LoadErrorEncountered is also True, because the norm lookups and bullet helpers may record an
    ''' error after the early-exit checks, so callers should test both.
    ''' </summary>
    Public ReadOnly Property Loaded() As Boolean
        Get
            Return _Loaded
        End Get
    End Property

    Private _LoadErrorEncountered As Boolean = False
    ''' <summary>
    ''' Set by LoadReport and by the helpers that read the XML files or receive an unknown bullet
    ''' ID. Helpers test it as well, so once it is set getSFNormsScaleComparison returns empty text
    ''' for the rest of the load, and the message holds the last error written.
    ''' </summary>
    Public ReadOnly Property LoadErrorEncountered() As Boolean
        Get
            Return _LoadErrorEncountered
        End Get
    End Property
    Private _LoadErrorMessage As String = String.Empty
    Public ReadOnly Property LoadErrorMessage() As String
        Get
            Return _LoadErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Only the load state is reset here; every other field keeps its declared initial value until
    ''' LoadReport runs.
    ''' </summary>
    Public Sub New()
        'Empty constructor: initialize mandatory properties
        _Loaded = False
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty
    End Sub

    ''' <summary>
    ''' Runs its numbered steps in order: project, survey and validation, member, SF bullets, norm
    ''' comparisons, text sections, then session history. sReportType is copied to ReportType before
    ''' any wording is produced, because every sentence helper reads it. Each early failure sets the
    ''' error pair and leaves Loaded False. The survey variable is later reused as the loop variable
    ''' for the session history, so everything needed from the current survey must be read before
    ''' that loop.
    ''' </summary>
    Public Sub LoadReport(ByVal ProjectID As String, ByVal SystemRecordID As String, ByVal DataSource As String, ByVal sReportType As String)
        Dim oProject As New Project
        Dim oMember As New Member
        Dim oCurrentSurvey As New SurveyData
        Dim aoMemberSessions As MemberSessionsData
        Dim sSystemUserID As String = String.Empty

        Dim sFilter As String

        Dim oCategoryType As SFNormCategoryTypes

        Dim oSFBulletsDataTable As DataTable
        Dim oSFBulletsRows() As DataRow
        Dim oSFBulletsRow As DataRow

        Dim i As Integer
        Dim iNumberOfSessions As Integer

        Dim sTmpPCS As String
        Dim sTmpMCS As String
        Dim sTmpPainImpact As String
        Dim sTmpPainSeverity As String

        '0 - Not loaded 
        _Loaded = False
        '1 - Error encountered during load
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty
        '2 - Load project attributes
        oProject.Load(ProjectID, DataSource)
        ' Everything below depends on a loaded project; otherwise the outer Else reports the
        ' project's own load message or a not-found message naming the project ID.
        If oProject.Loaded Then
            _SurveyID = oProject.SurveyID
            _SurveyName = oProject.SurveyName
            ' IDs 0, 1 and 2 map to four weeks, one week and 24 hours, matching Standard, Acute
            ' and TwentyFourHour in RecallPeriodTypes, to which the same ID is later converted for
            ' the norm lookup.
            Select Case oProject.RecallPeriodID
                Case 0
                    _SurveyRecallText = "past 4 weeks"
                Case 1
                    _SurveyRecallText = "past week"
                Case 2
                    _SurveyRecallText = "past 24 hours"
            End Select
            _ProjectName = oProject.ProjectName
            _ReportType = sReportType
            '3 - Load survey attributes
            oCurrentSurvey.Load(SystemRecordID, DataSource)

            'Provide feedback to user instead of reporting zeroes (nothing matters if there is no data in these fields
            If oCurrentSurvey.PCS = Double.MinValue Then
                _LoadErrorEncountered = True
                _LoadErrorMessage = "The report cannot be generated because the Physical Component Summary is unknown."
                Exit Sub
            End If

            If oCurrentSurvey.MCS = Double.MinValue Then
                _LoadErrorEncountered = True
                _LoadErrorMessage = "The report cannot be generated because the Mental Component Summary is unknown."
                Exit Sub
            End If

            ' Any negative score is treated as unknown, which also covers the Double.MinValue
            ' sentinel, so from here on the pain impact score is zero or more.
            If oCurrentSurvey.PAINIMPACTWMLSCORE < 0 Then
                _LoadErrorEncountered = True
                _LoadErrorMessage = "The report cannot be generated because the Pain Impact Score is unknown."
                Exit Sub
            End If

            ' Any negative response, such as a skipped question, stops the report, so the pain
            ' severity rounding further down needs no sentinel check.
            If oCurrentSurvey.FPain1_Response < 0 Then
                _LoadErrorEncountered = True
                _LoadErrorMessage = "The report cannot be generated because the Pain Severity Score is unknown."
                Exit Sub
            End If

            ' IIf evaluates both branches, so SystemUserID is read from the survey even when it is
            ' not loaded; only the choice of result depends on Loaded.
            sSystemUserID = IIf(oCurrentSurvey.Loaded, oCurrentSurvey.SystemUserID, String.Empty)
            If oCurrentSurvey.Loaded Then
                _CurrentSurveyDate = oCurrentSurvey.SurveyDate
                _SystemRecordID = oCurrentSurvey.SystemRecordID
                _RecordID = oCurrentSurvey.RecordID

                'ReportDate: normally would be the date last updated, but we're just using Survey Date until we have something else
                _ReportDate = oCurrentSurvey.SurveyDate

                'Absolutely must have a valid survey score (unlike gender or age)
                If oCurrentSurvey.PCS <> Double.MinValue Then _PHSScore = CInt(Math.Round(oCurrentSurvey.PCS))
                If oCurrentSurvey.MCS <> Double.MinValue Then _MHSScore = CInt(Math.Round(oCurrentSurvey.MCS))
                If oCurrentSurvey.PAINIMPACTWMLSCORE <> Double.MinValue Then _PIScore = CInt(Math.Round(oCurrentSurvey.PAINIMPACTWMLSCORE))
                _PSScore = CInt(Math.Round(oCurrentSurvey.FPain1_Response))

                ' LoadMember also opens the project connection and stores the member's ID, name,
                ' gender and user ID. The With block below writes the same fields again and
                ' additionally keeps the SF norm category, which LoadMember does not return.
                oMember = LoadMember(sSystemUserID, DataSource)
                'Use the member's gender when looking up SF norms
                With Me
                    ._SystemUserID = oMember.SystemUserID.ToString
                    ._Age = oCurrentSurvey.Age
                    ._FullName = (oMember.FirstName & " " & oMember.LastName).Trim

                    ' The gender code picks both the display gender and the norm category. Any
                    ' code other than M or F, compared without case, falls back to the Overall
                    ' norms and to the generic wording Compared to others.
                    Select Case GetGender(oMember.Gender)
                        Case "M"
                            ._Gender = "Male"
                            oCategoryType = SFNormCategoryTypes.Male
                        Case "F"
                            ._Gender = "Female"
                            oCategoryType = SFNormCategoryTypes.Female
                        Case Else
                            ._Gender = "Unknown"
                            oCategoryType = SFNormCategoryTypes.Overall
                    End Select

                    ._UserID = oMember.UserID
                    'Must have a valid survey score (unlike gender or age)
                    If oCurrentSurvey.PCS <> Double.MinValue Then ._PHSScore = CInt(Math.Round(oCurrentSurvey.PCS))
                    If oCurrentSurvey.MCS <> Double.MinValue Then ._MHSScore = CInt(Math.Round(oCurrentSurvey.MCS))
                    If oCurrentSurvey.PAINIMPACTWMLSCORE <> Double.MinValue Then ._PIScore = CInt(Math.Round(oCurrentSurvey.PAINIMPACTWMLSCORE))
                    ._PSScore = CInt(Math.Round(oCurrentSurvey.FPain1_Response))

                End With

                'Verify that we have SF norms for the specified age
                If IsNumeric(Me.Age) Then
                    ' Only applies when the age is known. An age of 17 or 201 ends the load with
                    ' the norms message, while 18 and 200 pass.
                    If CDbl(Me.Age) < 18 Or CDbl(Me.Age) > 200 Then
                        'SF Norms ONLY apply to ages 18 and above
                        _LoadErrorEncountered = True
                        _LoadErrorMessage = "The report cannot be generated because SF norms are unavailable for the specified age."
                        Exit Sub
                    End If
                End If
                'Retrieve the SF Bullets data source (used throughout this operation)
                oSFBulletsDataTable = getSFBulletsDataTables()
                '5 - Generate the report
                'Populate remaining properties
                If Not Me.LoadErrorEncountered Then
                    '    - Normed health score bullets
                    'Get the General Health bullet
                    sFilter = "Domain = 'GH'"
                    ' The bullet table's Locale is the invariant culture, so formatting with it
                    ' writes a period as the decimal separator, which the Select expression needs.
                    ' Under a culture that uses commas, a score of 42.5 would otherwise become
                    ' 42,5 and break the filter.
                    sFilter &= " AND RangeStart < " & oCurrentSurvey.GH_NBS.ToString(oSFBulletsDataTable.Locale)
                    sFilter &= " AND RangeEnd >= " & oCurrentSurvey.GH_NBS.ToString(oSFBulletsDataTable.Locale)
                    ' The filter treats each range as open at RangeStart and closed at RangeEnd.
                    ' With rows 40 to 50 and 50 to 60, a score of exactly 50 matches only the
                    ' first. The filter text is built even for an unknown score, but Select runs
                    ' only when the score is known, and the bullet stays empty otherwise.
                    If oCurrentSurvey.GH_NBS <> Double.MinValue Then
                        oSFBulletsRows = oSFBulletsDataTable.Select(sFilter)
                        ' When ranges overlap, the first row Select returns is used. No match
                        ' leaves the bullet empty, which still produces an empty list item in the
                        ' HTML sections below.
                        If oSFBulletsRows.Length <> 0 Then
                            oSFBulletsRow = oSFBulletsRows(0)
                            _Scale_GH_Bullet = oSFBulletsRow("BulletText")
                        End If
                    End If
                    'Get the Physical Functioning bullet
                    sFilter = "Domain = 'PF'"
                    sFilter &= " AND RangeStart < " & oCurrentSurvey.PF_NBS.ToString(oSFBulletsDataTable.Locale)
                    sFilter &= " AND RangeEnd >= " & oCurrentSurvey.PF_NBS.ToString(oSFBulletsDataTable.Locale)
                    If oCurrentSurvey.PF_NBS <> Double.MinValue Then
                        oSFBulletsRows = oSFBulletsDataTable.Select(sFilter)
                        If oSFBulletsRows.Length <> 0 Then
                            oSFBulletsRow = oSFBulletsRows(0)
                            _Scale_PF_Bullet = oSFBulletsRow("BulletText")
                        End If
                    End If

                    'Get the Role-Physical bullet
                    sFilter = "Domain = 'RP'"
                    sFilter &= " AND RangeStart < " & oCurrentSurvey.RP_NBS.ToString(oSFBulletsDataTable.Locale)
                    sFilter &= " AND RangeEnd >= " & oCurrentSurvey.RP_NBS.ToString(oSFBulletsDataTable.Locale)
                    If oCurrentSurvey.RP_NBS <> Double.MinValue Then
                        oSFBulletsRows = oSFBulletsDataTable.Select(sFilter)
                        If oSFBulletsRows.Length <> 0 Then
                            oSFBulletsRow = oSFBulletsRows(0)
                            _Scale_RP_Bullet = oSFBulletsRow("BulletText")
                        End If
                    End If

                    'Get the Bodily Pain bullet
                    sFilter = "Domain = 'BP'"
                    sFilter &= " AND RangeStart < " & oCurrentSurvey.BP_NBS.ToString(oSFBulletsDataTable.Locale)
                    sFilter &= " AND RangeEnd >= " & oCurrentSurvey.BP_NBS.ToString(oSFBulletsDataTable.Locale)
                    If oCurrentSurvey.BP_NBS <> Double.MinValue Then
                        oSFBulletsRows = oSFBulletsDataTable.Select(sFilter)
                        If oSFBulletsRows.Length <> 0 Then
                            oSFBulletsRow = oSFBulletsRows(0)
                            _Scale_BP_Bullet = oSFBulletsRow("BulletText")
                        End If
                    End If

                    'Get the Vitality bullet
                    sFilter = "Domain = 'VT'"
                    sFilter &= " AND RangeStart < " & oCurrentSurvey.VT_NBS.ToString(oSFBulletsDataTable.Locale)
                    sFilter &= " AND RangeEnd >= " & oCurrentSurvey.VT_NBS.ToString(oSFBulletsDataTable.Locale)
                    If oCurrentSurvey.VT_NBS <> Double.MinValue Then
                        oSFBulletsRows = oSFBulletsDataTable.Select(sFilter)
                        If oSFBulletsRows.Length <> 0 Then
                            oSFBulletsRow = oSFBulletsRows(0)
                            _Scale_VT_Bullet = oSFBulletsRow("BulletText")
                        End If
                    End If

                    'Get the Social Functioning bullet
                    sFilter = "Domain = 'SF'"
                    sFilter &= " AND RangeStart < " & oCurrentSurvey.SF_NBS.ToString(oSFBulletsDataTable.Locale)
                    sFilter &= " AND RangeEnd >= " & oCurrentSurvey.SF_NBS.ToString(oSFBulletsDataTable.Locale)
                    If oCurrentSurvey.SF_NBS <> Double.MinValue Then
                        oSFBulletsRows = oSFBulletsDataTable.Select(sFilter)
                        If oSFBulletsRows.Length <> 0 Then
                            oSFBulletsRow = oSFBulletsRows(0)
                            _Scale_SF_Bullet = oSFBulletsRow("BulletText")
                        End If
                    End If

                    'Get the Mental Health bullet
                    sFilter = "Domain = 'MH'"
                    sFilter &= " AND RangeStart < " & oCurrentSurvey.MH_NBS.ToString(oSFBulletsDataTable.Locale)
                    sFilter &= " AND RangeEnd >= " & oCurrentSurvey.MH_NBS.ToString(oSFBulletsDataTable.Locale)
                    If oCurrentSurvey.MH_NBS <> Double.MinValue Then
                        oSFBulletsRows = oSFBulletsDataTable.Select(sFilter)
                        If oSFBulletsRows.Length <> 0 Then
                            oSFBulletsRow = oSFBulletsRows(0)
                            _Scale_MH_Bullet = oSFBulletsRow("BulletText")
                        End If
                    End If

                    'Get the Role-Emotional bullet
                    sFilter = "Domain = 'RE'"
                    sFilter &= " AND RangeStart < " & oCurrentSurvey.RE_NBS.ToString(oSFBulletsDataTable.Locale)
                    sFilter &= " AND RangeEnd >= " & oCurrentSurvey.RE_NBS.ToString(oSFBulletsDataTable.Locale)
                    If oCurrentSurvey.RE_NBS <> Double.MinValue Then
                        oSFBulletsRows = oSFBulletsDataTable.Select(sFilter)
                        If oSFBulletsRows.Length <> 0 Then
                            oSFBulletsRow = oSFBulletsRows(0)
                            _Scale_RE_Bullet = oSFBulletsRow("BulletText")
                        End If
                    End If
                End If

                ' Compares the unrounded PCS with its norm. SurveyID and the project's
                ' RecallPeriodID are converted implicitly to the SFNormSurveyTypes and
                ' RecallPeriodTypes enums, and an unknown age is sent as -1. If this call records
                ' a norm error, the MCS call below sees LoadErrorEncountered and returns empty
                ' text as well.
                _Scale_PCS_SFNormComparison = getSFNormsScaleComparison( _
                    oCurrentSurvey.PCS, _
                    SFNormScaleTypes.PCS, _
                    SurveyID, _
                    oProject.RecallPeriodID, _
                    IIf(_Age = Integer.MinValue, -1, Age), _
                    oCategoryType _
                    )

                _Scale_MCS_SFNormComparison = getSFNormsScaleComparison( _
                    oCurrentSurvey.MCS, _
                    SFNormScaleTypes.MCS, _
                    SurveyID, _
                    oProject.RecallPeriodID, _
                    IIf(_Age = Integer.MinValue, -1, Age), _
                    oCategoryType _
                    )

                'Summary scores "WYSD" bullets
                _SummaryScoresWYSDBullet1 = getWhatYouShouldDoSummaryScoresBullet(PHSScore, MHSScore, 1)
                ' The three WYSD bullets use the same thresholds as the HTML built into _MHSWhatDo
                ' further down, so a threshold changed in one place must be changed in the other.
                ' Progress bullet 1 is set next while no previous session is known, giving the
                ' first-time text; it is replaced later when a usable previous session exists.
                _SummaryScoresWYSDBullet2 = getWhatYouShouldDoSummaryScoresBullet(PHSScore, MHSScore, 2)
                _SummaryScoresWYSDBullet3 = getWhatYouShouldDoSummaryScoresBullet(PHSScore, MHSScore, 3)

                'Summary scores progress bullets
                _SummaryScoresProgressBullet1 = getProgressSummaryScoresBullet(PhysicalHealthSummaryProgressChangeText, MentalHealthSummaryProgressChangeText, 1)

                'Summary score chart description text
                _PhysicalHealthChartSummaryText = getSummaryScoreChartSummary(PHSScore, SFNormScaleTypes.PCS)
                ' Example: a patient report with an MHS of 57 yields Your mental health score is
                ' above average, taking into account the margin of error.
                _MentalHealthChartSummaryText = getSummaryScoreChartSummary(MHSScore, SFNormScaleTypes.MCS)

                '"What This Means" sections 
                'What's YOUR Physical Health score?
                _PHSWhatMean = "<ul><b>Physically, your...</b>"
                ' Each scale bullet becomes an <li> under the bold heading inside one <ul>; the
                ' physical section takes PF, BP and RP in that order.
                _PHSWhatMean &= "<li>" & _Scale_PF_Bullet & "</li>"
                _PHSWhatMean &= "<li>" & _Scale_BP_Bullet & "</li>"
                _PHSWhatMean &= "<li>" & _Scale_RP_Bullet & "</li>"
                _PHSWhatMean &= "</ul>"

                'What's YOUR Mental Health score? =  Emotionally, your/Overall, your... scale bullets, comparison bullets
                _MHSWhatMean = "<ul><b>Emotionally, your...</b>"
                ' The mental section lists MH, SF and RE, then GH and VT under an Overall heading,
                ' then both summary-score norm comparisons, all inside the same <ul>.
                _MHSWhatMean &= "<li>" & _Scale_MH_Bullet & "</li>"
                _MHSWhatMean &= "<li>" & _Scale_SF_Bullet & "</li>"
                _MHSWhatMean &= "<li>" & _Scale_RE_Bullet & "</li>"

                _MHSWhatMean &= "<b>Overall, your...</b>"
                _MHSWhatMean &= "<li>" & _Scale_GH_Bullet & "</li>"
                _MHSWhatMean &= "<li>" & _Scale_VT_Bullet & "</li>"

                _MHSWhatMean &= "<b>Compared to other"
                ' _Gender holds only Male, Female or Unknown here, so the heading reads Compared
                ' to other men, other women or others; the Else appends s to other.
                Select Case _Gender
                    Case "Male"
                        _MHSWhatMean &= " men"
                    Case "Female"
                        _MHSWhatMean &= " women"
                    Case Else
                        _MHSWhatMean &= "s"
                End Select
                ' A known age adds the phrase, so a female aged 40 gets Compared to other women of
                ' similar age...
                If _Age > Integer.MinValue Then _MHSWhatMean &= " of similar age"
                _MHSWhatMean &= "...</b>"
                _MHSWhatMean &= "<li>" & _Scale_PCS_SFNormComparison & "</li>"
                _MHSWhatMean &= "<li>" & _Scale_MCS_SFNormComparison & "</li>"
                _MHSWhatMean &= "</ul>"

                'What Does Your Pain Impact Score Mean?
                'What's YOUR Pain Impact score? = based on WML score in tblSurveyData and
                '   - ~ 100  - Upper range of pain impact the pain severe enough to make it very difficult to do regular daily activities. 
                '    ~ 95  - Pain make it pretty hard to do daily activities but not quite as much as being at the 100 level. 
                '    ~ 81  - Pain hardly affects regular daily activities, but does affect heavy labor and sports. 
                '    ~ 60  - Upper range of pain impact, but it has no effect on a person's regular daily activities. 
                '    ~ 50  - This level is typical for people who have a health history similar to the population average. 
                '    ~ 20 - This level is the lower end, pain has no affect on a person's regular daily activities. 
                If _PIScore >= 0 Then
                    ' Bands on the rounded integer score are below 40, 40 to 44, 45 to 55, 56 to
                    ' 60 and above 60, the same bands used by
                    ' getSummaryScaleScoreChartDescriptionText. A score of 58 gives Your Pain
                    ' Impact score is above average, taking into account the margin of error. The
                    ' outer bands end in even so the fixed suffix still reads as a sentence.
                    _PIYourScores = "Your Pain Impact score is "
                    If _PIScore < 40 Then
                        _PIYourScores &= "very much below average, even"
                    ElseIf _PIScore >= 40 And _PIScore < 45 Then
                        _PIYourScores &= "below average,"
                    ElseIf _PIScore >= 45 And _PIScore <= 55 Then
                        _PIYourScores &= "about average,"
                    ElseIf _PIScore > 55 And _PIScore <= 60 Then
                        _PIYourScores &= "above average,"
                    Else
                        _PIYourScores &= "very much above average, even"
                    End If
                    _PIYourScores &= " taking into account the margin of error."
                Else
                    _PIYourScores = ""
                End If

                'What's YOUR Pain Severity score? = based on question Q_FPAIN1 
                _PSYourScores = "Your Pain Severity score is "
                ' Bands on the rounded response are 0 or 1, then 2, then 3 or 4, then 5 and above.
                ' There is no above-average band, so a response of 5 reads very much above
                ' average. Negative responses were rejected before this point.
                If _PSScore >= 0 Then
                    'Q_FPAIN1 (-2=Skip,  1 No pain at all, 2 pretty much all pain of any severity, 3 a little bit of pain, 4 low level pain, 5 medium level pain, 6 high level pain)
                    If _PSScore < 2 Then
                        _PSYourScores &= "very much below average, even"
                    ElseIf _PSScore >= 2 And _PSScore < 3 Then
                        _PSYourScores &= "below average,"
                    ElseIf _PSScore >= 3 And _PSScore <= 4 Then
                        _PSYourScores &= "about average,"
                    Else
                        _PSYourScores &= "very much above average, even"
                    End If
                    _PSYourScores &= " taking into account the margin of error."
                Else
                    _PSYourScores = ""
                End If

                'What Should You Do This Time:
                '   'Mental Health bullets
                '   IF MCS  <= 42 = Schedule today an appointment with your doctor to discuss the impact that your personal and emotional problems are having on your life.
                '   IF MCS  > 42 <=45 = On your next visit to the doctor be sure to discuss the impact that your personal and emotional problems are having on your life
                '   IF MCS  > 45 & PCS <=40 = On your next visit to the doctor be sure to discuss the impact health problems are having on your life.

                '   'Change Time Bullets
                '   IF MCS  <= 45 or PCS  <= 40 = In one month, take this survey again to continue monitoring your progress.
                '   IF PCS  > 40  & MCS  > 45 = In three months, take this survey again to continue monitoring your progress.
                _MHSWhatDo = "<ul>"
                ' The first bullet tests MHS first, then PHS. An MHS of 42 or lower asks for an
                ' appointment today, 43 to 45 asks for the next visit, and above 45 with a PHS of
                ' 40 or lower gives the health-problems wording. Above 45 with a PHS above 40 adds
                ' no bullet. Example: MHS 50 and PHS 38 give the health-problems bullet.
                If MHSScore <= 42 Then
                    _MHSWhatDo &= "<li>Schedule today, an appointment with your doctor to discuss the impact "
                    _MHSWhatDo &= "that your personal and emotional problems are having on your life.</li>"
                ElseIf MHSScore > 42 And MHSScore <= 45 Then
                    _MHSWhatDo &= "<li>On your next visit to the doctor be sure to discuss the impact that your personal "
                    _MHSWhatDo &= "and emotional problems are having on your life...</li>"
                ElseIf MHSScore > 45 And PHSScore <= 40 Then
                    _MHSWhatDo &= "<li>On your next visit to the doctor be sure to discuss the impact health problems "
                    _MHSWhatDo &= "are having on your life..</li>"
                End If

                'What Should You Do This Time: when to take the survey again
                If MHSScore <= 45 Or PHSScore <= 40 Then
                    ' The retest interval is one month when either score is in its low range and
                    ' three months otherwise; the ElseIf covers exactly the remaining case.
                    ' Example: MHS 50 with PHS 38 gives one month, while MHS 50 with PHS 45 gives
                    ' three months.
                    _MHSWhatDo &= "<li>In one month, take this survey again to continue monitoring your progress.</li>"
                ElseIf PHSScore > 40 And MHSScore > 45 Then
                    _MHSWhatDo &= "<li>In three months, take this survey again to continue monitoring your progress.</li>"
                End If

                'What Should You Do This Time: defaulted bullet: hard-coded text
                _MHSWhatDo &= "<li>By showing this report to your doctor or other health care provider, you can work together to make sure that your physical and mental health are as good as they can be.</li>"
                ' The closing fixed bullet is added in every case, so _MHSWhatDo is never an empty
                ' list.
                _MHSWhatDo &= "</ul>"

                'Load the member and sessions data
                If oMember.Loaded Then
                    ' History and progress need a loaded member; without one both flags stay False
                    ' and the history strings keep their earlier content.
                    _HasMemberInfo = True
                    _HasMultipleSessions = False
                    aoMemberSessions = New MemberSessionsData
                    ' SystemUserID here is the property filled in the With block above, so this
                    ' call must stay after that block.
                    aoMemberSessions.Load(SystemUserID, DataSource, SystemRecordID)

                    'Populate the MemberSessions members
                    iNumberOfSessions = -1 'set this to invalid number
                    ' Items are read from 1 up to this count, and item 1 is the report's own
                    ' record.
                    iNumberOfSessions = aoMemberSessions.Count

                    'if there are too many sessions
                    If iNumberOfSessions > 4 Then
                        ' Only items 1 to 4 feed the history, so with 7 sessions the loop stops at
                        ' item 4. A count of 0 skips the loop entirely.
                        iNumberOfSessions = 4
                    End If

                    For i = 1 To iNumberOfSessions
                        ' This reassigns the current-survey variable; every value of the report's
                        ' own record was already copied into fields before this loop.
                        oCurrentSurvey = aoMemberSessions.Item(i)

                        'Set all these to invalid data initially 
                        sTmpPCS = "-1"
                        ' -1 marks a missing score in the history text, both in the displayed
                        ' field and in the scaled field.
                        sTmpMCS = "-1"
                        sTmpPainImpact = "-1"
                        sTmpPainSeverity = "-1"

                        'Physical and mental summary scores
                        If oCurrentSurvey.PCS <> Double.MinValue Then
                            ' Rounded to a whole number for display, halves going to even, so a
                            ' PCS of 47.6 shows as 48.
                            sTmpPCS = Math.Round(oCurrentSurvey.PCS, 0).ToString()
                        End If

                        If oCurrentSurvey.MCS <> Double.MinValue Then
                            sTmpMCS = Math.Round(oCurrentSurvey.MCS, 0).ToString()
                        End If

                        'Pain Impact and Pain Severity scores
                        If oCurrentSurvey.PAINIMPACTWMLSCORE <> Double.MinValue Then
                            sTmpPainImpact = Math.Round(oCurrentSurvey.PAINIMPACTWMLSCORE, 0).ToString()
                        End If

                        ' Any negative answer, including a skipped one, counts as missing
                        ' here.
                        If oCurrentSurvey.FPain1_Response >= 0 Then
                            sTmpPainSeverity = Math.Round(oCurrentSurvey.FPain1_Response, 0).ToString()
                        End If

                        'Physical Health Score History
                        If _PHSHistory <> "" Then
                            'New sessions should be prepended so they all show in the display
                            _PHSHistory = sTmpPCS & "," & oCurrentSurvey.SurveyDate.ToShortDateString & "," & IIf(oCurrentSurvey.PCS <> Double.MinValue, 3 * (Math.Round(oCurrentSurvey.PCS, 0) - 30), sTmpPCS) & "|" & _PHSHistory
                        Else
                            ' Each later item is put in front, so the finished string runs from
                            ' the highest item read down to item 1. The scaled PCS value is 3 ×
                            ' (rounded score − 30): a PCS of 48 gives 54 and a PCS of 30 gives 0.
                            ' The short date follows the current culture's format.
                            _PHSHistory = sTmpPCS & "," & oCurrentSurvey.SurveyDate.ToShortDateString & "," & IIf(oCurrentSurvey.PCS <> Double.MinValue, 3 * (Math.Round(oCurrentSurvey.PCS, 0) - 30), sTmpPCS)
                        End If

                        'Mental Health Score History
                        If _MHSHistory <> "" Then
                            'New sessions should be prepended so they all show in the display
                            _MHSHistory = sTmpMCS & "," & oCurrentSurvey.SurveyDate.ToShortDateString & "," & IIf(oCurrentSurvey.MCS <> Double.MinValue, 3 * (Math.Round(oCurrentSurvey.MCS, 0) - 30), sTmpMCS) & "|" & _MHSHistory
                        Else
                            ' Same layout and scaling as the physical history, applied to MCS: an
                            ' MCS of 55 gives 55,date,75.
                            _MHSHistory = sTmpMCS & "," & oCurrentSurvey.SurveyDate.ToShortDateString & "," & IIf(oCurrentSurvey.MCS <> Double.MinValue, 3 * (Math.Round(oCurrentSurvey.MCS, 0) - 30), sTmpMCS)
                        End If

                        'Pain Impact History
                        If _PIHistory <> "" Then
                            'New sessions should be prepended so they all show in the display
                            _PIHistory = sTmpPainImpact & "," & oCurrentSurvey.SurveyDate.ToShortDateString & "," & IIf(oCurrentSurvey.PAINIMPACTWMLSCORE <> Double.MinValue, 2 * (Math.Round(oCurrentSurvey.PAINIMPACTWMLSCORE, 0) - 20), sTmpPainImpact) & "|" & _PIHistory
                        Else
                            ' Assigning through the PIHistory property setter stores into
                            ' _PIHistory just as the other branch does. Pain impact is scaled as 2
                            ' × (rounded score − 20), so a score of 60 gives 80.
                            PIHistory = sTmpPainImpact & "," & oCurrentSurvey.SurveyDate.ToShortDateString & "," & IIf(oCurrentSurvey.PAINIMPACTWMLSCORE <> Double.MinValue, 2 * (Math.Round(oCurrentSurvey.PAINIMPACTWMLSCORE, 0) - 20), sTmpPainImpact)
                        End If

                        'Pain Severity History
                        If _PSHistory <> "" Then
                            'New sessions should be prepended so they all show in the display
                            _PSHistory = sTmpPainSeverity & "," & oCurrentSurvey.SurveyDate.ToShortDateString & "," & IIf(oCurrentSurvey.FPain1_Response >= 0, 24.0 * (Math.Round(oCurrentSurvey.FPain1_Response, 0) - 1), sTmpPainSeverity) & "|" & _PSHistory
                        Else
                            ' Pain severity is scaled as 24 × (response − 1) with a Double factor,
                            ' so response 1 gives 0 and response 6 gives 120. Negative responses
                            ' stay -1 in both fields.
                            _PSHistory = sTmpPainSeverity & "," & oCurrentSurvey.SurveyDate.ToShortDateString & "," & IIf(oCurrentSurvey.FPain1_Response >= 0, 24.0 * (Math.Round(oCurrentSurvey.FPain1_Response, 0) - 1), sTmpPainSeverity)
                        End If
                    Next

                    ' Item 1 is this record and item 2 the session before it, whose summary
                    ' scores the progress texts compare with.
                    If aoMemberSessions.Count > 1 Then
                        ' Progress is based on item 2 alone, and only when both of its summary
                        ' scores are known.
                        oCurrentSurvey = aoMemberSessions.Item(2)
                        If oCurrentSurvey.PCS <> Double.MinValue And oCurrentSurvey.MCS <> Double.MinValue Then
                            _HasMultipleSessions = True
                            _PreviousSurveyDate = oCurrentSurvey.SurveyDate
                            _PreviousPhysicalHealthSummary = CInt(Math.Round(oCurrentSurvey.PCS))
                            _PreviousMentalHealthSummary = CInt(Math.Round(oCurrentSurvey.MCS))
                            ' Example: a current PHS of 47 against a previous 52 is a drop of 5,
                            ' which getSummaryScaleScoreChangeText labels worse.
                            _PhysicalHealthSummaryProgressChangeText = getSummaryScaleScoreChangeText(PHSScore, PreviousPhysicalHealthSummary)
                            _MentalHealthSummaryProgressChangeText = getSummaryScaleScoreChangeText(MHSScore, PreviousMentalHealthSummary)
                            ' HasMultipleSessions is now True, so these calls produce change
                            ' wording and replace the first-time bullet set earlier. When both
                            ' change texts are same, bullet 1 becomes empty.
                            _SummaryScoresProgressBullet1 = getProgressSummaryScoresBullet(PhysicalHealthSummaryProgressChangeText, MentalHealthSummaryProgressChangeText, 1)
                            _SummaryScoresProgressBullet2 = getProgressSummaryScoresBullet(PhysicalHealthSummaryProgressChangeText, MentalHealthSummaryProgressChangeText, 2)
                        End If
                    End If
                End If
                '6 - Save data and update state
                _Loaded = True
            Else
                ' Reached when the survey did not load. The survey's own error message is used
                ' when it has one, otherwise a not-found message naming the record ID.
                _LoadErrorEncountered = True
                _LoadErrorMessage = IIf(oCurrentSurvey.LoadErrorEncountered, oCurrentSurvey.LoadErrorMessage, "ERR: SystemRecordID '" & SystemRecordID & "' NOT FOUND.")
            End If
        Else
            _LoadErrorEncountered = True
            _LoadErrorMessage = IIf(oProject.LoadErrorEncountered, oProject.LoadErrorMessage, "ERR: Project ID '" & ProjectID & "' NOT FOUND.")
        End If
    End Sub

    ''' <summary>
    ''' Opens the project database, ignoring any failure, loads the member by system user ID and
    ''' copies the member fields into this report. It then returns the member so LoadReport can use
    ''' its Loaded flag and fields.
    ''' </summary>
    Private Function LoadMember(ByVal sSystemUserID As String, ByVal sDataSource As String) As Member
        Dim oMember As New Member
        Dim oCategoryType As SFNormCategoryTypes
        Dim sError As Exception

        'Open the database
        Try
            ' The path comes from oCurrentProject, not from sDataSource. An exception here is
            ' swallowed so that the member load below still runs.
            OpenConnection(oCurrentProject.ProjectPath)
        Catch sError
            'CONTINUE
        End Try

        'Retrieve the member data 
        oMember.LoadBySystemUserID(sSystemUserID, sDataSource)

        'Save member-level values
        With Me
            ' The ID is stored through ToString, so the String field is filled whatever type the
            ' member's SystemUserID has.
            ._SystemUserID = oMember.SystemUserID.ToString
            ._FullName = (oMember.FirstName & " " & oMember.LastName).Trim

            Select Case GetGender(oMember.Gender)
                Case "M"
                    ._Gender = "Male"
                    oCategoryType = SFNormCategoryTypes.Male
                Case "F"
                    ._Gender = "Female"
                    oCategoryType = SFNormCategoryTypes.Female
                Case Else
                    ._Gender = "Unknown"
                    oCategoryType = SFNormCategoryTypes.Overall
            End Select

            ._UserID = oMember.UserID
        End With

        Return oMember
    End Function
    ''' <summary>
    ''' Reads the SF bullets XML file into a DataTable on every call, one row per node matched by
    ''' the configured XPath, converting attribute values by name. Failures do not throw: an empty
    ''' match or any exception sets the error pair and the table is returned with the rows added so
    ''' far, so callers must check LoadErrorEncountered.
    ''' </summary>
    Private Function getSFBulletsDataTables() As DataTable
        Dim sMessage As String

        Dim sXmlDocumentSourcePath As String
        Dim sXmlBulletPath As String

        Dim oSFBulletsDataTable As DataTable
        Dim oSFBulletsDataColumn As DataColumn
        Dim oSFBulletsDataTableRow As DataRow
        Dim oSFBulletsKeyDataColumns(2) As DataColumn

        Dim oSFBullets As System.Xml.XmlDocument

        Dim oSFBulletsXmlNodeList As System.Xml.XmlNodeList
        Dim oSFBulletsXmlNode As System.Xml.XmlNode
        Dim oSFBulletsXmlAttribute As System.Xml.XmlAttribute

        'Initialize data source information (generic implementation for XML or database source)
        sXmlDocumentSourcePath = My.Application.Info.DirectoryPath & My.Settings.SFBulletsXMLSource
        ' The settings file path is appended to the application directory with no separator added,
        ' so the setting must begin with one.
        sXmlBulletPath = My.Settings.SFBulletsRecordXPath

        'Create the XML document container
        oSFBullets = New System.Xml.XmlDocument
        ' With no resolver, external DTDs and entities referenced by the file are not fetched.
        oSFBullets.XmlResolver = Nothing

        'Create the data table
        oSFBulletsDataTable = New DataTable("SFBullets")
        ' LoadReport formats the scores in its range filters with this same invariant culture, so
        ' the table and the filter text agree on the decimal separator.
        oSFBulletsDataTable.Locale = System.Globalization.CultureInfo.InvariantCulture

        'Add columns to the table
        oSFBulletsDataColumn = New DataColumn("Domain", Type.GetType("System.String"))
        oSFBulletsDataColumn.AllowDBNull = False
        oSFBulletsDataTable.Columns.Add(oSFBulletsDataColumn)
        oSFBulletsKeyDataColumns(0) = oSFBulletsDataColumn

        oSFBulletsDataColumn = New DataColumn("RangeStart", Type.GetType("System.Double"))
        oSFBulletsDataColumn.AllowDBNull = False
        oSFBulletsDataTable.Columns.Add(oSFBulletsDataColumn)
        oSFBulletsKeyDataColumns(1) = oSFBulletsDataColumn

        oSFBulletsDataColumn = New DataColumn("RangeEnd", Type.GetType("System.Double"))
        oSFBulletsDataColumn.AllowDBNull = False
        oSFBulletsDataTable.Columns.Add(oSFBulletsDataColumn)
        oSFBulletsKeyDataColumns(2) = oSFBulletsDataColumn

        oSFBulletsDataColumn = New DataColumn("RangeStartInclusive", Type.GetType("System.Byte"))
        oSFBulletsDataColumn.AllowDBNull = False
        oSFBulletsDataTable.Columns.Add(oSFBulletsDataColumn)

        oSFBulletsDataColumn = New DataColumn("RangeEndInclusive", Type.GetType("System.Byte"))
        oSFBulletsDataColumn.AllowDBNull = False
        oSFBulletsDataTable.Columns.Add(oSFBulletsDataColumn)

        oSFBulletsDataColumn = New DataColumn("BulletText", Type.GetType("System.String"))
        oSFBulletsDataColumn.AllowDBNull = False
        oSFBulletsDataTable.Columns.Add(oSFBulletsDataColumn)

        ' Domain, RangeStart and RangeEnd form the key. Two XML rows with the same domain and
        ' range make Rows.Add throw, which is caught below and reported as a load error.
        oSFBulletsDataTable.PrimaryKey = oSFBulletsKeyDataColumns

        Try
            oSFBullets.Load(sXmlDocumentSourcePath)
            oSFBulletsXmlNodeList = oSFBullets.SelectNodes(sXmlBulletPath)
            ' Zero matches is reported as an error with both the file path and the XPath, since an
            ' empty table would otherwise only show up as empty bullets.
            If oSFBulletsXmlNodeList.Count = 0 Then
                sMessage = "ERR: SFBullets records NOT retrieved." & vbCrLf
                sMessage &= "XML Source: " & sXmlDocumentSourcePath & vbCrLf
                sMessage &= "XPath Expression: " & sXmlBulletPath & vbCrLf
                _LoadErrorEncountered = True
                _LoadErrorMessage = sMessage
            Else
                For Each oSFBulletsXmlNode In oSFBulletsXmlNodeList
                    'Get every row in the data set
                    oSFBulletsDataTableRow = oSFBulletsDataTable.NewRow

                    'Get the column values
                    For Each oSFBulletsXmlAttribute In oSFBulletsXmlNode.Attributes
                        ' Attributes are matched by name and any other attribute is ignored. A
                        ' node lacking one of the six columns leaves DBNull in a non-null column,
                        ' which Rows.Add rejects with an exception.
                        Select Case oSFBulletsXmlAttribute.Name
                            Case "Domain", "BulletText"
                                oSFBulletsDataTableRow(oSFBulletsXmlAttribute.Name) = oSFBulletsXmlAttribute.Value
                            Case "RangeStart", "RangeEnd"
                                ' Range values are parsed with the fixed number format from
                                ' modMain, so the XML must use that format whatever the machine's
                                ' culture.
                                oSFBulletsDataTableRow(oSFBulletsXmlAttribute.Name) = Double.Parse(oSFBulletsXmlAttribute.Value, modMain.enUS_NumberFormatInfo)
                            Case "RangeStartInclusive", "RangeEndInclusive"
                                ' CByte throws on text that is not a number from 0 to 255, which
                                ' ends the load through the Catch below.
                                oSFBulletsDataTableRow(oSFBulletsXmlAttribute.Name) = CByte(oSFBulletsXmlAttribute.Value)
                        End Select
                    Next
                    oSFBulletsDataTable.Rows.Add(oSFBulletsDataTableRow)
                Next
            End If

        Catch oException As Exception
            ' The exception text becomes the message, and rows added before the failure stay in
            ' the returned table.
            _LoadErrorEncountered = True
            _LoadErrorMessage = oException.Message

        End Try

        'Return the dataTable 
        Return (oSFBulletsDataTable)
    End Function
    ''' <summary>
    ''' Loads the SF norms XML file into a DataTable the same way as the bullets table, re-reading
    ''' the file on each call, which is once per norm comparison. Integer attributes go through CInt
    ''' and Norm through the modMain number format. Errors set the error pair and are not thrown.
    ''' </summary>
    Private Function getSFNormsDataTable() As DataTable
        Dim sMessage As String

        Dim sXmlDocumentSourcePath As String
        Dim sXmlNormsRowPath As String

        Dim oSFNormsDataTable As DataTable
        Dim oSFNormsDataColumn As DataColumn
        Dim oSFNormsDataTableRow As DataRow
        Dim oSFNormsKeyDataColumns(7) As DataColumn

        Dim oSFNorms As System.Xml.XmlDocument

        Dim oSFNormsXmlNodeList As System.Xml.XmlNodeList
        Dim oSFNormsXmlNode As System.Xml.XmlNode
        Dim oSFNormsXmlAttribute As System.Xml.XmlAttribute

        'Initialize data source information (generic implementation for XML or database source)
        sXmlDocumentSourcePath = My.Application.Info.DirectoryPath & My.Settings.SFNormsXMLSource
        sXmlNormsRowPath = My.Settings.SFNormsRecordXPath

        'Create the XML document container
        oSFNorms = New System.Xml.XmlDocument
        oSFNorms.XmlResolver = Nothing

        'Create the data table
        oSFNormsDataTable = New DataTable("SFNorms")

        'Add columns to the table
        oSFNormsDataColumn = New DataColumn("SurveyID", Type.GetType("System.Int32"))
        oSFNormsDataColumn.AllowDBNull = False
        oSFNormsDataTable.Columns.Add(oSFNormsDataColumn)
        oSFNormsKeyDataColumns(0) = oSFNormsDataColumn

        oSFNormsDataColumn = New DataColumn("SurveyName", Type.GetType("System.String"))
        oSFNormsDataColumn.AllowDBNull = False
        oSFNormsDataTable.Columns.Add(oSFNormsDataColumn)

        oSFNormsDataColumn = New DataColumn("RecallPeriodID", Type.GetType("System.Int32"))
        oSFNormsDataColumn.AllowDBNull = False
        oSFNormsDataTable.Columns.Add(oSFNormsDataColumn)
        oSFNormsKeyDataColumns(1) = oSFNormsDataColumn

        oSFNormsDataColumn = New DataColumn("Scale", Type.GetType("System.String"))
        oSFNormsDataColumn.AllowDBNull = False
        oSFNormsDataTable.Columns.Add(oSFNormsDataColumn)
        oSFNormsKeyDataColumns(2) = oSFNormsDataColumn

        oSFNormsDataColumn = New DataColumn("Category", Type.GetType("System.String"))
        oSFNormsDataColumn.AllowDBNull = False
        oSFNormsDataTable.Columns.Add(oSFNormsDataColumn)
        oSFNormsKeyDataColumns(3) = oSFNormsDataColumn

        oSFNormsDataColumn = New DataColumn("AgeStart", Type.GetType("System.Int32"))
        oSFNormsDataColumn.AllowDBNull = False
        oSFNormsDataTable.Columns.Add(oSFNormsDataColumn)
        oSFNormsKeyDataColumns(4) = oSFNormsDataColumn

        oSFNormsDataColumn = New DataColumn("AgeEnd", Type.GetType("System.Int32"))
        oSFNormsDataColumn.AllowDBNull = False
        oSFNormsDataTable.Columns.Add(oSFNormsDataColumn)
        oSFNormsKeyDataColumns(5) = oSFNormsDataColumn

        oSFNormsDataColumn = New DataColumn("NormSet", Type.GetType("System.String"))
        oSFNormsDataColumn.AllowDBNull = False
        oSFNormsDataTable.Columns.Add(oSFNormsDataColumn)
        oSFNormsKeyDataColumns(6) = oSFNormsDataColumn

        oSFNormsDataColumn = New DataColumn("Norm", Type.GetType("System.Double"))
        oSFNormsDataColumn.AllowDBNull = False
        oSFNormsDataTable.Columns.Add(oSFNormsDataColumn)

        oSFNormsDataTable.PrimaryKey = oSFNormsKeyDataColumns

        Try
            oSFNorms.Load(sXmlDocumentSourcePath)
            oSFNormsXmlNodeList = oSFNorms.SelectNodes(sXmlNormsRowPath)
            If oSFNormsXmlNodeList.Count = 0 Then
                sMessage = "ERR: SFNorms records NOT retrieved." & vbCrLf
                sMessage &= "XML Source: " & sXmlDocumentSourcePath & vbCrLf
                sMessage &= "XPath Expression: " & sXmlNormsRowPath & vbCrLf
                _LoadErrorEncountered = True
                _LoadErrorMessage = sMessage
            Else
                For Each oSFNormsXmlNode In oSFNormsXmlNodeList
                    'Get every row in the data set
                    oSFNormsDataTableRow = oSFNormsDataTable.NewRow

                    'Get the column values
                    For Each oSFNormsXmlAttribute In oSFNormsXmlNode.Attributes
                        Select Case oSFNormsXmlAttribute.Name
                            ' Survey ID, recall ID and age bounds must be whole-number text; CInt
                            ' on anything else throws, and the Catch records it as a load error.
                            Case "SurveyID", "AgeStart", "AgeEnd", "RecallPeriodID"
                                oSFNormsDataTableRow(oSFNormsXmlAttribute.Name) = CInt(oSFNormsXmlAttribute.Value)
                            Case "SurveyName", "NormSet", "Scale", "Category"
                                oSFNormsDataTableRow(oSFNormsXmlAttribute.Name) = oSFNormsXmlAttribute.Value
                            Case "Norm"
                                oSFNormsDataTableRow(oSFNormsXmlAttribute.Name) = Double.Parse(oSFNormsXmlAttribute.Value, modMain.enUS_NumberFormatInfo)
                        End Select
                    Next
                    oSFNormsDataTable.Rows.Add(oSFNormsDataTableRow)
                Next
            End If

        Catch oException As Exception
            _LoadErrorEncountered = True
            _LoadErrorMessage = oException.Message

        End Try

        'Return the dataTable 
        Return (oSFNormsDataTable)
    End Function
    ''' <summary>
    ''' Finds the norm row for the scale, survey name, recall period, project norm set, category and
    ''' age, then labels the rounded difference between ScaleScore and that norm. It returns empty
    ''' text when an error is already recorded or no row matches. A missing row is recorded as an
    ''' error except in the SF8 case below. The sentence starts with your or this individual's,
    ''' depending on ReportType.
    ''' </summary>
    Private Function getSFNormsScaleComparison(ByVal ScaleScore As Double, ByVal ScaleType As SFNormScaleTypes, ByVal SurveyType As SFNormSurveyTypes, ByVal RecallPeriodType As RecallPeriodTypes, ByVal Age As Integer, ByVal CategoryType As SFNormCategoryTypes) As String
        Dim sMessage As String

        Dim oSFNormsDataTable As DataTable
        Dim oSFNormsDataRows() As DataRow
        Dim oSFNormsDataRow As DataRow

        Dim sTmpHealth As String
        Dim dTmpAgeNorm As Double
        Dim dTmp As Double

        Dim sScaleComparison As String = String.Empty
        Dim sScaleComparisonFilter2 As String = String.Empty

        If _ReportType = "provider" Then
            sTmpHealth = "this individual's"
        Else
            sTmpHealth = "your"  'Instead of 'you'
        End If
        'Retrieve every row from the SFNorms data table
        oSFNormsDataTable = getSFNormsDataTable()

        'If the property is not empty, a load error has occurred in retrieving SF Norms (or loading the corresponding data structures)
        If Not Me.LoadErrorEncountered Then
            'Build the filter that will retrieve the age norm
            Select Case ScaleType

                ' The lead-in names emotional health for MCS and physical health for every other
                ' scale type.
                Case SFNormScaleTypes.MCS
                    sScaleComparison = sTmpHealth & " emotional health appears to be "
                Case Else
                    sScaleComparison = sTmpHealth & " physical health appears to be "
            End Select
            'Build the filter for different norm sets
            sScaleComparisonFilter2 = "Scale = '" & ScaleType.ToString & "'"
            ' SurveyName is matched against oCurrentSurvey.ScoringModule as resolved in this
            ' method's scope, not against the SurveyType argument; SurveyType only decides below
            ' whether a miss is an error. Scale and Category are matched on enum member names, so
            ' renaming PCS, MCS, Male, Female or Overall changes the filter text and must be
            ' mirrored in the XML.
            sScaleComparisonFilter2 &= " AND SurveyName = '" & oCurrentSurvey.ScoringModule & "' "
            ' The enum is converted back to its integer, so the filter holds 0, 1 or 2, matching
            ' the RecallPeriodID values in the XML.
            sScaleComparisonFilter2 &= " AND RecallPeriodID = " & CInt(RecallPeriodType) 'Data types coming in from the UI should be cast as numeric before concatenation
            sScaleComparisonFilter2 &= " AND NormSet = '" & modMain.oCurrentProject.NormSet & "'"
            sScaleComparisonFilter2 &= " AND Category = '" & CategoryType.ToString & "'"

            'Age range match
            sScaleComparisonFilter2 &= " AND ((AgeStart <= " & Age.ToString & " AND AgeEnd > " & Age.ToString & ")"
            'Age exact match
            sScaleComparisonFilter2 &= " OR (AgeStart = " & Age.ToString & " AND AgeEnd = " & Age.ToString & ")"
            ' A row passes the age test when AgeStart ≤ age < AgeEnd, when both bounds equal the
            ' age, or when AgeStart < age ≤ AgeEnd. With rows 18–24 and 25–34, age 24 matches only
            ' the first row, through the last test. When rows share a bound, such as 18–25 and
            ' 25–35, age 25 matches both, and the first row returned is used.
            sScaleComparisonFilter2 &= " OR (AgeStart < " & Age.ToString & " AND AgeEnd >= " & Age.ToString & "))"

            ' The table was loaded fresh for this call, so the PCS and MCS comparisons each read
            ' the norms file once.
            oSFNormsDataRows = oSFNormsDataTable.Select(sScaleComparisonFilter2)
            If oSFNormsDataRows.Length <> 0 Then
                oSFNormsDataRow = oSFNormsDataRows(0)
                dTmpAgeNorm = CType(oSFNormsDataRow("Norm"), Double)

                'calculate the difference from normal
                dTmp = Math.Round(ScaleScore - dTmpAgeNorm)
                ' The difference is rounded to a whole number first, halves going to even. A score
                ' of 43.6 against a norm of 50.2 gives -6.6, rounded to -7, which is worse. A
                ' difference of -10 or less is much worse, -5 to 5 is about the same, 6 to 9 is
                ' better, and 10 or more is much better.
                If dTmp <= -10 Then
                    sScaleComparison &= "much worse"
                ElseIf dTmp > -10 And dTmp < -5 Then
                    sScaleComparison &= "worse"
                ElseIf dTmp >= -5 And dTmp <= 5 Then
                    sScaleComparison &= "about the same"
                ElseIf dTmp > 5 And dTmp < 10 Then
                    sScaleComparison &= "better"
                Else
                    sScaleComparison &= "much better"
                End If

            Else
                'Is this a totally missing record, or just due to the filter?
                'We should only consider this an error if gender is known
                If SurveyType = SFNormSurveyTypes.SF8 And _
                    CategoryType <> SFNormCategoryTypes.Overall And _
                    (RecallPeriodType = RecallPeriodTypes.Acute Or RecallPeriodType = RecallPeriodTypes.TwentyFourHour) And _
                    Age <> -1 Then
                    ' No matching row is accepted without an error only for an SF8 survey with a
                    ' known gender, an Acute or 24-hour recall and a known age, and the comparison
                    ' is then left empty. Every other miss records a message naming survey, scale,
                    ' age and category.
                    sScaleComparison = String.Empty
                Else
                    sScaleComparison = String.Empty
                    sMessage = "ERR: SF norm record NOT retrieved." & vbCrLf
                    sMessage &= "Survey: " & SurveyType.ToString & vbCrLf
                    sMessage &= "Scale: " & ScaleType.ToString & vbCrLf
                    sMessage &= "Age: " & Age.ToString & vbCrLf
                    sMessage &= "Category: " & CategoryType.ToString & vbCrLf
                    _LoadErrorEncountered = True
                    _LoadErrorMessage = sMessage
                End If
            End If
        End If

        'Return the data found
        Return sScaleComparison
    End Function
    'Summary scores "WYSD" bullets
    '"What You Should Do" bullets for the state-of-health summary scores
    Private Function getWhatYouShouldDoSummaryScoresBullet(ByVal PCSScaleScore As Double, ByVal MCSScaleScore As Double, ByVal BulletID As Byte) As String
        ' Returns one What You Should Do sentence by ID from the two summary scores, using the
        ' same rules LoadReport writes into _MHSWhatDo. An ID other than 1, 2 or 3 returns empty
        ' text and records an error.
        Dim sBulletText As String
        Dim sMessage As String

        sBulletText = String.Empty
        Select Case BulletID
            Case 1
                ' Example: an MCS of 44 gives the next-visit sentence whatever the PCS. The
                ' parameters are Double, so a fractional MCS such as 45.5 fails the first two
                ' tests and reaches the third.
                If MCSScaleScore <= 42 Then
                    sBulletText = "Schedule today, an appointment with your doctor to discuss the impact that your personal and emotional problems are having on your life."
                ElseIf MCSScaleScore > 42 And MCSScaleScore <= 45 Then
                    sBulletText = "On your next visit to the doctor be sure to discuss the impact that your personal and emotional problems are having on your life."
                ElseIf MCSScaleScore > 45 And PCSScaleScore <= 40 Then
                    sBulletText = "On your next visit to the doctor be sure to discuss the impact health problems are having on your life."
                Else
                    sBulletText = String.Empty
                End If

            Case 2
                ' One month when the MCS is 45 or lower or the PCS is 40 or lower, three months
                ' otherwise. The final Else is reached only when a comparison cannot hold either
                ' way, as with NaN.
                If MCSScaleScore <= 45 Or PCSScaleScore <= 40 Then
                    sBulletText = "In one month, take this survey again to continue monitoring your progress."
                ElseIf PCSScaleScore > 40 And MCSScaleScore > 45 Then
                    sBulletText = "In three months, take this survey again to continue monitoring your progress."
                Else
                    sBulletText = String.Empty
                End If

            Case 3
                sBulletText = "By showing this report to your doctor or other health care provider, you can work together to make sure that your physical and mental health are as good as they can be."

            Case Else
                sBulletText = String.Empty
                sMessage = "ERR: Unrecognized 'What You Should Do' bullet ID '" & BulletID.ToString & "'." & vbCrLf
                _LoadErrorEncountered = True
                _LoadErrorMessage = sMessage

        End Select

        Return (sBulletText)
    End Function

    ''' <summary>
    ''' Labels the change from the previous score: a rise of 5 or more is better, a fall of 5 or
    ''' more is worse, and anything in between is same. Example: 47 now against 52 before is -5,
    ''' which is worse, while 48 against 52 is -4, which is same. Both inputs are whole numbers, so
    ''' the rounding leaves the difference unchanged.
    ''' </summary>
    Private Function getSummaryScaleScoreChangeText(ByVal CurrentScaleScore As Integer, ByVal PreviousScaleScore As Integer) As String
        Dim aScaleScoreChangeText As String
        Dim aSummaryScaleScoreChange As Double
        aScaleScoreChangeText = String.Empty
        aSummaryScaleScoreChange = CDbl(Math.Round(CurrentScaleScore - PreviousScaleScore))

        'The following business rule determines if the change in scores was substantial 
        'enough to indicate improvement, and to what degree
        If aSummaryScaleScoreChange >= 5 Then
            aScaleScoreChangeText = "better"
        ElseIf aSummaryScaleScoreChange < 5 And aSummaryScaleScoreChange > -5 Then
            aScaleScoreChangeText = "same"
        Else
            aScaleScoreChangeText = "worse"
        End If

        Return aScaleScoreChangeText
    End Function
    ''' <summary>
    ''' Its bands are shared with the pain impact text in LoadReport: under 40, 40 to 44, 45 to 55,
    ''' 56 to 60 and above 60. The trailing even or comma lets the caller append taking into account
    ''' the margin of error.
    ''' </summary>
    Private Function getSummaryScaleScoreChartDescriptionText(ByVal ScaleScore As Integer) As String
        Dim sTextDescription As String = String.Empty
        'The following business rule describes where the score lies relative to the average
        If ScaleScore < 40 Then
            sTextDescription = "very much below average, even"
        ElseIf ScaleScore >= 40 And ScaleScore < 45 Then
            sTextDescription = "below average,"
        ElseIf ScaleScore >= 45 And ScaleScore <= 55 Then
            sTextDescription = "about average,"
        ElseIf ScaleScore > 55 And ScaleScore <= 60 Then
            sTextDescription = "above average,"
        Else
            sTextDescription = "very much above average, even"
        End If
        Return sTextDescription
    End Function
    ''' <summary>
    ''' Builds a Your Progress sentence. Without a usable previous session, every ID, including an
    ''' unknown one, returns the first-time text, which is why LoadReport can call it before the
    ''' session history is read. With a previous session, ID 1 lists the changed summary scores and
    ''' ID 2 is fixed text.
    ''' </summary>
    Private Function getProgressSummaryScoresBullet(ByVal PCSScaleScoreChangeText As String, ByVal MCSScaleScoreChangeText As String, ByVal BulletID As Byte) As String
        Dim sBulletText As String
        Dim sMessage As String
        Dim scalesHaveChanged As Boolean
        sBulletText = String.Empty
        scalesHaveChanged = False
        If Not HasMultipleSessions Then
            If _ReportType = "provider" Then
                sBulletText = "This is the first time the individual has completed the survey.  We will report changes in scores the next time the individual completes this survey. "
            Else
                sBulletText = "This is the first time you have completed the survey.  We will report changes in scores the next time you complete this survey."
            End If
        Else
            ' This prefix is used only by bullet 1; bullet 2 and unknown IDs replace it entirely.
            If _ReportType = "provider" Then
                sBulletText = "This individual's"
            Else
                sBulletText = "Your"
            End If
            Select Case BulletID
                Case 1 'the scales that have changed
                    ' A change text counts as changed whenever it is not same, so both better and
                    ' worse qualify. Example: PHS worse and MHS same give Your physical health
                    ' summary score changed significantly..., and two same texts return empty text
                    ' rather than the bare prefix.
                    If (PCSScaleScoreChangeText <> "same") And (MCSScaleScoreChangeText <> "same") Then
                        sBulletText &= " physical and mental health summary scores"
                        scalesHaveChanged = True
                    ElseIf PCSScaleScoreChangeText <> "same" Then
                        sBulletText &= " physical health summary score"
                        scalesHaveChanged = True
                    ElseIf MCSScaleScoreChangeText <> "same" Then
                        sBulletText &= " mental health summary score"
                        scalesHaveChanged = True
                    End If
                    If scalesHaveChanged Then
                        sBulletText &= " changed significantly compared to the last time the survey was taken.  Be sure to mention this to your doctor."
                    Else
                        sBulletText = String.Empty
                    End If
                Case 2
                    sBulletText = "The margin of error can cause small changes in scores.  This survey focuses on changes of 5 points or more.  However, you should always report to your doctor changes that are important to you."
                Case Else
                    sBulletText = String.Empty
                    sMessage = "ERR: Unrecognized 'Your Progress' bullet ID '" & BulletID.ToString & "'." & vbCrLf
                    _LoadErrorEncountered = True
                    _LoadErrorMessage = sMessage
            End Select
        End If
        Return sBulletText
    End Function

    ''' <summary>
    ''' Example: a provider report with a PHS of 42 gives This individual's physical health score is
    ''' below average, taking into account the margin of error. Any scale type other than PCS is
    ''' worded as mental health.
    ''' </summary>
    Private Function getSummaryScoreChartSummary(ByVal ScaleScore As Integer, ByVal ScaleType As SFNormScaleTypes) As String
        Dim sTextDescription As String = String.Empty

        If _ReportType = "provider" Then
            sTextDescription = "This individual's"
        Else
            sTextDescription = "Your"
        End If

        If ScaleType = SFNormScaleTypes.PCS Then
            sTextDescription &= " physical health"
        Else
            sTextDescription &= " mental health"
        End If
        sTextDescription &= " score is"
        sTextDescription &= " " & getSummaryScaleScoreChartDescriptionText(ScaleScore)
        sTextDescription &= " taking into account the margin of error."
        Return sTextDescription
    End Function

    ''' <summary>
    ''' The values match the project's RecallPeriodID codes used by LoadReport, and the integer of a
    ''' member is written into the norms filter.
    ''' </summary>
    Private Enum RecallPeriodTypes
        Standard = 0
        Acute = 1
        TwentyFourHour = 2
    End Enum
    ''' <summary>
    ''' ToString of these members is matched against the Category attribute in the norms XML;
    ''' Overall is chosen when gender is unknown.
    ''' </summary>
    Private Enum SFNormCategoryTypes
        Male = 1
        Female = 2
        Overall = 3
    End Enum

    ''' <summary>
    ''' ToString gives PCS or MCS for the Scale filter, and MCS also selects the emotional-health
    ''' wording.
    ''' </summary>
    Private Enum SFNormScaleTypes
        PCS = 1
        MCS = 2
    End Enum
    ''' <summary>
    ''' LoadReport passes the project's SurveyID converted to this type. SF8 is the only value that
    ''' changes behaviour, and only when no norm row matches.
    ''' </summary>
    Private Enum SFNormSurveyTypes
        SF36V1 = 1
        SF36V2 = 2
        SF12V1 = 3
        SF12V2 = 4
        SF8 = 5
    End Enum

End Class
