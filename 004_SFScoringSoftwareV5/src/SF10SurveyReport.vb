' Builds the figures and sentences for one child's SF-10 score report. LoadReport is the single
' entry point. It loads the project to get the survey ID and the recall wording, then loads one
' survey record and rejects it unless both summary scores are known and the age is 5 to 18. It
' then fills the current scores, the age label, the advice bullets and the chart sentences. Next
' it loads the member by the survey's user ID and scans that member's sessions for a record after
' the current one, to fill the previous-score fields. Results sit in private fields behind
' read-only properties, so callers must call LoadReport and check Loaded or LoadErrorEncountered
' before reading them.
Option Compare Text
Option Strict Off
Option Explicit On

Imports SF10Scoring

''' <summary>
''' LoadReport fills every result. The text helpers compute only from their arguments and from this
''' instance's SurveyID and _AgeLabel.
''' </summary>
Public Class SF10SurveyReport

    Private Enum SFNormSurveyTypes
        SF36V1 = 1
        SF36V2 = 2
        SF12V1 = 3
        SF12V2 = 4
        SF8 = 5
    End Enum

    Private Enum SFNormScaleTypes
        PCS = 1
        MCS = 2
    End Enum

    ''' <summary>
    ''' Assigned in LoadMember from the member's gender code, with Overall when the code is neither
    ''' M nor F.
    ''' </summary>
    Private Enum SFNormCategoryTypes
        Male = 1
        Female = 2
        Overall = 3
    End Enum

    ''' <summary>
    ''' Matched against the project's RecallPeriodID in LoadReport to choose the recall wording. An
    ''' ID outside 0 to 2 leaves SurveyRecallText as it was, because LoadReport does not reset it.
    ''' </summary>
    Private Enum RecallPeriodTypes
        Standard = 0
        Acute = 1
        TwentyFourHour = 2
    End Enum

