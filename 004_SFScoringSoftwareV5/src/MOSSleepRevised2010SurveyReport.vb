' Builds the scores and HTML text for a sleep-survey report about one survey session. LoadReport
' loads the project, then the session, and rejects the session if its Sleep Problems Index score
' is missing. It then rounds the session's scores into fields, builds the norm labels and the list
' of problem areas, and calls LoadMember to fill the member fields. Next it reads up to four of
' the member's sessions to build a score history, and for 12-item surveys it compares each
' subscale with the second session through ChangeText. Callers read the results through the
' read-only properties after checking Loaded and LoadErrorEncountered. Option Compare Text makes
' the string comparisons with = and <> case-insensitive.
Option Compare Text

Imports System.Data.OleDb

Public Class MOSSleepRevised2010SurveyReport
#Region " Class Variables "

    '-- Survey Level Variables
    Private _SystemUserID As String = String.Empty
    Private _FullName As String = String.Empty
    ''' <summary>
    ''' Integer.MinValue marks an age that is not known; the Age property turns it into "Unknown".
    ''' </summary>
    Private _Age As Integer = Integer.MinValue
    Private _Gender As String = String.Empty
    Private _SurveyID As Integer = Integer.MinValue
    Private _ReportType As String
    Private _SurveyName As String = String.Empty
    ''' <summary>
    ''' These four fields are Public, so callers can write them directly, bypassing the read-only
    ''' properties that wrap them.
    ''' </summary>
    Public _ProjectName As String = String.Empty
    Public _SystemRecordID As String = String.Empty
    Public _RecordID As String = String.Empty
    Public _UserID As String = String.Empty
    Private _ReportDate As Date = Date.MinValue
    Private _SurveyDate As Date = Date.MinValue
    Private _CurrentSurveyDate As Date = Date.MinValue

    ''' <summary>
    ''' Set by LoadReport from the session's survey type; they decide which problem-area rules build
    ''' the interpretation list.
    ''' </summary>
    Private _Is6ItemSurvey As Boolean = False
    Private _Is12ItemSurvey As Boolean = False

    '-- Q1: Your Sleep Problems Scale (SLP_I6_NBS), 6-Item
    Private _CurrentSleepScore As Integer = Integer.MinValue
    Private _PreviousSleepScore As Integer = Integer.MinValue
    Private _SleepProblemsScoreLabel As String = String.Empty
    ''' <summary>
    ''' Each history entry has the form "score^date^", and entries are joined by "|". Each session
    ''' read is put in front, so with session 1 scoring 52 and session 2 scoring 48 the result is
    ''' "48^date2^|52^date1^".
    ''' </summary>
    Private _SleepProblemsScoreHistory As String = String.Empty

    '-- Interpretation of the results
    Private _InterpText As String = String.Empty
    ''' <summary>
    ''' _InterpText carries the heading, the score label and the problem list; _QInterpText carries
    ''' the same list under a "discuss with your doctor" lead-in.
    ''' </summary>
    Private _QInterpText As String = String.Empty

    '-- Q4: Your Sleep Disturbance Scale
    Private _CurrentSleepDisturbanceScore As Integer = Integer.MinValue
    Private _PreviousSleepDisturbanceScore As Integer = Integer.MinValue
    Private _SleepDisturbanceScoreText As String = String.Empty
    Private _SleepDisturbanceScoreChange As String = String.Empty

    '-- Q5: Your Snoring Scale
    Private _CurrentSnoringScore As Integer = Integer.MinValue
    Private _PreviousSnoringScore As Integer = Integer.MinValue
    Private _SnoringScoreText As String = String.Empty
    Private _SnoringScoreChange As String = String.Empty

    '-- Q6: Your Shortness of Breath Scale
    Private _CurrentShortnessOfBreathScore As Integer = Integer.MinValue
    Private _PreviousShortnessOfBreathScore As Integer = Integer.MinValue
    Private _ShortnessOfBreathScoreText As String = String.Empty
    Private _ShortnessOfBreathScoreChange As String = String.Empty

    '-- Q7: Your Sleep Adequacy Scale
    Private _CurrentSleepAdequacyScore As Integer = Integer.MinValue
    Private _PreviousSleepAdequacyScore As Integer = Integer.MinValue
    Private _SleepAdequacyScoreText As String = String.Empty
    Private _SleepAdequacyScoreChange As String = String.Empty

    '-- Q8: Your Sleep Somnolence Scale
    Private _CurrentSleepSomnolenceScore As Integer = Integer.MinValue
    Private _PreviousSleepSomnolenceScore As Integer = Integer.MinValue
    Private _SleepSomnolenceScoreText As String = String.Empty
    Private _SleepSomnolenceScoreChange As String = String.Empty

    '-- Q10: Sleep Quantity
    Private _CurrentSleepQuantity As Integer = Integer.MinValue
    Private _PreviousSleepQuantity As Integer = Integer.MinValue
    Private _SleepQuantityText As String = String.Empty
    Private _SleepQuantityChange As String = String.Empty

    '-- Multiple Scores (most recent plus previous ones)
    Private _HasMultipleSessions As Boolean = False

    '-- Previous Survey Info
    Private _PreviousSurveyDate As Date = Date.MinValue

    '-- Member Info
    Private _HasMemberInfo As Boolean = False

    '-- Load method variables
    Private _Loaded As Boolean = False
    Private _LoadErrorEncountered As Boolean = False
    Private _LoadErrorMessage As String = String.Empty
#End Region

#Region " Class Properties "

    Public ReadOnly Property SystemUserID() As String
        Get
            Return _SystemUserID
        End Get
    End Property

    Public ReadOnly Property FullName() As String
        Get
            ' IIf returns Object, and the result is converted to String on return; the same
            ' pattern is used by the other "Unknown" properties.
            Return IIf(_FullName = String.Empty, "Unknown", _FullName)
        End Get
    End Property

    Public ReadOnly Property Age() As String
        Get
            ' The integer age is returned as text through IIf's Object result. The
            ' Integer.MinValue sentinel becomes "Unknown".
            Return IIf(_Age = Integer.MinValue, "Unknown", _Age)
        End Get
    End Property

    Public ReadOnly Property Gender() As String
        Get
            ' LoadMember always sets _Gender, so the empty case only applies before a member is
            ' loaded.
            Return IIf(_Gender.Trim = String.Empty, "Unknown", _Gender)
        End Get
    End Property

    Public ReadOnly Property SurveyID() As Integer
        Get
            Return _SurveyID
        End Get
    End Property

    ''' <summary>
    ''' Writable, but LoadReport overwrites it with its sReportType argument once the project loads.
    ''' </summary>
    Public Property ReportType() As String
        Get
            Return _ReportType
        End Get
        Set(ByVal Value As String)
            _ReportType = Value
        End Set
    End Property

    Public ReadOnly Property SurveyName() As String
        Get
            Return _SurveyName
        End Get
    End Property

    Public ReadOnly Property ProjectName() As String
        Get
            Return _ProjectName
        End Get
    End Property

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

    Public ReadOnly Property ReportDate() As Date
        Get
            Return _ReportDate
        End Get
    End Property

    Public ReadOnly Property SurveyDate() As Date
        Get
            Return _SurveyDate
        End Get
    End Property

    Public ReadOnly Property CurrentSurveyDate() As Date
        Get
            Return _CurrentSurveyDate
        End Get
    End Property

    Public ReadOnly Property Is6ItemSurvey() As Boolean
        Get
            Return _Is6ItemSurvey
        End Get
    End Property

    Public ReadOnly Property Is12ItemSurvey() As Boolean
        Get
            Return _Is12ItemSurvey
        End Get
    End Property

    Public ReadOnly Property CurrentSleepScore() As Integer
        Get
            Return _CurrentSleepScore
        End Get
    End Property

    Public ReadOnly Property PreviousSleepScore() As Integer
        Get
            Return _PreviousSleepScore
        End Get
    End Property

    Public ReadOnly Property SleepProblemsScoreLabel() As String
        Get
            Return _SleepProblemsScoreLabel
        End Get
    End Property

    Public ReadOnly Property SleepProblemsScoreHistory() As String
        Get
            Return _SleepProblemsScoreHistory
        End Get
    End Property

    Public ReadOnly Property InterpText() As String
        Get
            Return _InterpText
        End Get
    End Property

    Public ReadOnly Property QInterpText() As String
        Get
            Return _QInterpText
        End Get
    End Property

    Public ReadOnly Property CurrentSleepDisturbanceScore() As Integer
        Get
            Return _CurrentSleepDisturbanceScore
        End Get
    End Property

    Public ReadOnly Property PreviousSleepDisturbanceScore() As Integer
        Get
            Return _PreviousSleepDisturbanceScore
        End Get
    End Property

    Public ReadOnly Property SleepDisturbanceScoreText() As String
        Get
            Return _SleepDisturbanceScoreText
        End Get
    End Property

    Public ReadOnly Property SleepDisturbanceScoreChange() As String
        Get
            Return _SleepDisturbanceScoreChange
        End Get
    End Property

    Public ReadOnly Property CurrentSnoringScore() As Integer
        Get
            Return _CurrentSnoringScore
        End Get
    End Property

    Public ReadOnly Property PreviousSnoringScore() As Integer
        Get
            Return _PreviousSnoringScore
        End Get
    End Property

    Public ReadOnly Property SnoringScoreText() As String
        Get
            Return _SnoringScoreText
        End Get
    End Property

    Public ReadOnly Property SnoringScoreChange() As String
        Get
            Return _SnoringScoreChange
        End Get
    End Property

    Public ReadOnly Property CurrentShortnessOfBreathScore() As Integer
        Get
            Return _CurrentShortnessOfBreathScore
        End Get
    End Property

    Public ReadOnly Property PreviousShortnessOfBreathScore() As Integer
        Get
            Return _PreviousShortnessOfBreathScore
        End Get
    End Property

    Public ReadOnly Property ShortnessOfBreathScoreText() As String
        Get
            Return _ShortnessOfBreathScoreText
        End Get
    End Property

    Public ReadOnly Property ShortnessOfBreathScoreChange() As String
        Get
            Return _ShortnessOfBreathScoreChange
        End Get
    End Property

    Public ReadOnly Property CurrentSleepAdequacyScore() As Integer
        Get
            Return _CurrentSleepAdequacyScore
        End Get
    End Property

    Public ReadOnly Property PreviousSleepAdequacyScore() As Integer
        Get
            Return _PreviousSleepAdequacyScore
        End Get
    End Property

    Public ReadOnly Property SleepAdequacyScoreText() As String
        Get
            Return _SleepAdequacyScoreText
        End Get
    End Property

    Public ReadOnly Property SleepAdequacyScoreChange() As String
        Get
            Return _SleepAdequacyScoreChange
        End Get
    End Property

    Public ReadOnly Property CurrentSleepSomnolenceScore() As Integer
        Get
            Return _CurrentSleepSomnolenceScore
        End Get
    End Property

    Public ReadOnly Property PreviousSleepSomnolenceScore() As Integer
        Get
            Return _PreviousSleepSomnolenceScore
        End Get
    End Property

    Public ReadOnly Property SleepSomnolenceScoreText() As String
        Get
            Return _SleepSomnolenceScoreText
        End Get
    End Property

    Public ReadOnly Property SleepSomnolenceScoreChange() As String
        Get
            Return _SleepSomnolenceScoreChange
        End Get
    End Property

    Public ReadOnly Property CurrentSleepQuantity() As Integer
        Get
            Return _CurrentSleepQuantity
        End Get
    End Property

    Public ReadOnly Property PreviousSleepQuantity() As Integer
        Get
            Return _PreviousSleepQuantity
        End Get
    End Property

    Public ReadOnly Property SleepQuantityText() As String
        Get
            Return _SleepQuantityText
        End Get
    End Property

    Public ReadOnly Property SleepQuantityChange() As String
        Get
            Return _SleepQuantityChange
        End Get
    End Property

    Public ReadOnly Property HasMultipleSessions() As Boolean
        Get
            Return _HasMultipleSessions
        End Get
    End Property

    Public ReadOnly Property PreviousSurveyDate() As Date
        Get
            Return _PreviousSurveyDate
        End Get
    End Property

    Public ReadOnly Property HasMemberInfo() As Boolean
        Get
            Return _HasMemberInfo
        End Get
    End Property

    Public ReadOnly Property Loaded() As Boolean
        Get
            Return _Loaded
        End Get
    End Property

    Public ReadOnly Property LoadErrorEncountered() As Boolean
        Get
            Return _LoadErrorEncountered
        End Get
    End Property

    Public ReadOnly Property LoadErrorMessage() As String
        Get
            Return _LoadErrorMessage
        End Get
    End Property

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Starts with no report loaded and no error, matching the reset at the start of LoadReport.
    ''' </summary>
    Public Sub New()
        '-- Reset the load method's variables
        _Loaded = False
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty
    End Sub