#Region "Objects - Migrated from the SF36"
    ''' <summary>
    ''' Filled by LoadMember from the member record, not from the survey, and then used by
    ''' LoadReport for the session lookup.
    ''' </summary>
    Private _SystemUserID As String = String.Empty
    ReadOnly Property SystemUserID() As String
        Get
            Return _SystemUserID
        End Get
    End Property

    Private _FullName As String = String.Empty
    ReadOnly Property FullName() As String
        Get
            ' IIf returns Object, which is converted back to String because Option Strict is Off.
            ' The empty test uses text comparison under Option Compare Text.
            Return IIf(_FullName = String.Empty, "Unknown", _FullName)
        End Get
    End Property

    ''' <summary>
    ''' Integer.MinValue marks an age not yet loaded. LoadReport stores only ages that passed its 5
    ''' to 18 check.
    ''' </summary>
    Private _Age As Integer = Integer.MinValue
    ReadOnly Property Age() As String
        Get
            ' Returns a String so the sentinel can be shown as "Unknown". A real age such as 9 is
            ' converted implicitly to "9".
            Return IIf(_Age = Integer.MinValue, "Unknown", _Age)
        End Get
    End Property

    ''' <summary>
    ''' Age-range label from getChildAgeRange, for example "8 to 10". It is empty if the lookup
    ''' failed, and both chart sentences embed it as is.
    ''' </summary>
    Private _AgeLabel As String = String.Empty
    Friend ReadOnly Property AgeLabel() As String
        Get
            Return _AgeLabel
        End Get
    End Property


    Private _Gender As String = String.Empty
    ReadOnly Property Gender() As String
        Get
            ' Whitespace-only values count as unknown here. LoadMember always stores Male, Female
            ' or Unknown, so the fallback applies only before a member has been read.
            Return IIf(_Gender.Trim = String.Empty, "Unknown", _Gender)
        End Get
    End Property

    ''' <summary>
    ''' Set from the project in LoadReport. getChildAgeRange uses it to pick the age-range map, so
    ''' the project must load before the age label is computed.
    ''' </summary>
    Private _SurveyID As Integer = Integer.MinValue
    ReadOnly Property SurveyID() As Integer
        Get
            Return _SurveyID
        End Get
    End Property

    ''' <summary>
    ''' Has no default value. LoadReport overwrites it with its report-type argument once the
    ''' project loads, and callers may also set it directly.
    ''' </summary>
    Private _ReportType As String
    Public Property ReportType() As String
        Get
            Return _ReportType
        End Get
        Set(ByVal Value As String)
            _ReportType = Value
        End Set
    End Property

    Private _SurveyName As String = String.Empty
    ReadOnly Property SurveyName() As String
        Get
            Return _SurveyName
        End Get
    End Property

    ''' <summary>
    ''' Public field beside a read-only property, so code outside the class can also write the
    ''' project name directly.
    ''' </summary>
    Public _ProjectName As String = String.Empty
    ReadOnly Property ProjectName() As String
        Get
            Return _ProjectName
        End Get
    End Property

    ''' <summary>
    ''' Like _RecordID and _UserID below, a public field whose property swaps an empty value for
    ''' "Unknown".
    ''' </summary>
    Public _SystemRecordID As String = String.Empty
    Public ReadOnly Property SystemRecordID() As String
        Get
            Return IIf(_SystemRecordID = String.Empty, "Unknown", _SystemRecordID)
        End Get
    End Property

    Public _RecordID As String = String.Empty
    Public ReadOnly Property RecordID() As String
        Get
            Return IIf(_RecordID = String.Empty, "Unknown", _RecordID)
        End Get
    End Property

    Public _UserID As String = String.Empty
    Public ReadOnly Property UserID() As String
        Get
            Return IIf(_UserID = String.Empty, "Unknown", _UserID)
        End Get
    End Property

    ''' <summary>
    ''' Set from the current survey's date, so after a successful load it equals CurrentSurveyDate.
    ''' </summary>
    Private _ReportDate As Date = Date.MinValue
    ReadOnly Property ReportDate() As Date
        Get
            Return _ReportDate
        End Get
    End Property

    Private _CurrentSurveyDate As Date = Date.MinValue
    ReadOnly Property CurrentSurveyDate() As Date
        Get
            Return _CurrentSurveyDate
        End Get
    End Property

    '---------------------------------------------
    Private _CurrentPhysicalHealthSummary As Integer = Integer.MinValue
    ''' <summary>
    ''' Whole-number summary score. LoadReport rounds the survey's double with Math.Round, which
    ''' rounds halves to even, so 52.5 becomes 52 and 53.5 becomes 54. Integer.MinValue means not
    ''' loaded.
    ''' </summary>
    ReadOnly Property CurrentPhysicalHealthSummary() As Integer
        Get
            Return _CurrentPhysicalHealthSummary
        End Get
    End Property

    Private _CurrentMentalHealthSummary As Integer = Integer.MinValue
    ReadOnly Property CurrentMentalHealthSummary() As Integer
        Get
            Return _CurrentMentalHealthSummary
        End Get
    End Property

    '---------------------------------------------
    Private _PreviousSurveyDate As Date = Date.MinValue
    ''' <summary>
    ''' Date.MinValue here, and Integer.MinValue in the two scores below, mean there is no
    ''' comparison session. LoadReport resets all three at the start of each load and fills them
    ''' only when HasMultipleSessions is True.
    ''' </summary>
    ReadOnly Property PreviousSurveyDate() As Date
        Get
            Return _PreviousSurveyDate
        End Get
    End Property

    Private _PreviousPhysicalHealthSummary As Integer = Integer.MinValue
    ReadOnly Property PreviousPhysicalHealthSummary() As Integer
        Get
            Return _PreviousPhysicalHealthSummary
        End Get
    End Property

    Private _PreviousMentalHealthSummary As Integer = Integer.MinValue
    ReadOnly Property PreviousMentalHealthSummary() As Integer
        Get
            Return _PreviousMentalHealthSummary
        End Get
    End Property
    '---------------------------------------------

#End Region

    '---------------------------------------------
    Private _SummaryScoresWYSDBullet1 As String = String.Empty
    ''' <summary>
    ''' Bullet 1 holds the psychosocial advice and bullet 2 the physical advice, each chosen by age
    ''' band and unrounded score. Both stay as they were if the survey record did not load.
    ''' </summary>
    ReadOnly Property SummaryScoresWYSDBullet1() As String
        Get
            Return _SummaryScoresWYSDBullet1
        End Get
    End Property

    Private _SummaryScoresWYSDBullet2 As String = String.Empty
    ReadOnly Property SummaryScoresWYSDBullet2() As String
        Get
            Return _SummaryScoresWYSDBullet2
        End Get
    End Property

    Private _MentalHealthSummaryProgressChangeText As String = String.Empty
    ReadOnly Property MentalHealthSummaryProgressChangeText() As String
        Get
            Return _MentalHealthSummaryProgressChangeText
        End Get
    End Property

    Private _PhysicalHealthSummaryProgressChangeText As String = String.Empty
    ReadOnly Property PhysicalHealthSummaryProgressChangeText() As String
        Get
            Return _PhysicalHealthSummaryProgressChangeText
        End Get
    End Property

    ''' <summary>
    ''' Full sentences built by getPSSChartSummary and getPHSChartSummary. Unlike the bullets, they
    ''' are set even when the survey's Loaded flag is False.
    ''' </summary>
    Private _MentalHealthChartSummaryText As String = String.Empty
    ReadOnly Property MentalHealthChartSummaryText() As String
        Get
            Return _MentalHealthChartSummaryText
        End Get
    End Property

    Private _PhysicalHealthChartSummaryText As String = String.Empty
    ReadOnly Property PhysicalHealthChartSummaryText() As String
        Get
            Return _PhysicalHealthChartSummaryText
        End Get
    End Property
    '---------------------------------------------

    Private _HasMultipleSessions As Boolean = False
    ''' <summary>
    ''' True only when the member loaded and the current record was found in the session list with
    ''' at least one session after it.
    ''' </summary>
    ReadOnly Property HasMultipleSessions() As Boolean
        Get
            Return _HasMultipleSessions
        End Get
    End Property

    Private _HasMemberInfo As Boolean = False
    ReadOnly Property HasMemberInfo() As Boolean
        Get
            Return _HasMemberInfo
        End Get
    End Property

    Private _SurveyRecallText As String = String.Empty
    ReadOnly Property SurveyRecallText() As String
        Get
            Return _SurveyRecallText
        End Get
    End Property

    ''' <summary>
    ''' After LoadReport, Loaded and LoadErrorEncountered are never both True, because every failure
    ''' path returns or branches away before Loaded is set.
    ''' </summary>
    Private _Loaded As Boolean = False
    ReadOnly Property Loaded() As Boolean
        Get
            Return _Loaded
        End Get
    End Property

    Private _LoadErrorEncountered As Boolean = False
    ReadOnly Property LoadErrorEncountered() As Boolean
        Get
            Return _LoadErrorEncountered
        End Get
    End Property

    Private _LoadErrorMessage As String = String.Empty
    ReadOnly Property LoadErrorMessage() As String
        Get
            Return _LoadErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Sets the same status values as the field initializers. LoadReport repeats this reset, so an
    ''' instance can be reused.
    ''' </summary>
    Public Sub New()
        _Loaded = False
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty
    End Sub

    ''' <summary>
    ''' Loads the project, then the SF-10 record, then the member and their sessions. On success
    ''' Loaded is True. On failure LoadErrorEncountered and LoadErrorMessage are set and Loaded
    ''' stays False. The status fields, the member and session flags and the previous survey's
    ''' values are reset first so the same instance can be loaded again.
    ''' </summary>
    Public Sub LoadReport(ByVal ProjectID As String, ByVal SystemRecordID As String, ByVal DataSource As String, sReportType As String)

        Dim iNdx As Integer
        Dim oMember As Member
        Dim oMemberSessionsData As MemberSessionsData
        ' The project supplies the survey ID, survey name and recall period. Nothing else in the
        ' method runs unless the project loads.
        Dim oThisProject As New SFScoringSoftwareV5.Project
        oMember = New Member()
        Dim oSF10Survey As New SurveyData()
        Dim sSF10UserID As String = String.Empty

        ' Current-survey fields, names and texts are not reset here. After a failed reload they
        ' still hold the values from the earlier load.
        _Loaded = False
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty
        _HasMemberInfo = False
        _HasMultipleSessions = False
        _PreviousSurveyDate = Date.MinValue
        _PreviousPhysicalHealthSummary = Integer.MinValue
        _PreviousMentalHealthSummary = Integer.MinValue

        'Load the Project
        oThisProject.Load(ProjectID, DataSource)
        ' On failure, the Else branch prefers the project's own error message and falls back to a
        ' not-found message that names the ID.
        If oThisProject.Loaded Then
            With Me
                ._SurveyID = oThisProject.SurveyID
                ._SurveyName = oThisProject.SurveyName
                ' Example: RecallPeriodID 1 gives "past week".
                Select Case oThisProject.RecallPeriodID
                    Case RecallPeriodTypes.Standard
                        ._SurveyRecallText = "past 4 weeks"
                    Case RecallPeriodTypes.Acute
                        ._SurveyRecallText = "past week"
                    Case RecallPeriodTypes.TwentyFourHour
                        ._SurveyRecallText = "past 24 hours"
                End Select
            End With

            'Replace bullets with overall project name and report type, not based on grades
            With Me
                ._ProjectName = oThisProject.ProjectName
                ._ReportType = sReportType
            End With

            'Load the SF-10 record based on the provided SystemRecordID
            oSF10Survey.Load(SystemRecordID, DataSource)

            ' Check scores and age: if either PHS or PSS is unknown, or the Age is unknown or out of range,
            ' skip this response's report.
            If oSF10Survey.PHS = Double.MinValue _
                Or oSF10Survey.PSS = Double.MinValue _
                    Or oSF10Survey.Age = Integer.MinValue _
                    Or oSF10Survey.Age < 5 _
                    Or oSF10Survey.Age > 18 Then

                ' Loaded stays False and the member is never loaded. The survey ID, survey name,
                ' recall text, project name and report type set above are already in place.
                Me._LoadErrorEncountered = True
                Me._LoadErrorMessage = "The Report cannot be generated because either the PHS or PSS Score is unknown" & _
                                        " or the Age is invalid (must be 5-18). "
                Return
            End If
            ' When the survey record did not load, an empty user ID is passed to LoadMember.
            sSF10UserID = IIf(oSF10Survey.Loaded = True, oSF10Survey.SystemUserID, String.Empty)

            'Load SF-10 current
            If oSF10Survey.Loaded Then
                With Me
                    ._CurrentSurveyDate = oSF10Survey.SurveyDate
                    ._SystemRecordID = oSF10Survey.SystemRecordID
                    ._RecordID = oSF10Survey.RecordID
                    ._Age = oSF10Survey.Age
                    ._ReportDate = oSF10Survey.SurveyDate
                    ' Scores are stored rounded, but the advice and chart texts below are chosen
                    ' from the unrounded doubles.
                    ._CurrentPhysicalHealthSummary = Math.Round(oSF10Survey.PHS)
                    ._CurrentMentalHealthSummary = Math.Round(oSF10Survey.PSS)
                    ' Must run before the chart summaries just after this block, which read
                    ' _AgeLabel. It also depends on _SurveyID being set above.
                    ._AgeLabel = getChildAgeRange(oSF10Survey.Age)
                    ' Example: age 9 with PSS 50.0 falls between 45.7913 and 52.6756, so bullet 1
                    ' is the "similar to or somewhat lower" text.
                    ._SummaryScoresWYSDBullet1 = getPSSWhatYouShouldDo(oSF10Survey.Age, oSF10Survey.PSS)
                    ._SummaryScoresWYSDBullet2 = getPHSWhatYouShouldDo(oSF10Survey.Age, oSF10Survey.PHS)
                End With
            End If
            ' Runs outside the Loaded check, on whatever PHS, PSS and Age the survey object holds.
            ' Any age outside 5 to 18 has already returned above.
            Me._PhysicalHealthChartSummaryText = getPHSChartSummary(oSF10Survey.PHS, oSF10Survey.Age)
            Me._MentalHealthChartSummaryText = getPSSChartSummary(oSF10Survey.PSS, oSF10Survey.Age)

            'Load the Member information
            oMember = LoadMember(sSF10UserID, DataSource)

            ' LoadMember fills the name, gender and user IDs even when the member record does not
            ' load. Only the session scan depends on Loaded.
            If oMember.Loaded Then

                _HasMemberInfo = True
                _HasMultipleSessions = False

                'Check if this is a multi-session survey for this child by checking the MemberSessionData
                'Load all the users survey sessions
                oMemberSessionsData = New MemberSessionsData()
                ' Uses the SystemUserID that LoadMember just stored from the member, not the
                ' survey's user ID.
                oMemberSessionsData.Load(Me.SystemUserID, DataSource, "")

                ' Items are read by index from 1 to Count. Example: with sessions A, B and C and B
                ' current, the match comes at index 2, so index 3 (C) becomes the comparison
                ' survey and the loop ends. If C is current, or the current record is absent, the
                ' flag stays False.
                For iNdx = 1 To oMemberSessionsData.Count
                    oSF10Survey = oMemberSessionsData.Item(iNdx)

                    'Only the current SF-10 is in the Sessions and it is not the Latest because we found another one
                    If oSF10Survey.SystemRecordID = SystemRecordID And iNdx < oMemberSessionsData.Count Then
                        'There is a Session after this one so it must be the "latest"
                        iNdx = iNdx + 1
                        ' oSF10Survey now refers to the following session, not the current survey.
                        ' The code below reads it only when the flag is set.
                        oSF10Survey = oMemberSessionsData.Item(iNdx)
                        _HasMultipleSessions = True
                        Exit For
                    End If
                Next

                'Load SF-10 previous - if a previous is found.
                If HasMultipleSessions = True Then
                    ' Previous scores are rounded the same way as the current ones, so the two
                    ' compare as integers.
                    With Me
                        ._PreviousSurveyDate = oSF10Survey.SurveyDate
                        ._PreviousPhysicalHealthSummary = Math.Round(oSF10Survey.PHS)
                        ._PreviousMentalHealthSummary = Math.Round(oSF10Survey.PSS)
                    End With
                End If


            End If

            ' Set whenever the project loaded and the score and age check passed, whatever the
            ' Loaded flags of the survey and member objects were.
            Me._Loaded = True

        Else
            _LoadErrorEncountered = True
            ' Example: an unknown ProjectID "P1", with no error from the project, gives "ERR:
            ' Project ID 'P1' NOT FOUND."
            _LoadErrorMessage = IIf(oThisProject.LoadErrorEncountered, oThisProject.LoadErrorMessage, "ERR: Project ID '" & ProjectID & "' NOT FOUND.")
        End If
    End Sub

    ''' <summary>
    ''' Loads the member for a user ID and copies its system user ID, trimmed full name, gender
    ''' label and user ID into this report. It returns the member so the caller can check Loaded.
    ''' </summary>
    Private Function LoadMember(ByVal sSystemUserID As String, ByVal sDataSource As String) As Member

        Dim eNormCategory As SFNormCategoryTypes
        Dim oMember As New Member()

        ' Connection errors are swallowed, so a failure here shows only as the member not loading.
        Try
            Call OpenConnection(oCurrentProject.ProjectPath)
        Catch ex2 As Exception
        End Try

        oMember.LoadBySystemUserID(sSystemUserID, sDataSource)

        With Me
            ._SystemUserID = oMember.SystemUserID.ToString()
            ' Trim removes the joining space when one name part is empty. With both parts empty,
            ' FullName reports "Unknown".
            ._FullName = String.Concat(oMember.FirstName, " ", oMember.LastName).Trim()
            ' Under Option Compare Text the Case labels also match lowercase m and f. Anything
            ' else, including an empty code, becomes Unknown with the Overall category.
            Select Case GetGender(oMember.Gender)
                Case "M"
                    ._Gender = "Male"
                    eNormCategory = SFNormCategoryTypes.Male
                Case "F"
                    ._Gender = "Female"
                    eNormCategory = SFNormCategoryTypes.Female
                Case Else
                    ._Gender = "Unknown"
                    eNormCategory = SFNormCategoryTypes.Overall
            End Select
            ._UserID = oMember.UserID

        End With

        Return oMember

    End Function

    ''' <summary>
    ''' Maps a whole-number score to a phrase by bands: below 40, 40 to 44, 45 to 55, 56 to 60, and
    ''' above 60. Example: 55 gives "about average," and 61 gives "very much above average, even".
    ''' The trailing comma or "even" is part of the phrase.
    ''' </summary>
    Private Function getSummaryScaleScoreChartDescriptionText(ByVal ScaleScore As Integer) As String
        Dim ScoreDescription As String = String.Empty
        If ScaleScore < 40 Then
            ScoreDescription = "very much below average, even"
        ElseIf ScaleScore >= 40 And ScaleScore < 45 Then
            ScoreDescription = "below average,"
        ElseIf ScaleScore >= 45 And ScaleScore <= 55 Then
            ScoreDescription = "about average,"
        ElseIf ScaleScore > 55 And ScaleScore <= 60 Then
            ScoreDescription = "above average,"
        Else
            ScoreDescription = "very much above average, even"
        End If
        Return ScoreDescription

    End Function
    ''' <summary>
    ''' Chooses the psychosocial advice by age band. A score at or above the band's upper cutoff
    ''' gives the higher text, one at or below the lower cutoff gives the significantly-lower text,
    ''' and anything between gives the middle text. Ages outside 5 to 18 match no case and return an
    ''' empty string.
    ''' </summary>
    Private Function getPSSWhatYouShouldDo(ByVal iChildAge As Integer, ByVal PSSScore As Double) As String

        Dim AboveAverageStandardText As String = String.Empty
        Dim BelowAverageStandardText As String = String.Empty
        Dim SignificantlyBelowAverageStandardText As String = String.Empty
        Dim ReturnText As String = String.Empty

        AboveAverageStandardText = "Your child's Psychosocial Health Score is similar to or somewhat higher than" & _
            " the average score in the US general population for a child this age.  However, please consult your " & _
            "pediatrician if you have any concerns about your child's psychosocial health."

        BelowAverageStandardText = "Your child's Psychosocial Health Score is similar to or somewhat lower than" & _
            " the average score in the US general population for a child this age.  You may want to share this " & _
            "information with your pediatrician if you have any concerns about your child's psychosocial health."

        SignificantlyBelowAverageStandardText = "Your child's Psychosocial Health Score is significantly lower" & _
            " than the average score in the US general population for a child this age.  You may want to share this" & _
            " information with your pediatrician and discuss ways to improve your child's psychosocial health."

        ' Each band holds its own literal cutoffs, so changing one band leaves the others alone.
        ' Ages 6 and 7 and ages 8 to 10 happen to share the lower cutoff 45.7913.
        Select Case iChildAge
            Case 5
                'PSS_above_Avg if exact + 0 OR above avg +0 z-score   53.3792
                'PSS_below_avg if below -.67 z score  45.2682 
                If PSSScore >= 53.3792 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PSSScore <= 45.2682 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 6, 7
                'PSS_above_Avg if exact + 0 OR above avg +0 z-score   52.7738 
                'PSS_below_avg if below -.67 z score  45.7913
                If PSSScore >= 52.7738 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PSSScore <= 45.7913 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 8, 9, 10
                'PSS_above_Avg if exact + 0 OR above avg +0 z-score   52.6756 
                'PSS_below_avg if below -.67 z score  45.7913
                If PSSScore >= 52.6756 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PSSScore <= 45.7913 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 11, 12
                'PSS_above_Avg if exact + 0 OR above avg +0 z-score   52.7448 
                'PSS_below_avg if below -.67 z score  45.0791
                If PSSScore >= 52.7448 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PSSScore <= 45.0791 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 13, 14, 15
                'PSS_above_Avg if exact + 0 OR above avg +0 z-score   52.1717
                'PSS_below_avg if below -.67 z score  45.551
                If PSSScore >= 52.1717 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PSSScore <= 45.551 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 16, 17, 18
                'PSS_above_Avg if exact + 0 OR above avg +0 z-score   53.06538
                'PSS_below_avg if below -.67 z score  44.73154
                If PSSScore >= 53.06538 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PSSScore <= 44.73154 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

        End Select

        Return ReturnText

    End Function

    ''' <summary>
    ''' Same structure as getPSSWhatYouShouldDo, with physical wording and its own upper cutoffs.
    ''' Several lower cutoffs equal the psychosocial ones, such as 45.2682 for age 5.
    ''' </summary>
    Private Function getPHSWhatYouShouldDo(ByVal iChildAge As Integer, ByVal PHSScore As Double) As String

        Dim AboveAverageStandardText As String = String.Empty
        Dim BelowAverageStandardText As String = String.Empty
        Dim SignificantlyBelowAverageStandardText As String = String.Empty
        Dim ReturnText As String = String.Empty

        AboveAverageStandardText = "Your child's Physical Health Score is similar to or somewhat higher" & _
            " than the average score in the US general population for a child this age.  However, please " & _
            "consult your pediatrician if you have any concerns about your child's physical health."

        BelowAverageStandardText = "Your child's Physical Health Score is similar to or somewhat lower than" & _
            " the average score in the US general population for a child this age.  You may want to share this " & _
            "information with your pediatrician if you have any concerns about your child's physical health."

        SignificantlyBelowAverageStandardText = "Your child's Physical Health Score is significantly lower" & _
            " than the average score in the US general population for a child this age.  You may want to share this" & _
            " information with your pediatrician and discuss ways to improve your child's physical health."


        ' Example: age 14 with PHS 48.0 is above 45.551 and below 52.3235, so the middle text is
        ' returned.
        Select Case iChildAge
            Case 5
                'PHS_above_Avg if exact + 0 OR above avg +0 z-score   52.2643 
                'PHS_below_avg if below -.67 z score  45.2682 
                If PHSScore >= 52.2643 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PHSScore <= 45.2682 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 6, 7
                'PHS_above_Avg if exact + 0 OR above avg +0 z-score   52.7759 
                'PHS_below_avg if below -.67 z score  45.7913
                If PHSScore >= 52.7759 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PHSScore <= 45.7913 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 8, 9, 10
                'PHS_above_Avg if exact + 0 OR above avg +0 z-score   52.4583
                'PHS_below_avg if below -.67 z score  45.754
                If PHSScore >= 52.4583 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PHSScore <= 45.754 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 11, 12
                'PHS_above_Avg if exact + 0 OR above avg +0 z-score   52.1584 
                'PHS_below_avg if below -.67 z score  45.0791
                If PHSScore >= 52.1584 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PHSScore <= 45.0791 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 13, 14, 15
                'PHS_above_Avg if exact + 0 OR above avg +0 z-score   52.3235
                'PHS_below_avg if below -.67 z score  45.551
                If PHSScore >= 52.3235 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PHSScore <= 45.551 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 16, 17, 18
                'PHS_above_Avg if exact + 0 OR above avg +0 z-score   52.10547
                'PHS_below_avg if below -.67 z score  44.73154
                If PHSScore >= 52.10547 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PHSScore <= 44.73154 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

        End Select

        Return ReturnText

    End Function

    ''' <summary>
    ''' Builds the physical chart sentence from three bands with the same cutoffs as
    ''' getPHSWhatYouShouldDo. The score is first rounded to four decimals, and the result is
    ''' wrapped with the age label.
    ''' </summary>
    Private Function getPHSChartSummary(ByVal PHSScore As Double, ByVal iChildAge As Integer) As String

        Dim AboveAverageStandardText As String = String.Empty
        Dim BelowAverageStandardText As String = String.Empty
        Dim SignificantlyBelowAverageStandardText As String = String.Empty
        Dim ReturnText As String = String.Empty

        AboveAverageStandardText = "about the same as or somewhat above the US average"
        BelowAverageStandardText = "about the same as or somewhat below"
        SignificantlyBelowAverageStandardText = "significantly below the US average"

        ' Rounding can lift a score just under a cutoff onto it. Example: age 9 with PHS 52.45829
        ' rounds to 52.4583, so the chart says above average, while getPHSWhatYouShouldDo, using
        ' the raw score, gives the middle advice.
        PHSScore = Math.Round(PHSScore, 4)

        Select Case iChildAge
            Case 5
                'PHS_above_Avg if exact + 0 OR above avg +0 z-score  52.2643  
                'PHS_below_avg if below -.67 z score  45.2682 
                If PHSScore >= 52.2643 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PHSScore <= 45.2682 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 6, 7
                'PHS_above_Avg if exact + 0 OR above avg +0 z-score   52.7759 
                'PHS_below_avg if below -.67 z score  45.7913 
                If PHSScore >= 52.7759 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PHSScore <= 45.7913 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 8, 9, 10
                'PHS_above_Avg if exact + 0 OR above avg +0 z-score  52.4583 
                'PHS_below_avg if below -.67 z score  45.754 
                If PHSScore >= 52.4583 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PHSScore <= 45.754 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 11, 12
                'PHS_above_Avg if exact + 0 OR above avg +0 z-score   52.1584 
                'PHS_below_avg if below -.67 z score  45.0791
                If PHSScore >= 52.1584 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PHSScore <= 45.0791 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 13, 14, 15
                'PHS_above_Avg if exact + 0 OR above avg +0 z-score   52.3235 
                '   PHS_below_avg if below -.67 z score  45.551
                If PHSScore >= 52.3235 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PHSScore <= 45.551 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 16, 17, 18
                'PHS_above_Avg if exact + 0 OR above avg +0 z-score   52.10547
                'PHS_below_avg if below -.67 z score  44.73154
                If PHSScore >= 52.10547 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PHSScore <= 44.73154 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

        End Select

        ' _AgeLabel must already be set. Example: age 9 in a range labelled 8 to 10 reads "for a
        ' child aged 8 to 10 taking into account the margin of error."
        ReturnText = "Your child's physical summary score is " & ReturnText & " for a child aged " & Me._AgeLabel & " taking into account the margin of error."

        Return ReturnText

    End Function

    ''' <summary>
    ''' Uses four bands instead of three. At or above the top cutoff is significantly above,
    ''' strictly above the middle cutoff is above, at or below the low cutoff is significantly
    ''' below, and the rest gets the middle phrase. The middle cutoffs equal the upper cutoffs of
    ''' getPSSWhatYouShouldDo.
    ''' </summary>
    Private Function getPSSChartSummary(ByVal PSSScore As Double, ByVal iChildAge As Integer) As String

        Dim SignificantlyAboveAverageText As String = String.Empty
        Dim AboveAverageStandardText As String = String.Empty
        Dim BelowAverageStandardText As String = String.Empty
        Dim SignificantlyBelowAverageStandardText As String = String.Empty
        Dim ReturnText As String = String.Empty

        SignificantlyAboveAverageText = "significantly above the US average"
        AboveAverageStandardText = "about the same as or somewhat above the US average"
        BelowAverageStandardText = "about the same as or somewhat below"
        SignificantlyBelowAverageStandardText = "significantly below the US average"

        PSSScore = Math.Round(PSSScore, 4)

        Select Case iChildAge
            Case 5
                'PSS_above_Avg if exact + 0 OR above avg +0 z-score  59.299
                'PSS_below_avg if below -.67 z score  53.3792
                If PSSScore >= 59.299 Then
                    ReturnText = SignificantlyAboveAverageText
                ElseIf PSSScore > 53.3792 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PSSScore <= 47.4594 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            ' The low cutoffs here differ from those in getPSSWhatYouShouldDo. For ages 6 and 7, a
            ' score of 45.85 is at or below 45.9117 and so is significantly below on the chart,
            ' but it is above 45.7913 and so gets the middle advice in the bullet.
            Case 6, 7
                'PSS_above_Avg if exact + 0 OR above avg +0 z-score   59.6359
                'PSS_below_avg if below -.67 z score   52.7738
                If PSSScore >= 59.6359 Then
                    ReturnText = SignificantlyAboveAverageText
                ElseIf PSSScore > 52.7738 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PSSScore <= 45.9117 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 8, 9, 10
                'PSS_above_Avg if exact + 0 OR above avg +0 z-score    59.7275
                'PSS_below_avg if below -.67 z score  52.6756
                If PSSScore >= 59.7275 Then
                    ReturnText = SignificantlyAboveAverageText
                ElseIf PSSScore > 52.6756 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PSSScore <= 45.6237 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 11, 12
                'PSS_above_Avg if exact + 0 OR above avg +0 z-score   59.4734
                'PSS_below_avg if below -.67 z score    52.7448
                If PSSScore >= 59.4734 Then
                    ReturnText = SignificantlyAboveAverageText
                ElseIf PSSScore > 52.7448 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PSSScore <= 46.0161 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 13, 14, 15
                'PSS_above_Avg if exact + 0 OR above avg +0 z-score   59.2349
                'PSS_below_avg if below -.67 z score   52.1717
                If PSSScore >= 59.2349 Then
                    ReturnText = SignificantlyAboveAverageText
                ElseIf PSSScore > 52.1717 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PSSScore <= 45.1084 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

            Case 16, 17, 18
                'PSS_above_Avg if exact + 0 OR above avg +0 z-score   59.54276
                'PSS_below_avg if below -.67 z score   53.06538
                If PSSScore >= 59.54276 Then
                    ReturnText = SignificantlyAboveAverageText
                ElseIf PSSScore > 53.06538 Then
                    ReturnText = AboveAverageStandardText
                ElseIf PSSScore <= 46.588 Then
                    ReturnText = SignificantlyBelowAverageStandardText
                Else
                    ReturnText = BelowAverageStandardText
                End If

        End Select

        ' Uses the same _AgeLabel as the physical sentence, so both charts show the same age
        ' range.
        ReturnText = "Your child's psychosocial summary score is " & ReturnText &
                    " for a child aged " & Me._AgeLabel & " taking into account the margin of error."

        Return ReturnText

    End Function

    ''' <summary>
    ''' Looks up the age-range label for the current SurveyID in the XML file named by the
    ''' AgeRangeLookup setting. It first reads the map that gives the range-set ID, then finds the
    ''' range in that set whose StartAge and EndAge include the age. It returns "StartAge to
    ''' EndAge", a single age when the two are equal, or an empty string on any error or when
    ''' nothing matches.
    ''' </summary>
    Private Function getChildAgeRange(ByVal iChildAge As Integer) As String

        Dim pathfile As String
        Dim xDOM As New Xml.XmlDocument
        Dim xSingleNode, xRangeNode As Xml.XmlNode
        Dim xAgeRangeSetID As String
        Dim sLabel As String
        Dim sEndAge As String
        Dim sStartAge As String
        Dim sResultAgeRange As String

        ' The setting is appended to the application folder with no separator added, so any
        ' separator must come from the setting itself.
        pathfile = My.Application.Info.DirectoryPath & My.Settings.AgeRangeLookup

        sResultAgeRange = String.Empty

        Try

            ' Setting XmlResolver to Nothing stops the document from resolving external resources
            ' such as DTDs while it loads.
            xDOM.XmlResolver = Nothing
            xDOM.Load(pathfile)
            'proper Child's age is converted into age range from SurveyID. Retreve the appropriate AgeRange set ID

            xSingleNode = xDOM.SelectSingleNode("AgeRangeLookup/AgeRangeLookupMaps/AgeRangeLookupMap[@SurveyID=" & Me.SurveyID & "]")

            ' The XPath compares the attribute as a number, so SurveyID 12 matches SurveyID="12".
            ' If no map matches, reading its attribute throws and the Catch returns the empty
            ' string.
            xAgeRangeSetID = xSingleNode.Attributes.GetNamedItem("AgeRangeSetID").Value

            ' Example: age 9 with ranges 5-7 and 8-10 selects the 8-10 node. SelectSingleNode
            ' returns the first match in document order if ranges overlap.
            If Not xSingleNode Is Nothing Then
                'proper AgeRangeSet is passed as parameter then we have to select the appropriate AgeRange
                xRangeNode = xDOM.SelectSingleNode("AgeRangeLookup/AgeRangeSet[@AgeRangeSetID =" & xAgeRangeSetID & "]/AgeRange[@StartAge <= " & iChildAge & " and @EndAge >= " & iChildAge & "]")

                If Not xRangeNode Is Nothing Then
                    'Proper AgeRange node is selected and valid values are passed back
                    sLabel = xRangeNode.Attributes.GetNamedItem("AgeRangeLabel").Value
                    sEndAge = xRangeNode.Attributes.GetNamedItem("StartAge").Value
                    sStartAge = xRangeNode.Attributes.GetNamedItem("EndAge").Value

                    ' Example: StartAge 5 and EndAge 5 give "5", while StartAge 8 and EndAge 10
                    ' give "8 to 10".
                    If sStartAge = sEndAge Then
                        sResultAgeRange = sEndAge
                    Else
                        sResultAgeRange = sEndAge & " to " & sStartAge
                    End If

                End If

            End If

        Catch ex As Exception

            'error is captured and an empty string is passed back

        End Try

        ' Empty when the file, map or range was missing. The chart sentences then carry an empty
        ' age after "for a child aged".
        Return sResultAgeRange

    End Function

End Class