#End Region

#Region " LoadReport Method "

    ''' <summary>
    ''' Loads the report in stages: project, session, scores and text, member, then history and
    ''' change values. Errors are not thrown; they are reported through LoadErrorEncountered and
    ''' LoadErrorMessage, and Loaded becomes True only at the end of the project-found branch.
    ''' </summary>
    Public Sub LoadReport(ByVal ProjectID As String, ByVal SystemRecordID As String, ByVal DataSource As String, ByVal sReportType As String)

        Dim oThisProject As New Project
        Dim oMember As New Member
        Dim oSurvey As New SurveyData
        Dim oSurveys As MemberSessionsData
        Dim sSystemUserID As String = String.Empty
        Dim i As Integer
        Dim iTotalCount As Integer
        Dim iCurrentSleepScore As Integer
        Dim sInterpText As String
        Dim sQInterpText As String
        Dim sInterpHeader As String

        '-- Reset the load method's variables
        _Loaded = False
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty

        '-- Load the current project
        oThisProject.Load(ProjectID, DataSource)

        ' If the project is not found, nothing else is loaded and the Else branch records the
        ' error.
        If oThisProject.Loaded Then
            '-- Load the current project info
            With Me
                ._SurveyID = oThisProject.SurveyID
                ._ProjectName = oThisProject.ProjectName
                ._SurveyName = oThisProject.SurveyName
                ._ReportType = sReportType
            End With

            '-- Load the current session
            oSurvey.Load(SystemRecordID, DataSource)

            ' based on version of the survey then verify
            If oSurvey.IsMOS6ItemSleepSurvey And oSurvey.SleepProblemsIndex1Score = Double.MinValue Then
                ' The method leaves here with _Loaded still False, after the project fields have
                ' already been filled. And does not short-circuit, so the score is read even when
                ' the survey is not the 6-item type.
                _LoadErrorEncountered = True
                _LoadErrorMessage = "The Report cannot be generated because the Sleep Problems Index Score (SLP_I6_NBS) is unknown. "
                Exit Sub
            End If

            ' This is the same guard for the 12-item survey, which uses the second index score.
            If oSurvey.IsMOS12ItemSleepSurvey And oSurvey.SleepProblemsIndex2Score = Double.MinValue Then
                _LoadErrorEncountered = True
                _LoadErrorMessage = "The Report cannot be generated because the Sleep Problems Index Score (SLP_I9_NBS) is unknown. "
                Exit Sub
            End If

            '-- Load the current member
            sSystemUserID = IIf(oSurvey.Loaded = True, oSurvey.SystemUserID, String.Empty)

            ' When the session failed to load, every score stays at Integer.MinValue and every
            ' text stays empty. The member lookup below still runs, with an empty user ID.
            If oSurvey.Loaded = True Then
                With Me
                    '-- Set the current session's variables
                    ._CurrentSurveyDate = oSurvey.SurveyDate
                    ._SystemRecordID = oSurvey.SystemRecordID
                    ._RecordID = oSurvey.RecordID
                    ' The report date is the moment of loading, not a stored value.
                    ._ReportDate = Now
                    ._SurveyDate = oSurvey.SurveyDate

                    '-- Set the Sleep Problems score
                    If oSurvey.IsMOS6ItemSleepSurvey = True Then
                        ' Math.Round uses banker's rounding by default, so 44.5 becomes 44 (below
                        ' the 45 cut-off) and 45.5 becomes 46.
                        ._CurrentSleepScore = CInt(Math.Round(oSurvey.SleepProblemsIndex1Score))
                        ._Is6ItemSurvey = True
                    End If
                    ' If a session reported both types, this block runs second and its index score
                    ' replaces the 6-item one.
                    If oSurvey.IsMOS12ItemSleepSurvey = True Then
                        ._CurrentSleepScore = CInt(Math.Round(oSurvey.SleepProblemsIndex2Score))

                        '-- Set the Sleep Disturbance score
                        ._CurrentSleepDisturbanceScore = CInt(Math.Round(oSurvey.SleepDisturbanceScore))

                        '-- Set the Snoring score
                        ._CurrentSnoringScore = CInt(Math.Round(oSurvey.SnoringScore))

                        '-- Set the Shortness of Breath score
                        ._CurrentShortnessOfBreathScore = CInt(Math.Round(oSurvey.ShortnessOfBreathScore))

                        '-- Set the Sleep Adequacy score
                        ._CurrentSleepAdequacyScore = CInt(Math.Round(oSurvey.SleepAdequacyScore))

                        '-- Set the Sleep Somnolence score
                        ._CurrentSleepSomnolenceScore = CInt(Math.Round(oSurvey.SleepSomnolenceScore))

                        '-- Set the Sleep Quantity
                        ._CurrentSleepQuantity = CInt(Math.Round(oSurvey.SleepQuantity))

                        ' Only the 12-item path fills the subscale fields; for a 6-item session
                        ' they stay at Integer.MinValue.
                        ._Is12ItemSurvey = True
                    End If

                    '-- Q1: Your Sleep Problems Scale score
                    If _CurrentSleepScore > -1 Then
                        ' The bands are 45 or more for within the norm, 40 to 44 for below it, and
                        ' under 40 for well below it. A score of 42, for example, gets "below the
                        ' norm". An unset score of Integer.MinValue fails the > -1 test and takes
                        ' the Else branch.
                        _SleepProblemsScoreLabel = "Your Sleep Problems Index Score is "

                        If (_CurrentSleepScore >= 45) Then
                            _SleepProblemsScoreLabel = _SleepProblemsScoreLabel & "<b><u>within the norm</u></b>"
                        ElseIf (_CurrentSleepScore >= 40) Then
                            _SleepProblemsScoreLabel = _SleepProblemsScoreLabel & "<b><u>below the norm</u></b>"
                        Else
                            _SleepProblemsScoreLabel = _SleepProblemsScoreLabel & "<b><u>well below the norm</u></b>"
                        End If

                        _SleepProblemsScoreLabel = _SleepProblemsScoreLabel & " compared to the general US population."
                    Else
                        ' This label has no norm comparison; the interpretation heading below is
                        ' skipped for the same condition.
                        _SleepProblemsScoreLabel = "Not enough questions were answered to calculate"
                    End If

                    ' variables for collecting the problem areas for recommendations
                    sInterpText = String.Empty
                    sQInterpText = String.Empty
                    sInterpHeader = String.Empty

                    ' The interpretation opens with the score label only when a score exists.
                    ' Otherwise it starts directly with the problem list or the "no troubles"
                    ' sentence.
                    If _CurrentSleepScore > -1 Then
                        sInterpText = "<p><b>Based on your survey responses...</b></p>"
                        sInterpText = sInterpText + _SleepProblemsScoreLabel
                        sInterpText = sInterpText + "<br/><br/>"
                    End If

                    ' 6-item sessions are judged on raw item answers. SLEEP4 and Sleep12 are
                    ' flagged on responses 4 or 5, and the other items on responses 1 or 2. Each
                    ' flagged item adds one list entry.
                    If Is6ItemSurvey Then

                        ' go through and gather up items that indicate a problem
                        If ((oSurvey.SLEEP4Response = 4) Or (oSurvey.SLEEP4Response = 5)) Then
                            sInterpHeader = sInterpHeader + "<li>getting enough sleep to feel rested upon waking in the morning</li><br/>"
                        End If
                        If ((oSurvey.SLEEP5Response = 1) Or (oSurvey.SLEEP5Response = 2)) Then
                            sInterpHeader = sInterpHeader + "<li>awakening with shortness of breath or with a headache</li><br/>"
                        End If
                        If ((oSurvey.SLEEP7Response = 1) Or (oSurvey.SLEEP7Response = 2)) Then
                            sInterpHeader = sInterpHeader + "<li>having trouble falling asleep</li><br/>"
                        End If
                        If ((oSurvey.SLEEP8Response = 1) Or (oSurvey.SLEEP8Response = 2)) Then
                            sInterpHeader = sInterpHeader + "<li>awakening during your sleep time and having trouble falling asleep again</li><br/>"
                        End If
                        If ((oSurvey.SLEEP9Response = 1) Or (oSurvey.SLEEP9Response = 2)) Then
                            sInterpHeader = sInterpHeader + "<li>having trouble staying awake during the day</li><br/>"
                        End If
                        If ((oSurvey.Sleep12Response = 4) Or (oSurvey.Sleep12Response = 5)) Then
                            sInterpHeader = sInterpHeader + "<li>getting the amount of sleep you need</li><br/>"
                        End If

                    End If

                    ' 12-item sessions are judged on the derived subscale scores instead. Each
                    ' scale below 45 adds its entry unless the scale is -1.
                    If Is12ItemSurvey Then

                        ' go through and gather up items that are below a given value
                        If (_CurrentSleepDisturbanceScore < 45) And Not (_CurrentSleepDisturbanceScore = -1) Then
                            sInterpHeader = sInterpHeader + "<li>awakening during your sleep time and having trouble falling asleep again</li><br/>"
                        End If
                        If (_CurrentSnoringScore < 45) And Not (_CurrentSnoringScore = -1) Then
                            sInterpHeader = sInterpHeader + "<li>snoring during sleep</li><br/>"
                        End If
                        If (_CurrentShortnessOfBreathScore < 45) And Not (_CurrentShortnessOfBreathScore = -1) Then
                            sInterpHeader = sInterpHeader + "<li>awakening with shortness of breath or with a headache</li><br/>"
                        End If
                        If (_CurrentSleepAdequacyScore < 45) And Not (_CurrentSleepAdequacyScore = -1) Then
                            sInterpHeader = sInterpHeader + "<li>getting enough sleep to feel rested upon waking in the morning</li><br/>"
                        End If
                        If (_CurrentSleepSomnolenceScore < 45) And Not (_CurrentSleepSomnolenceScore = -1) Then
                            sInterpHeader = sInterpHeader + "<li>having trouble staying awake during the day</li><br/>"
                        End If
                        ' Sleep quantity is flagged when it falls outside 7 to 8 and is positive.
                        ' So 6 or 9 is flagged, while 0 or -1 is not. After rounding, 7.5 becomes
                        ' 8 (not flagged) and 6.5 becomes 6 (flagged).
                        If (_CurrentSleepQuantity < 7 Or _CurrentSleepQuantity > 8) And (_CurrentSleepQuantity > 0) Then
                            sInterpHeader = sInterpHeader + "<li>getting the proper amount of sleep you need</li><br/>"
                        End If

                    End If

                    '-- Interpretation of the results
                    If sInterpHeader <> String.Empty Then
                        ' The same list of items goes into both texts, each wrapped in its own
                        ' <ul>.
                        sInterpText = sInterpText + "<b>Your responses to the questions indicate that you are having troubles in the area(s) of:</b><br/><br/>"
                        sInterpText = sInterpText + "<ul>" + sInterpHeader + "</ul>"
                        sQInterpText = "You should discuss with your doctor the problems that you are having with your sleep:<br/><br/>"
                        sQInterpText = sQInterpText + "<ul>" + sInterpHeader + "</ul>"
                    Else
                        ' With no flagged items, _InterpText still keeps the score label in front
                        ' of this sentence, while _QInterpText has only the sentence.
                        sInterpText = sInterpText + "Your responses to the questions indicate that you are not having any troubles with your sleep."
                        sQInterpText = "Your responses to the questions indicate that you are not having any troubles with your sleep."
                    End If

                    _InterpText = sInterpText
                    _QInterpText = sQInterpText
                End With
            End If

            '-- Set the current member's variables
            oMember = LoadMember(sSystemUserID, DataSource)
            ' The member is looked up whether or not the session loaded. A failed member load
            ' skips the history and all subscale texts.
            If oMember.Loaded Then
                _HasMemberInfo = True

                '-- Make sure to set the Multiple Sessions variables
                _HasMultipleSessions = False

                '-- Load up the member's previous sessions
                oSurveys = New MemberSessionsData
                ' Me.SystemUserID was just set by LoadMember, so this call must follow it. The
                ' current SystemRecordID is passed along with the user ID.
                oSurveys.Load(Me.SystemUserID, DataSource, SystemRecordID)
                iTotalCount = -1
                iTotalCount = oSurveys.Count

                ' limit the history to 4 sessions
                If iTotalCount > 4 Then
                    ' now set the total
                    iTotalCount = 4
                End If

                ' At least two sessions in the capped list count as multiple, which enables the
                ' previous-session comparison below. The collection is 1-based.
                If iTotalCount > 1 Then _HasMultipleSessions = True
                For i = 1 To iTotalCount
                    oSurvey = oSurveys.Item(i)

                    '-- Set the Sleep Problems score
                    If oSurvey.IsMOS6ItemSleepSurvey = True Then
                        ' If a session is of neither type, iCurrentSleepScore keeps the value from
                        ' the previous pass, or 0 on the first pass.
                        iCurrentSleepScore = CInt(Math.Round(oSurvey.SleepProblemsIndex1Score))
                    End If
                    If oSurvey.IsMOS12ItemSleepSurvey = True Then
                        iCurrentSleepScore = CInt(Math.Round(oSurvey.SleepProblemsIndex2Score))
                    End If

                    If _SleepProblemsScoreHistory <> "" Then
                        ' Prepending puts the last item read first in the string, so item 1 ends
                        ' up as the final entry.
                        _SleepProblemsScoreHistory = iCurrentSleepScore.ToString & "^" & oSurvey.SurveyDate.ToShortDateString & "^|" & _SleepProblemsScoreHistory
                    Else
                        _SleepProblemsScoreHistory = iCurrentSleepScore.ToString & "^" & oSurvey.SurveyDate.ToShortDateString & "^"
                    End If
                Next

                ' if _CurrentSleepDisturbanceScore is not -1 aka not NA
                If _CurrentSleepDisturbanceScore <> -1 Then
                    ' The text is built for any value other than -1. For example, 47 gives "about
                    ' the same", 42 gives "a little more" and 30 gives "much more", each wrapped
                    ' in underline and bold tags.
                    _SleepDisturbanceScoreText = "You are experiencing " & ComparedToNorm(_CurrentSleepDisturbanceScore) & _
                                                " sleep disturbance compared to the general US population."
                End If

                If _CurrentSnoringScore <> -1 Then
                    ' Passing True makes the phrase read as a comparison, for example "You snore
                    ' about the same as others" at 45 or more, or "much more than others" below
                    ' 40.
                    _SnoringScoreText = "You snore " & ComparedToNorm(_CurrentSnoringScore, True) & _
                                        " others compared to the general US population."
                End If

                If _CurrentShortnessOfBreathScore <> -1 Then
                    _ShortnessOfBreathScoreText = "You are experiencing " & ComparedToNorm(_CurrentShortnessOfBreathScore) & _
                                        " shortness of breath compared to the general US population."
                End If

                If _CurrentSleepAdequacyScore <> -1 Then
                    _SleepAdequacyScoreText = "Your sleep adequacy is " & ComparedToNorm(_CurrentSleepAdequacyScore) & _
                                        " compared to the general US population."
                End If

                If _CurrentSleepSomnolenceScore <> -1 Then
                    _SleepSomnolenceScoreText = "You are experiencing " & ComparedToNorm(_CurrentSleepSomnolenceScore) & _
                                        " somnolence (drowsiness) compared to the general US population."
                End If

                ' Only 7 or 8 counts as the recommended range. Any other value except -1 gets the
                ' "not in" sentence.
                If _CurrentSleepQuantity = 7 Or _CurrentSleepQuantity = 8 Then
                    _SleepQuantityText = "Your sleep quantity is in the recommended range."
                ElseIf _CurrentSleepQuantity <> -1 Then
                    _SleepQuantityText = "Your sleep quantity is not in the recommended range."
                End If

                ' Change values are computed only for 12-item reports with at least two sessions.
                ' Item 2 is taken as the previous session.
                If _HasMultipleSessions And _Is12ItemSurvey Then

                    '-- Use the previous session
                    oSurvey = oSurveys.Item(2)

                    '-- Set the Sleep Problems score
                    _PreviousSleepScore = CInt(Math.Round(oSurvey.SleepProblemsIndex2Score))

                    '-- Set the Sleep Disturbance score
                    _PreviousSleepDisturbanceScore = CInt(Math.Round(oSurvey.SleepDisturbanceScore))
                    ' The previous score is read with the 12-item fields whatever that earlier
                    ' session's type was. ChangeText returns "N/A" if either score is -1.
                    _SleepDisturbanceScoreChange = ChangeText(_CurrentSleepDisturbanceScore, _PreviousSleepDisturbanceScore)

                    '-- Set the Snoring score
                    _PreviousSnoringScore = CInt(Math.Round(oSurvey.SnoringScore))
                    _SnoringScoreChange = ChangeText(_CurrentSnoringScore, _PreviousSnoringScore)

                    '-- Set the Shortness of Breath score
                    _PreviousShortnessOfBreathScore = CInt(Math.Round(oSurvey.ShortnessOfBreathScore))
                    _ShortnessOfBreathScoreChange = ChangeText(_CurrentShortnessOfBreathScore, _PreviousShortnessOfBreathScore)

                    '-- Set the Sleep Adequacy score
                    _PreviousSleepAdequacyScore = CInt(Math.Round(oSurvey.SleepAdequacyScore))
                    _SleepAdequacyScoreChange = ChangeText(_CurrentSleepAdequacyScore, _PreviousSleepAdequacyScore)

                    '-- Set the Sleep Somnolence score
                    _PreviousSleepSomnolenceScore = CInt(Math.Round(oSurvey.SleepSomnolenceScore))
                    _SleepSomnolenceScoreChange = ChangeText(_CurrentSleepSomnolenceScore, _PreviousSleepSomnolenceScore)

                    '-- Set the Sleep Quantity
                    _PreviousSleepQuantity = CInt(Math.Round(oSurvey.SleepQuantity))

                End If
            End If

            ' This point is reached even when the session or member failed to load. Only a missing
            ' project or a missing index score leaves Loaded False.
            _Loaded = True
        Else
            '-- throw a Load error
            _LoadErrorEncountered = True
            ' The project's own message is used if it reported one; otherwise a not-found message
            ' naming the ID is built. IIf evaluates both arguments before choosing.
            _LoadErrorMessage = IIf(oThisProject.LoadErrorEncountered, oThisProject.LoadErrorMessage, "ERR: Project ID '" & ProjectID & "' NOT FOUND.")
        End If
    End Sub

#End Region

#Region " LoadMember Method "

    ''' <summary>
    ''' Loads the member for a system user ID, copies the ID, name, gender and user ID into this
    ''' report, and returns the Member so the caller can test its Loaded flag.
    ''' </summary>
    Private Function LoadMember(ByVal sSystemUserID As String, _
                                ByVal sDataSource As String) As Member
        Dim oMember As New Member
        Dim oError As Exception
        Dim sGender As String
        Dim eGenderType As SFNormCategoryTypes

        '-- Make sure the Global database path is set: if not, attempt to set it
        Try
            ' Any exception from opening the connection is swallowed, so the member load below
            ' still runs on whatever connection exists.
            Call OpenConnection(oCurrentProject.ProjectPath)
        Catch oError
            '-- Do Nothing
        End Try

        '-- Load the Member Data
        oMember.LoadBySystemUserID(sSystemUserID, sDataSource)

        With Me
            ._SystemUserID = oMember.SystemUserID.ToString
            ' Trimming removes the joining space when the first or last name is empty, so a member
            ' with no name gives an empty string and FullName reports "Unknown".
            ._FullName = (oMember.FirstName & " " & oMember.LastName).Trim
            sGender = GetGender(oMember.Gender)
            ' Because of Option Compare Text, a lower-case "m" or "f" from GetGender also matches.
            ' Any other value becomes "Unknown".
            If sGender = "M" Then
                ._Gender = "Male"
                eGenderType = SFNormCategoryTypes.Male
            ElseIf sGender = "F" Then
                ._Gender = "Female"
                eGenderType = SFNormCategoryTypes.Female
            Else
                ._Gender = "Unknown"
                eGenderType = SFNormCategoryTypes.Overall
            End If

            ._UserID = oMember.UserID
        End With

        ' The returned member is used only for its Loaded flag by LoadReport.
        LoadMember = oMember
    End Function

#End Region

#Region " ChangeText Method "

    ''' <summary>
    ''' Compares a current score with a previous one, using a tolerance of 5 points and treating a
    ''' higher score as better. For example, current 52 against previous 46 gives "Better" because
    ''' 52 &gt; 51, 51 against 46 gives "Same", and 40 against 46 gives "Worse" because 40 &lt; 41.
    ''' If either score is -1 the result is "N/A".
    ''' </summary>
    Private Function ChangeText(ByVal currentScore As Integer, _
                                ByVal previousScore As Integer) As String
        Dim sReturnText As String = String.Empty

        If (currentScore <> -1 And previousScore <> -1) Then
            If (currentScore > (previousScore + 5)) Then
                sReturnText = "Better"
            ElseIf (currentScore < (previousScore - 5)) Then
                sReturnText = "Worse"
            Else
                sReturnText = "Same"
            End If
        Else
            sReturnText = "N/A"
        End If
        Return sReturnText
    End Function

#End Region

#Region " ComparedToNorm Method "

    ''' <summary>
    ''' Turns a scale score into a bolded, underlined phrase for a "compared to the norm" sentence.
    ''' It uses the same 45 and 40 cut-offs as the Sleep Problems label. The optional flag appends "
    ''' as" or " than" for sentences that name a comparison target; for example, 42 with the flag
    ''' gives "&lt;u&gt;&lt;b&gt;a little more than&lt;/b&gt;&lt;/u&gt;".
    ''' </summary>
    Private Function ComparedToNorm(ByVal currentScore As Integer, _
                                   Optional ByVal hasAsThan As Boolean = False) As String
        Dim sReturnText As String = String.Empty

        sReturnText = "<u><b>"
        If (currentScore >= 45) Then
            sReturnText = sReturnText & "about the same"
            If hasAsThan Then sReturnText = sReturnText & " as"
        ElseIf (currentScore >= 40) Then
            sReturnText = sReturnText & "a little more"
            If hasAsThan Then sReturnText = sReturnText & " than"
        Else
            sReturnText = sReturnText & "much more"
            If hasAsThan Then sReturnText = sReturnText & " than"
        End If
        sReturnText = sReturnText & "</b></u>"

        Return sReturnText
    End Function

#End Region

#Region " SFNormCategoryTypes Enum "

    ''' <summary>
    ''' Gender categories set in LoadMember from the member's gender code, with Overall used when
    ''' the gender is not M or F.
    ''' </summary>
    Private Enum SFNormCategoryTypes
        Male = 1
        Female = 2
        Overall = 3
    End Enum

#End Region

End Class
