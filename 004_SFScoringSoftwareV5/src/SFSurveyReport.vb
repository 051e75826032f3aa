' Builds the text and numbers of a health-survey report for one survey record and exposes them
' through read-only properties. LoadReport is the only entry point: it loads the project, then the
' survey record, then the member. It checks the age, picks per-scale bullet text and compares the
' summary scores with norms, both read from XML tables. It then builds advice, chart and
' medical-expenditure text, and finally looks for an earlier session to describe change. Failures
' are recorded, not thrown, in the shared _LoadErrorEncountered and _LoadErrorMessage fields,
' which any helper may set. Later steps test that flag, and the last helper to fail owns the
' message. Values never filled keep the sentinels set by the constructor: Integer.MinValue,
' Double.MinValue, DateTime.MinValue or an empty string.
Option Compare Text

''' <summary>
''' Option Compare Text makes every string "=" and Select Case in this class case-insensitive, so a
''' report type of "Provider" is handled the same as "provider". It does not change how
''' DataTable.Select compares strings.
''' </summary>
Public Class SFSurveyReport

#Region "Member Variables"
    ''' <summary>
    ''' Holds the member's SystemUserID as text. It is set from the member record in LoadMember, and
    ''' again in LoadReport.
    ''' </summary>
    Private _SystemUserID As String
    Private _FullName As String
    ''' <summary>
    ''' Integer.MinValue marks an unknown age. The Age property turns it into the word "Unknown",
    ''' and the norm and benchmark calls turn it into -1.
    ''' </summary>
    Private _Age As Integer
    ''' <summary>
    ''' Starts empty and is later set to exactly one of "Male", "Female" or "Unknown" by the gender
    ''' mapping in LoadMember and LoadReport.
    ''' </summary>
    Private _Gender As String
    Private _SurveyID As Integer
    ''' <summary>
    ''' Compared with "provider" to switch the wording between third person ("this individual's")
    ''' and second person ("your"). It also gates the medical-expenditure section.
    ''' </summary>
    Private _ReportType As String
    ''' <summary>
    ''' An empty value selects the plain average bands for the chart text; any other value selects a
    ''' condition benchmark. The constructor leaves it as Nothing, and VB treats Nothing as equal to
    ''' "".
    ''' </summary>
    Private _BenchmarkType As String
    Private _SurveyName As String
    Public _ProjectName As String
    Public _SystemRecordID As String
    Public _RecordID As String
    Public _UserID As String
    ''' <summary>
    ''' Filled from the survey date of the current record, not from the time the report is built.
    ''' </summary>
    Private _ReportDate As DateTime
    Private _CurrentSurveyDate As DateTime
    ''' <summary>
    ''' Rounded whole-number summary scores. The advice bullets, chart text and change text are all
    ''' worked out from these rounded values.
    ''' </summary>
    Private _CurrentPhysicalHealthSummary As Integer
    Private _CurrentMentalHealthSummary As Integer
    ''' <summary>
    ''' Stays at DateTime.MinValue, and the previous scores stay at Integer.MinValue, unless an
    ''' earlier valid session is found.
    ''' </summary>
    Private _PreviousSurveyDate As DateTime
    Private _PreviousPhysicalHealthSummary As Integer
    Private _PreviousMentalHealthSummary As Integer

    ''' <summary>
    ''' One bullet per SF domain, chosen by score range from the bullets XML. A bullet stays empty
    ''' when its score is unknown, when no range matches, or when the survey type skips bullets.
    ''' </summary>
    Private _Scale_GH_Bullet As String
    Private _Scale_PF_Bullet As String
    Private _Scale_RP_Bullet As String
    Private _Scale_BP_Bullet As String
    Private _Scale_VT_Bullet As String
    Private _Scale_SF_Bullet As String
    Private _Scale_MH_Bullet As String
    Private _Scale_RE_Bullet As String
    ''' <summary>
    ''' Sentences such as "your emotional health appears to be worse", produced by comparing the MCS
    ''' and PCS with the norm table.
    ''' </summary>
    Private _Scale_MCS_SFNormComparison As String
    Private _Scale_PCS_SFNormComparison As String

    Private _SummaryScoresWYSDBullet1 As String
    Private _SummaryScoresWYSDBullet2 As String
    Private _SummaryScoresWYSDBullet3 As String
    Private _SummaryScoresProgressBullet1 As String
    Private _SummaryScoresProgressBullet2 As String
    Private _MentalHealthSummaryProgressChangeText As String
    Private _PhysicalHealthSummaryProgressChangeText As String
    Private _MentalHealthChartSummaryText As String
    Private _PhysicalHealthChartSummaryText As String
    ''' <summary>
    ''' Double.MinValue marks an unknown expenditure; while it holds that value the two expenditure
    ''' bullets are not built.
    ''' </summary>
    Private _MedicalExpenditure As Double
    Private _MedicalExpenditureComparisonToNormBullet As String
    Private _MedicalExpenditureComparisonToHealthyBullet As String
    Private _MedicalExpenditureAvgHealthy As Double
    Private _MedicalExpenditureAvgAgeGender As Double
    ''' <summary>
    ''' Set only when an earlier session with known PCS and MCS follows the current record in the
    ''' member's session list. It is read by getProgressSummaryScoresBullet.
    ''' </summary>
    Private _HasMultipleSessions As Boolean
    Private _HasMemberInfo As Boolean
    Private _SurveyRecallText As String
    ''' <summary>
    ''' Set at the end of a successful LoadReport. It can be True while _LoadErrorEncountered is
    ''' also True, because some helper errors do not stop the load.
    ''' </summary>
    Private _Loaded As Boolean
    Private _LoadErrorEncountered As Boolean
    Private _LoadErrorMessage As String
    ''' <summary>
    ''' Holds the survey record the report is built from. LoadReport briefly points it at other
    ''' sessions while searching for a previous one, then restores it.
    ''' </summary>
    Private oSurveyData As SurveyData = New SurveyData
#End Region

#Region "Properties"
    ''' <summary>
    ''' The member names are turned into text with ToString and matched against the Scale column of
    ''' the norms table, so they must read exactly "PCS" and "MCS".
    ''' </summary>
    Private Enum SFNormScaleTypes
        PCS = 1
        MCS = 2
    End Enum
    ''' <summary>
    ''' Receives the project's SurveyID, so the numbers here must match the survey IDs the project
    ''' stores. Only the SF8 case and the error message use it.
    ''' </summary>
    Private Enum SFNormSurveyTypes
        SF36V1 = 1
        SF36V2 = 2
        SF12V1 = 3
        SF12V2 = 4
        SF8 = 5
    End Enum
    ''' <summary>
    ''' The names "Male", "Female" and "Overall" go straight into the Category filter of the norms
    ''' lookup. Overall is used whenever the gender is neither M nor F.
    ''' </summary>
    Private Enum SFNormCategoryTypes
        Male = 1
        Female = 2
        Overall = 3
    End Enum
    ''' <summary>
    ''' Compared with the project's RecallPeriodID, and put into the norms filter as a number. The
    ''' values 0, 1 and 2 therefore have to match the stored IDs.
    ''' </summary>
    Private Enum RecallPeriodTypes
        Standard = 0
        Acute = 1
        TwentyFourHour = 2
    End Enum

    Public ReadOnly Property SystemUserID() As String
        Get
            Return _SystemUserID
        End Get
    End Property
    Public ReadOnly Property FullName() As String
        Get
            ' IIf evaluates both branches. That is harmless here because both are plain field
            ' reads.
            Return IIf(_FullName = String.Empty, "Unknown", _FullName)
        End Get
    End Property

    Public ReadOnly Property Age() As String
        Get
            ' Returns text even though the field is an Integer. For example, 42 comes back as
            ' "42", and the sentinel comes back as "Unknown". Because of this, IsNumeric(Age) in
            ' LoadReport skips the range check when the age is unknown.
            Return IIf(_Age = Integer.MinValue, "Unknown", _Age)
        End Get
    End Property

    Public ReadOnly Property Gender() As String
        Get
            ' Calls Trim on the field, so _Gender must never be Nothing. The constructor sets it
            ' to an empty string for that reason.
            Return IIf(_Gender.Trim = String.Empty, "Unknown", _Gender)
        End Get
    End Property

    Public ReadOnly Property SurveyID() As Integer
        Get
            Return _SurveyID
        End Get
    End Property

    Public Property ReportType() As String
        Get
            Return _ReportType
        End Get
        Set(ByVal sReportType As String)
            _ReportType = sReportType
        End Set
    End Property

    Public Property BenchmarkType() As String
        Get
            Return _BenchmarkType
        End Get
        Set(ByVal sBenchmarkType As String)
            _BenchmarkType = sBenchmarkType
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

    Public ReadOnly Property CurrentPhysicalHealthSummary() As Integer
        Get
            Return _CurrentPhysicalHealthSummary
        End Get
    End Property

    Public ReadOnly Property CurrentMentalHealthSummary() As Integer
        Get
            Return _CurrentMentalHealthSummary
        End Get
    End Property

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

    Public ReadOnly Property MentalHealthSummaryProgressChangeText() As String
        Get
            Return _MentalHealthSummaryProgressChangeText
        End Get
    End Property

    Public ReadOnly Property PhysicalHealthSummaryProgressChangeText() As String
        Get
            Return _PhysicalHealthSummaryProgressChangeText
        End Get
    End Property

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

    Public ReadOnly Property MedicalExpenditure() As Double
        Get
            Return _MedicalExpenditure
        End Get
    End Property

    Public ReadOnly Property MedicalExpenditureComparisonToNormBullet() As String
        Get
            Return _MedicalExpenditureComparisonToNormBullet
        End Get
    End Property

    Public ReadOnly Property MedicalExpenditureComparisonToHealthyBullet() As String
        Get
            Return _MedicalExpenditureComparisonToHealthyBullet
        End Get
    End Property

    Public ReadOnly Property MedicalExpenditureAvgHealthy() As Double
        Get
            Return _MedicalExpenditureAvgHealthy
        End Get
    End Property

    Public ReadOnly Property MedicalExpenditureAvgAgeGender() As Double
        Get
            Return _MedicalExpenditureAvgAgeGender
        End Get
    End Property

    Public ReadOnly Property HasMultipleSessions() As Boolean
        Get
            Return _HasMultipleSessions
        End Get
    End Property

    Public ReadOnly Property HasMemberInfo() As Boolean
        Get
            Return _HasMemberInfo
        End Get
    End Property


    Public ReadOnly Property SurveyRecallText() As String
        Get
            Return _SurveyRecallText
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
    Public ReadOnly Property SurveyData() As SurveyData
        Get
            Return Me.oSurveyData
        End Get
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Puts every field at a sentinel so the report can tell "never filled" apart from a real zero
    ''' or blank. _ReportType and _BenchmarkType are not set here; they stay Nothing until
    ''' LoadReport assigns them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _SystemUserID = String.Empty
        _FullName = String.Empty
        _Age = Integer.MinValue
        _Gender = String.Empty
        _SurveyID = Integer.MinValue
        _SurveyName = String.Empty
        _ProjectName = String.Empty
        _SystemRecordID = String.Empty
        _RecordID = String.Empty
        _UserID = String.Empty
        _ReportDate = DateTime.MinValue
        _CurrentSurveyDate = DateTime.MinValue
        _CurrentPhysicalHealthSummary = Integer.MinValue
        _CurrentMentalHealthSummary = Integer.MinValue
        _PreviousSurveyDate = DateTime.MinValue
        _PreviousPhysicalHealthSummary = Integer.MinValue
        _PreviousMentalHealthSummary = Integer.MinValue

        _Scale_GH_Bullet = String.Empty
        _Scale_PF_Bullet = String.Empty
        _Scale_RP_Bullet = String.Empty
        _Scale_BP_Bullet = String.Empty
        _Scale_VT_Bullet = String.Empty
        _Scale_SF_Bullet = String.Empty
        _Scale_MH_Bullet = String.Empty
        _Scale_RE_Bullet = String.Empty
        _Scale_MCS_SFNormComparison = String.Empty
        _Scale_PCS_SFNormComparison = String.Empty

        _SummaryScoresWYSDBullet1 = String.Empty
        _SummaryScoresWYSDBullet2 = String.Empty
        _SummaryScoresWYSDBullet3 = String.Empty
        _SummaryScoresProgressBullet1 = String.Empty
        _SummaryScoresProgressBullet2 = String.Empty

        _MentalHealthSummaryProgressChangeText = String.Empty
        _PhysicalHealthSummaryProgressChangeText = String.Empty
        _MentalHealthChartSummaryText = String.Empty
        _PhysicalHealthChartSummaryText = String.Empty
        _MedicalExpenditure = Double.MinValue
        _MedicalExpenditureComparisonToNormBullet = String.Empty
        _MedicalExpenditureComparisonToHealthyBullet = String.Empty
        _MedicalExpenditureAvgHealthy = Double.MinValue
        _MedicalExpenditureAvgAgeGender = Double.MinValue
        _HasMultipleSessions = False
        _HasMemberInfo = False
        _SurveyRecallText = String.Empty
        _Loaded = False
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty
    End Sub


#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Fills the whole report for one survey record. It loads the project, then the survey data,
    ''' then the member and norms, then the previous session, in that order. On a hard failure it
    ''' sets the error fields and returns with Loaded still False. Only the three load-status fields
    ''' are reset on entry, so reusing an instance keeps text from an earlier call wherever the new
    ''' call does not overwrite it.
    ''' </summary>
    Public Sub LoadReport(ByVal ProjectID As String, ByVal SystemRecordID As String, ByVal DataSource As String, ByVal sReportType As String, Optional ByVal sBenchmarkType As String = "")
        Dim oProject As Project = New Project
        Dim oMember As Member = New Member
        Dim strSelect As String
        Dim strSystemUserID As String = String.Empty
        Dim iPreviousSurveyRowIndex As Integer
        Dim oMemberSessionsData As MemberSessionsData
        Dim SFNormCategory As SFNormCategoryTypes

        _Loaded = False
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty

        'Load project data
        oProject.Load(ProjectID, DataSource)
        'If the specified project was successfully loaded
        If oProject.Loaded Then
            With Me
                ._SurveyID = oProject.SurveyID
                ._SurveyName = oProject.SurveyName
                ' A RecallPeriodID other than 0, 1 or 2 matches no case and leaves
                ' _SurveyRecallText unchanged, which on a fresh instance means empty.
                Select Case oProject.RecallPeriodID
                    Case RecallPeriodTypes.Standard
                        ._SurveyRecallText = "past 4 weeks"
                    Case RecallPeriodTypes.Acute
                        ._SurveyRecallText = "past week"
                    Case RecallPeriodTypes.TwentyFourHour
                        ._SurveyRecallText = "past 24 hours"
                End Select
            End With
            With Me
                ._ProjectName = oProject.ProjectName
                ._ReportType = sReportType
                ._BenchmarkType = sBenchmarkType
            End With

            'Load survey data
            oSurveyData.Load(SystemRecordID, DataSource)
            ' The PCS and MCS sentinel checks come before the oSurveyData.Loaded test below, so a
            ' missing summary score ends the load with its own message, and Loaded stays False.
            If oSurveyData.PCS = Double.MinValue Then
                _LoadErrorEncountered = True
                _LoadErrorMessage = "The report cannot be generated because the Physical Component Summary is unknown."
                Exit Sub
            End If

            If oSurveyData.MCS = Double.MinValue Then
                _LoadErrorEncountered = True
                _LoadErrorMessage = "The report cannot be generated because the Mental Component Summary is unknown."
                Exit Sub
            End If

            'Load member data
            strSystemUserID = IIf(oSurveyData.Loaded, oSurveyData.SystemUserID, String.Empty)
            If oSurveyData.Loaded Then
                'Survey information
                With Me
                    ._CurrentSurveyDate = oSurveyData.SurveyDate
                    ._SystemRecordID = oSurveyData.SystemRecordID
                    ._RecordID = oSurveyData.RecordID
                    ._ReportDate = oSurveyData.SurveyDate
                    ' Math.Round uses banker's rounding before the value is narrowed to Integer.
                    ' For example, 42.5 becomes 42 and 43.5 becomes 44.
                    ._CurrentPhysicalHealthSummary = Math.Round(oSurveyData.PCS)
                    ._CurrentMentalHealthSummary = Math.Round(oSurveyData.MCS)
                End With

                'Load member information
                oMember = LoadMember(strSystemUserID, DataSource)
                With Me
                    ._SystemUserID = oMember.SystemUserID.ToString()
                    ' The age comes from the survey record, not from the member record.
                    ._Age = oSurveyData.Age
                    ._FullName = (oMember.FirstName & " " & oMember.LastName).Trim()
                    Select Case GetGender(oMember.Gender)
                        Case "M"
                            ._Gender = "Male"
                            SFNormCategory = SFNormCategoryTypes.Male
                        Case "F"
                            ._Gender = "Female"
                            SFNormCategory = SFNormCategoryTypes.Female
                        Case Else
                            ._Gender = "Unknown"
                            SFNormCategory = SFNormCategoryTypes.Overall
                    End Select
                    ._UserID = oMember.UserID
                    ._CurrentPhysicalHealthSummary = Math.Round(oSurveyData.PCS)
                    ._CurrentMentalHealthSummary = Math.Round(oSurveyData.MCS)
                End With

                ' Ensure age is between 18 And 200 and not empty
                If IsNumeric(Age) Then
                    If CDbl(Age) < 18 Or CDbl(Age) > 200 Then
                        _LoadErrorEncountered = True
                        _LoadErrorMessage = "The report cannot be generated because SF norms are unavailable for the specified age."
                        Exit Sub
                    End If
                End If

                ' By SFNormSurveyTypes, IDs 1 and 3 are SF36V1 and SF12V1. Those surveys get no
                ' domain bullets and no norm comparison, but still receive the advice, chart and
                ' expenditure text below.
                If oProject.SurveyID = 1 Or oProject.SurveyID = 3 Then
                Else
                    'Load bullet text
                    Dim dt As DataTable = getSFBulletsDataTables()

                    If Not LoadErrorEncountered Then
                        strSelect = "Domain = 'GH'"
                        ' The filter treats each range as open at the start and closed at the end.
                        ' For example, a GH score of 47.3 matches a row with RangeStart 45 and
                        ' RangeEnd 50, but a score of exactly 45 falls into the lower row. The
                        ' score is formatted with the table's invariant locale so the decimal
                        ' point is always ".".
                        strSelect &= " AND RangeStart < " & oSurveyData.GH_NBS.ToString(dt.Locale)
                        strSelect &= " AND RangeEnd >= " & oSurveyData.GH_NBS.ToString(dt.Locale)

                        ' The filter text is built even for an unknown score, but it is only run
                        ' when the score is not the Double.MinValue sentinel.
                        If oSurveyData.GH_NBS <> Double.MinValue Then
                            Dim row() As System.Data.DataRow = dt.Select(strSelect)

                            ' When several rows match, the first row returned supplies the text.
                            ' When none match, the bullet keeps its previous value.
                            If row.Length <> 0 Then
                                With row(0)
                                    _Scale_GH_Bullet = .Item("BulletText")
                                End With
                            End If
                        End If

                        'PF Bullet
                        strSelect = "Domain = 'PF'"
                        ' PF and the later domains repeat the GH pattern: the same half-open
                        ' range, the same sentinel guard, and the same use of the first matching
                        ' row.
                        strSelect &= " AND RangeStart < " & oSurveyData.PF_NBS.ToString(dt.Locale)
                        strSelect &= " AND RangeEnd >= " & oSurveyData.PF_NBS.ToString(dt.Locale)

                        If oSurveyData.PF_NBS <> Double.MinValue Then
                            Dim row() As System.Data.DataRow = dt.Select(strSelect)

                            If row.Length <> 0 Then
                                With row(0)
                                    _Scale_PF_Bullet = .Item("BulletText")
                                End With
                            End If
                        End If

                        'RP Bullet
                        strSelect = "Domain = 'RP'"
                        strSelect &= " AND RangeStart < " & oSurveyData.RP_NBS.ToString(dt.Locale)
                        strSelect &= " AND RangeEnd >= " & oSurveyData.RP_NBS.ToString(dt.Locale)

                        If oSurveyData.RP_NBS <> Double.MinValue Then
                            Dim row() As System.Data.DataRow = dt.Select(strSelect)

                            If row.Length <> 0 Then
                                With row(0)
                                    _Scale_RP_Bullet = .Item("BulletText")
                                End With
                            End If
                        End If

                        'BP Bullet
                        strSelect = "Domain = 'BP'"
                        strSelect &= " AND RangeStart < " & oSurveyData.BP_NBS.ToString(dt.Locale)
                        strSelect &= " AND RangeEnd >= " & oSurveyData.BP_NBS.ToString(dt.Locale)

                        If oSurveyData.BP_NBS <> Double.MinValue Then
                            Dim row() As System.Data.DataRow = dt.Select(strSelect)

                            If row.Length <> 0 Then
                                With row(0)
                                    _Scale_BP_Bullet = .Item("BulletText")
                                End With
                            End If
                        End If

                        'VT Bullet
                        strSelect = "Domain = 'VT'"
                        strSelect &= " AND RangeStart < " & oSurveyData.VT_NBS.ToString(dt.Locale)
                        strSelect &= " AND RangeEnd >= " & oSurveyData.VT_NBS.ToString(dt.Locale)

                        If oSurveyData.VT_NBS <> Double.MinValue Then
                            Dim row() As System.Data.DataRow = dt.Select(strSelect)

                            If row.Length <> 0 Then
                                With row(0)
                                    _Scale_VT_Bullet = .Item("BulletText")
                                End With
                            End If
                        End If

                        'SF Bullet
                        strSelect = "Domain = 'SF'"
                        strSelect &= " AND RangeStart < " & oSurveyData.SF_NBS.ToString(dt.Locale)
                        strSelect &= " AND RangeEnd >= " & oSurveyData.SF_NBS.ToString(dt.Locale)

                        If oSurveyData.SF_NBS <> Double.MinValue Then
                            Dim row() As System.Data.DataRow = dt.Select(strSelect)

                            If row.Length <> 0 Then
                                With row(0)
                                    _Scale_SF_Bullet = .Item("BulletText")
                                End With
                            End If
                        End If

                        'MH Bullet
                        strSelect = "Domain = 'MH'"
                        strSelect &= " AND RangeStart < " & oSurveyData.MH_NBS.ToString(dt.Locale)
                        strSelect &= " AND RangeEnd >= " & oSurveyData.MH_NBS.ToString(dt.Locale)

                        If oSurveyData.MH_NBS <> Double.MinValue Then
                            Dim row() As System.Data.DataRow = dt.Select(strSelect)

                            If row.Length <> 0 Then
                                With row(0)
                                    _Scale_MH_Bullet = .Item("BulletText")
                                End With
                            End If
                        End If

                        'RE Bullet
                        strSelect = "Domain = 'RE'"
                        strSelect &= " AND RangeStart < " & oSurveyData.RE_NBS.ToString(dt.Locale)
                        strSelect &= " AND RangeEnd >= " & oSurveyData.RE_NBS.ToString(dt.Locale)

                        If oSurveyData.RE_NBS <> Double.MinValue Then
                            Dim row() As System.Data.DataRow = dt.Select(strSelect)

                            If row.Length <> 0 Then
                                With row(0)
                                    _Scale_RE_Bullet = .Item("BulletText")
                                End With
                            End If
                        End If
                    End If

                    'SF36 Standard Norms bullets (Physical Component Summary score & Mental Component Summary score)
                    _Scale_PCS_SFNormComparison = getSFNormsScaleComparison(oSurveyData.PCS, SFNormScaleTypes.PCS, SurveyID, oProject.RecallPeriodID, IIf(_Age = Integer.MinValue, -1, Age), SFNormCategory)
                    _Scale_MCS_SFNormComparison = getSFNormsScaleComparison(oSurveyData.MCS, SFNormScaleTypes.MCS, SurveyID, oProject.RecallPeriodID, IIf(_Age = Integer.MinValue, -1, Age), SFNormCategory)
                End If

                'WHAT YOU SHOULD DO BULLETS
                _SummaryScoresWYSDBullet1 = getWhatYouShouldDoSummaryScoresBullet(Me.CurrentPhysicalHealthSummary, Me.CurrentMentalHealthSummary, 1)
                _SummaryScoresWYSDBullet2 = getWhatYouShouldDoSummaryScoresBullet(Me.CurrentPhysicalHealthSummary, Me.CurrentMentalHealthSummary, 2)
                _SummaryScoresWYSDBullet3 = getWhatYouShouldDoSummaryScoresBullet(Me.CurrentPhysicalHealthSummary, Me.CurrentMentalHealthSummary, 3)

                'NOW WORDS ABOVE CHARTS
                _SummaryScoresProgressBullet1 = getProgressSummaryScoresBullet(Me.PhysicalHealthSummaryProgressChangeText, Me.MentalHealthSummaryProgressChangeText, 1)
                _PhysicalHealthChartSummaryText = getSummaryScoreChartSummary(Me.CurrentPhysicalHealthSummary, SFNormScaleTypes.PCS)
                _MentalHealthChartSummaryText = getSummaryScoreChartSummary(Me.CurrentMentalHealthSummary, SFNormScaleTypes.MCS)

                'MEDICAL EXPENDITURE
                _MedicalExpenditure = oSurveyData.MedicalExpenditure
                ' Expenditure comparisons are built only for provider reports (compared
                ' case-insensitively) in projects that enable the flag. The raw expenditure itself
                ' is always copied above.
                If oProject.MedicalExpenditureFlag And sReportType = "provider" Then
                    If Me._MedicalExpenditure <> Double.MinValue Then
                        ' Must run before the two bullet functions, because they read the averages
                        ' this call fills in.
                        GetMedicalExpenditureMeans()

                        Me._MedicalExpenditureComparisonToNormBullet = getMedicalExpenditureComparisonToNormBullet()
                        _MedicalExpenditureComparisonToHealthyBullet = getMedicalExpenditureComparisonToHealthyBullet()
                    End If

                End If

                'Load previous completed survey
                If oMember.Loaded Then
                    'Set member info flag to True - at least some member info exists; user has therefore "signed in" 
                    _HasMemberInfo = True

                    'Initialize multiple sessions flag to False
                    _HasMultipleSessions = False

                    'Load all the completed sessions for this member
                    oMemberSessionsData = New MemberSessionsData()
                    ' Uses the SystemUserID property, which LoadMember filled from the member
                    ' record, rather than the local copy taken from the survey data.
                    oMemberSessionsData.Load(SystemUserID, DataSource, "")

                    ' Indices run from 1 to Count. The row that follows the current SystemRecordID
                    ' is taken as the previous survey, so this depends on the order in which
                    ' MemberSessionsData returns its rows. Only that one following row is tried.
                    ' If its PCS or MCS is unknown, no older row is tried unless the current ID
                    ' appears again. The survey the report is built from is put back afterwards.
                    Dim oReportSurveyData As SurveyData = oSurveyData
                    ' Exit For stops at the first usable match, so at most one previous session is
                    ' ever recorded.
                    For iPreviousSurveyRowIndex = 1 To oMemberSessionsData.Count
                        oSurveyData = oMemberSessionsData.Item(iPreviousSurveyRowIndex)
                        'If the starting index is less than the number of rows
                        If oSurveyData.SystemRecordID = SystemRecordID And iPreviousSurveyRowIndex < oMemberSessionsData.Count Then
                            oSurveyData = oMemberSessionsData.Item(iPreviousSurveyRowIndex + 1)
                            'If the previous survey is valid (valid values for PCS and MCS)
                            If oSurveyData.PCS <> Double.MinValue And oSurveyData.MCS <> Double.MinValue Then
                                'We have at least one previous completed survey taken with the same project
                                oSurveyData = oMemberSessionsData.Item(iPreviousSurveyRowIndex + 1)
                                _HasMultipleSessions = True
                                Exit For
                            End If
                        End If
                    Next

                    '*******************INFO ABOUT CHANGES FROM PREVIOUS COMPLETED SURVEY************************************
                    If HasMultipleSessions Then
                        'We have at least one previous completed survey taken with the same project
                        With Me
                            ._PreviousSurveyDate = oSurveyData.SurveyDate
                            ._PreviousPhysicalHealthSummary = Math.Round(oSurveyData.PCS)
                            ._PreviousMentalHealthSummary = Math.Round(oSurveyData.MCS)
                        End With

                        ' Current minus previous, both rounded. For example, 47 now against 52
                        ' before is a difference of -5 and gives "worse".
                        _PhysicalHealthSummaryProgressChangeText = getSummaryScaleScoreChangeText(Me.CurrentPhysicalHealthSummary, Me.PreviousPhysicalHealthSummary)
                        _MentalHealthSummaryProgressChangeText = getSummaryScaleScoreChangeText(Me.CurrentMentalHealthSummary, Me.PreviousMentalHealthSummary)
                        ' Overwrites the first-pass progress bullet with the wording for a change
                        ' between sessions. Bullet 2 is only ever built in this branch.
                        _SummaryScoresProgressBullet1 = getProgressSummaryScoresBullet(Me.PhysicalHealthSummaryProgressChangeText, Me.MentalHealthSummaryProgressChangeText, 1)
                        _SummaryScoresProgressBullet2 = getProgressSummaryScoresBullet(Me.PhysicalHealthSummaryProgressChangeText, Me.MentalHealthSummaryProgressChangeText, 2)
                    End If
                    ' Restores the report's own survey record, so the SurveyData property
                    ' afterwards exposes the current session and not the previous one.
                    oSurveyData = oReportSurveyData
                End If
                ' Marks the load complete even if a helper has set the error flag along the way.
                ' Callers may need to check both Loaded and LoadErrorEncountered.
                _Loaded = True
            Else    'NO DATA WAS LOADED FOR THIS RECORD ID!
                _LoadErrorEncountered = True
                ' Prefers the survey loader's own message when it reported one, and falls back to
                ' a "not found" message otherwise.
                _LoadErrorMessage = IIf(oSurveyData.LoadErrorEncountered, oSurveyData.LoadErrorMessage, "ERR: SystemRecordID '" & SystemRecordID & "' NOT FOUND.")
            End If
        Else    'NO DATA WAS LOADED FOR THIS PROJECT ID!
            _LoadErrorEncountered = True
            _LoadErrorMessage = IIf(oProject.LoadErrorEncountered, oProject.LoadErrorMessage, "ERR: Project ID '" & ProjectID & "' NOT FOUND.")
        End If
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Loads the member by SystemUserID and copies the name, gender and user ID into this report.
    ''' It returns the member so LoadReport can test its Loaded flag and reuse its fields.
    ''' </summary>
    Private Function LoadMember(ByVal sSystemUserID As String, ByVal sDataSource As String) As Member
        Dim oMember As Member

        oMember = New Member()

        Try
            ' The connection is opened with the current project's path. Any exception from opening
            ' is discarded, and the member load below runs either way.
            modDBAccess.OpenConnection(modMain.oCurrentProject.ProjectPath)

        Catch ex As Exception
        End Try

        ' Loads by SystemUserID in default case
        oMember.LoadBySystemUserID(sSystemUserID, sDataSource)
        With Me
            ._SystemUserID = oMember.SystemUserID.ToString()
            ' Trim removes the joining space when one of the names is blank. If both are blank the
            ' result is empty, and FullName then reports "Unknown".
            ._FullName = (oMember.FirstName & " " & oMember.LastName).Trim()
            Dim SFNormCategory As SFNormCategoryTypes
            Select Case GetGender(oMember.Gender)
                Case "M"
                    ._Gender = "Male"
                    SFNormCategory = SFNormCategoryTypes.Male
                Case "F"
                    ._Gender = "Female"
                    SFNormCategory = SFNormCategoryTypes.Female
                Case Else
                    ._Gender = "Unknown"
                    SFNormCategory = SFNormCategoryTypes.Overall
            End Select
            ._UserID = oMember.UserID
        End With

        Return oMember
    End Function

    ''' <summary>
    ''' Reads the domain-bullet XML into a DataTable so LoadReport can pick bullets with Select
    ''' filters. On failure it sets the shared error fields and returns the table with whatever rows
    ''' were added before the failure, possibly none.
    ''' </summary>
    Private Function getSFBulletsDataTables() As System.Data.DataTable
        Dim oColumns(2) As System.Data.DataColumn
        Dim oColumn As System.Data.DataColumn
        Dim oRow As System.Data.DataRow
        Dim oDataTable As System.Data.DataTable
        Dim oAttribute As System.Xml.XmlAttribute
        Dim oXmlDocument As System.Xml.XmlDocument
        Dim oNode As System.Xml.XmlNode
        Dim oNodeList As System.Xml.XmlNodeList
        Dim strMessage As String
        Dim strXmlSource As String
        Dim strXPathExpression As String

        ' The setting is appended directly to the application directory with no separator added,
        ' so the setting value must begin with its own path separator.
        strXmlSource = My.Application.Info.DirectoryPath & My.Settings.SFBulletsXMLSource
        strXPathExpression = My.Settings.SFBulletsRecordXPath
        oXmlDocument = New System.Xml.XmlDocument()
        ' With no resolver, loading the XML does not fetch external DTDs or entities.
        oXmlDocument.XmlResolver = Nothing

        'Create standardized table schema.
        oDataTable = New System.Data.DataTable("SFBullets")
        ' The invariant locale is what the score filters in LoadReport rely on, because they
        ' format each score with dt.Locale.
        oDataTable.Locale = System.Globalization.CultureInfo.InvariantCulture()

        'Define the Domain column
        oColumn = New DataColumn("Domain", System.Type.GetType("System.String"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)
        oColumns(0) = oColumn

        'Define the RangeStart column
        oColumn = New DataColumn("RangeStart", System.Type.GetType("System.Double"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)
        oColumns(1) = oColumn

        'Define the RangeEnd column
        oColumn = New DataColumn("RangeEnd", System.Type.GetType("System.Double"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)
        oColumns(2) = oColumn

        'Define the RangeStartInclusive column
        oColumn = New DataColumn("RangeStartInclusive", System.Type.GetType("System.Byte"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)

        'Define the RangeEndInclusive column
        oColumn = New DataColumn("RangeEndInclusive", System.Type.GetType("System.Byte"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)

        'Define the BulletText column
        oColumn = New DataColumn("BulletText", System.Type.GetType("System.String"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)

        'Set table PrimaryKey
        oDataTable.PrimaryKey = oColumns

        Try
            oXmlDocument.Load(strXmlSource)

            'Get Bullets Node list
            oNodeList = oXmlDocument.SelectNodes(strXPathExpression)
            ' An XPath that matches nothing is reported as an error rather than leaving the bullet
            ' table silently empty.
            If oNodeList.Count() = 0 Then
                strMessage = "ERR: SFBullets records NOT retrieved." & Chr(13) & Chr(10)
                strMessage &= "XML Source: " & strXmlSource & Chr(13) & Chr(10)
                strMessage &= "XPath Expression: " & strXPathExpression & Chr(13) & Chr(10)
                _LoadErrorEncountered = True
                _LoadErrorMessage = strMessage
            Else
                'Process nodes into table

                For Each oNode In oNodeList
                    oRow = oDataTable.NewRow()
                    ' Attributes not named in the Select Case are ignored. A record that lacks one
                    ' of the required attributes leaves a null in a non-null column, so Rows.Add
                    ' throws.
                    For Each oAttribute In oNode.Attributes()
                        Select Case oAttribute.Name
                            Case "Domain", "BulletText"
                                oRow(oAttribute.Name) = oAttribute.Value

                            Case "RangeStart", "RangeEnd"
                                ' Range bounds are parsed with the application's en-US number
                                ' format, so "47.5" reads the same whatever the current culture
                                ' is.
                                oRow(oAttribute.Name) = Double.Parse(oAttribute.Value, modMain.enUS_NumberFormatInfo)

                            Case "RangeStartInclusive", "RangeEndInclusive"
                                ' CByte expects a small whole number such as "0" or "1". Any other
                                ' text throws and ends up in the Catch.
                                oRow(oAttribute.Name) = CByte(oAttribute.Value)

                        End Select
                    Next
                    oDataTable.Rows.Add(oRow)
                Next
            End If

        Catch ex As Exception
            _LoadErrorEncountered = True
            _LoadErrorMessage = ex.Message
        End Try

        Return (oDataTable)
    End Function

    ''' <summary>
    ''' Reads the SF norms XML into a DataTable keyed on everything except SurveyName and Norm. It
    ''' fails the same way as the bullets loader, through the shared error fields. It is called once
    ''' per norm comparison, so a report reads the file twice.
    ''' </summary>
    Private Function getSFNormsDataTable() As System.Data.DataTable
        ' Seven key columns: SurveyID, RecallPeriodID, Scale, Category, AgeStart, AgeEnd and
        ' NormSet. Two records that differ only in SurveyName or Norm collide on the key.
        Dim oColumns(7) As System.Data.DataColumn
        Dim oColumn As System.Data.DataColumn
        Dim oRow As System.Data.DataRow
        Dim oDataTable As System.Data.DataTable
        Dim oAttribute As System.Xml.XmlAttribute
        Dim oXmlDocument As System.Xml.XmlDocument
        Dim oNode As System.Xml.XmlNode
        Dim oNodeList As System.Xml.XmlNodeList
        Dim strMessage As String
        Dim strXmlSource As String
        Dim strXPathExpression As String

        strXmlSource = My.Application.Info.DirectoryPath & My.Settings.SFNormsXMLSource
        strXPathExpression = My.Settings.SFNormsRecordXPath
        oXmlDocument = New System.Xml.XmlDocument()
        oXmlDocument.XmlResolver = Nothing

        'Create standardized table schema.
        oDataTable = New System.Data.DataTable("SFNorms")

        'Define the SurveyID column
        oColumn = New DataColumn("SurveyID", System.Type.GetType("System.Int32"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)
        oColumns(0) = oColumn

        'Define the SurveyName column
        oColumn = New DataColumn("SurveyName", System.Type.GetType("System.String"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)

        'Define the RecallPeriodID column
        oColumn = New DataColumn("RecallPeriodID", System.Type.GetType("System.Int32"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)
        oColumns(1) = oColumn

        'Define the Scale column
        oColumn = New DataColumn("Scale", System.Type.GetType("System.String"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)
        oColumns(2) = oColumn

        'Define the Category column
        oColumn = New DataColumn("Category", System.Type.GetType("System.String"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)
        oColumns(3) = oColumn

        'Define the AgeStart column
        oColumn = New DataColumn("AgeStart", System.Type.GetType("System.Int32"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)
        oColumns(4) = oColumn

        'Define the AgeEnd column
        oColumn = New DataColumn("AgeEnd", System.Type.GetType("System.Int32"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)
        oColumns(5) = oColumn

        'Define the NormSet column
        oColumn = New DataColumn("NormSet", System.Type.GetType("System.String"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)
        oColumns(6) = oColumn

        'Define the Norm column
        oColumn = New DataColumn("Norm", System.Type.GetType("System.Double"))
        oColumn.AllowDBNull = False
        oDataTable.Columns.Add(oColumn)

        'Set table PrimaryKey
        oDataTable.PrimaryKey = oColumns

        Try
            oXmlDocument.Load(strXmlSource)

            'Get SFNorms Node list
            oNodeList = oXmlDocument.SelectNodes(strXPathExpression)
            If oNodeList.Count() = 0 Then
                strMessage = "ERR: SFNorms records NOT retrieved." & Chr(13) & Chr(10)
                strMessage &= "XML Source: " & strXmlSource & Chr(13) & Chr(10)
                strMessage &= "XPath Expression: " & strXPathExpression & Chr(13) & Chr(10)
                _LoadErrorEncountered = True
                _LoadErrorMessage = strMessage
            Else
                'Process nodes into table
                For Each oNode In oNodeList
                    oRow = oDataTable.NewRow()
                    For Each oAttribute In oNode.Attributes()
                        Select Case oAttribute.Name
                            Case "SurveyID", "AgeStart", "AgeEnd", "RecallPeriodID"
                                ' Whole-number columns go through CInt. Non-numeric text throws
                                ' and is recorded as the load error.
                                oRow(oAttribute.Name) = CInt(oAttribute.Value)

                            Case "SurveyName", "NormSet", "Scale", "Category"
                                oRow(oAttribute.Name) = oAttribute.Value

                            Case "Norm"
                                oRow(oAttribute.Name) = Double.Parse(oAttribute.Value, modMain.enUS_NumberFormatInfo)
                        End Select
                    Next
                    oDataTable.Rows.Add(oRow)

                Next

            End If

        Catch ex As Exception
            _LoadErrorEncountered = True
            _LoadErrorMessage = ex.Message
        End Try

        Return (oDataTable)
    End Function

    ''' <summary>
    ''' Finds the norm for a scale, survey name, recall period, norm set, gender category and age,
    ''' and describes the score's distance from it in words. It returns an empty string when no norm
    ''' applies or when any earlier error is already recorded.
    ''' </summary>
    Private Function getSFNormsScaleComparison(ByVal ScaleScore As Double, ByVal ScaleType As SFNormScaleTypes, ByVal SurveyType As SFNormSurveyTypes, ByVal RecallPeriodType As RecallPeriodTypes, ByVal Age As Integer, ByVal CategoryType As SFNormCategoryTypes) As String 'Male or Female
        Dim row() As System.Data.DataRow
        Dim dt As System.Data.DataTable
        Dim SFScore As Double
        Dim SFNorm As Double
        Dim strSelect As String = String.Empty
        Dim HealthDescriptor As String = String.Empty
        Dim strMessage As String
        Dim psReportType As String

        If Me._ReportType = "provider" Then
            psReportType = "this individual's"
        Else
            psReportType = "your"
        End If

        dt = getSFNormsDataTable()
        ' Any error already on record, including one left by the bullet table, stops the
        ' comparison, and the function returns an empty string.
        If Not LoadErrorEncountered Then
            Select Case ScaleType
                Case SFNormScaleTypes.MCS
                    HealthDescriptor = psReportType & " emotional health appears to be "
                Case Else
                    HealthDescriptor = psReportType & " physical health appears to be "
            End Select
            'Select Norm entries
            strSelect = "Scale = '" & ScaleType.ToString() & "'"
            ' The survey is matched through the current survey's ScoringModule against the
            ' SurveyName column, not through the SurveyType argument. The norm set comes from the
            ' current project.
            strSelect &= " AND SurveyName = '" & oCurrentSurvey.ScoringModule & "' " 'e.g., SF-36v2
            strSelect &= " AND RecallPeriodID = " & CStr(RecallPeriodType)
            strSelect &= " AND NormSet = '" & oCurrentProject.NormSet & "'"
            strSelect &= " AND Category = '" & CategoryType.ToString() & "'"
            ' The three clauses accept an age at the closed start of a range, a single-age range,
            ' or an age at the closed end of a range. For example, age 45 matches both 35–45 and
            ' 45–55, and the first row returned is used.
            strSelect &= " AND ((AgeStart <= " & Age.ToString() & " AND AgeEnd > " & Age.ToString() & ")"
            strSelect &= " OR (AgeStart = " & Age.ToString() & " AND AgeEnd = " & Age.ToString() & ")"
            strSelect &= " OR (AgeStart < " & Age.ToString() & " AND AgeEnd >= " & Age.ToString() & "))"

            row = dt.Select(strSelect)

            If row.Length <> 0 Then
                With row(0)
                    SFNorm = CDbl(.Item("Norm"))
                    ' The difference is rounded with banker's rounding before banding. For
                    ' example, a score of 43.6 against a norm of 50.1 gives -6.5, which rounds to
                    ' -6, so the text is "worse".
                    SFScore = Math.Round(ScaleScore - SFNorm)

                    ' Bands on the rounded difference: -10 or less is much worse, -9 to -6 worse,
                    ' -5 to 5 about the same, 6 to 9 better, and 10 or more much better.
                    If SFScore <= -10 Then
                        HealthDescriptor &= "much worse"
                    ElseIf SFScore > -10 And SFScore < -5 Then
                        HealthDescriptor &= "worse"
                    ElseIf SFScore >= -5 And SFScore <= 5 Then
                        HealthDescriptor &= "about the same"
                    ElseIf SFScore > 5 And SFScore < 10 Then
                        HealthDescriptor &= "better"
                    Else
                        HealthDescriptor &= "much better"
                    End If
                End With
            Else
                ' A missing norm is accepted quietly only for SF8 with a known gender, a known age
                ' and the acute or 24-hour recall. Every other miss records an error that lists
                ' the inputs used.
                If SurveyType = SFNormSurveyTypes.SF8 _
                 And CategoryType <> SFNormCategoryTypes.Overall _
                 And (RecallPeriodType = RecallPeriodTypes.Acute Or RecallPeriodType = RecallPeriodTypes.TwentyFourHour) _
                 And Age <> -1 Then
                    HealthDescriptor = String.Empty
                Else
                    HealthDescriptor = String.Empty
                    strMessage = "ERR: SF norm record NOT retrieved." & Chr(13) & Chr(10)
                    strMessage &= "Survey: " & SurveyType.ToString() & Chr(13) & Chr(10)
                    strMessage &= "Scale: " & ScaleType.ToString() & Chr(13) & Chr(10)
                    strMessage &= "Age: " & Age.ToString() & Chr(13) & Chr(10)
                    strMessage &= "Category: " & CategoryType.ToString() & Chr(13) & Chr(10)
                    _LoadErrorEncountered = True
                    _LoadErrorMessage = strMessage
                End If
            End If

        End If

        Return HealthDescriptor
    End Function

    ''' <summary>
    ''' Picks one of three advice sentences from the rounded summary scores. The text is always
    ''' second person, whatever the report type.
    ''' </summary>
    Private Function getWhatYouShouldDoSummaryScoresBullet(ByVal PCSScaleScore As Double, ByVal MCSScaleScore As Double, ByVal BulletID As Byte) As String
        Dim strSummaryScoresWhatYouShouldDoBullet As String = String.Empty
        Dim strMessage As String

        Select Case BulletID
            Case 1
                ' The checks run in order. For example, PCS 38 with MCS 50 skips the first two and
                ' gives the "health problems" sentence, while MCS 44 gives the "next visit"
                ' sentence whatever the PCS.
                If MCSScaleScore <= 42 Then
                    strSummaryScoresWhatYouShouldDoBullet = "Schedule today, an appointment with your doctor to discuss the impact that your personal and emotional problems are having on your life."
                ElseIf MCSScaleScore > 42 And MCSScaleScore <= 45 Then
                    strSummaryScoresWhatYouShouldDoBullet = "On your next visit to the doctor be sure to discuss the impact that your personal and emotional problems are having on your life."
                ElseIf MCSScaleScore > 45 And PCSScaleScore <= 40 Then
                    strSummaryScoresWhatYouShouldDoBullet = "On your next visit to the doctor be sure to discuss the impact health problems are having on your life."
                Else
                    strSummaryScoresWhatYouShouldDoBullet = String.Empty
                End If

            Case 2
                ' A low score on either summary (MCS at most 45 or PCS at most 40) asks for a
                ' retest in one month; otherwise the retest is in three months.
                If MCSScaleScore <= 45 Or PCSScaleScore <= 40 Then
                    strSummaryScoresWhatYouShouldDoBullet = "In one month, take this survey again to continue monitoring your progress."
                ElseIf PCSScaleScore > 40 And MCSScaleScore > 45 Then
                    strSummaryScoresWhatYouShouldDoBullet = "In three months, take this survey again to continue monitoring your progress."
                Else
                    strSummaryScoresWhatYouShouldDoBullet = String.Empty
                End If

            Case 3
                strSummaryScoresWhatYouShouldDoBullet = "By showing this report to your doctor or other health care provider, you can work together to make sure that your physical and mental health are as good as they can be."

            ' An unknown bullet ID returns empty and records an error naming the ID.
            Case Else
                strSummaryScoresWhatYouShouldDoBullet = String.Empty
                strMessage = "ERR: Unrecognized 'What You Should Do' bullet ID " & "'" & BulletID.ToString() & "'." & Chr(13) & Chr(10)
                _LoadErrorEncountered = True
                _LoadErrorMessage = strMessage
        End Select

        Return (strSummaryScoresWhatYouShouldDoBullet)
    End Function

    ''' <summary>
    ''' Classifies the change between two whole-number scores. The rounding has no effect because
    ''' the difference of two Integers is already whole.
    ''' </summary>
    Private Function getSummaryScaleScoreChangeText(ByVal CurrentScaleScore As Integer, ByVal PreviousScaleScore As Integer) As String 'CURRENT SCORE - PREVIOUS SCORE
        Dim strSummaryScoreChangeText As String = String.Empty
        Dim ScoreDifference As Double

        ScoreDifference = Math.Round((CurrentScaleScore - PreviousScaleScore))

        ' A difference of 5 or more is "better", -4 to 4 is "same", and -5 or less is "worse". The
        ' word "same" is what getProgressSummaryScoresBullet tests for.
        If ScoreDifference >= 5 Then
            strSummaryScoreChangeText = "better"

        ElseIf ScoreDifference < 5 And ScoreDifference > -5 Then
            strSummaryScoreChangeText = "same"
        Else
            strSummaryScoreChangeText = "worse"
        End If

        Return strSummaryScoreChangeText
    End Function

    ''' <summary>
    ''' Maps a rounded summary score to a band phrase for the chart sentence. Each phrase ends in
    ''' "," or "even" so it reads on into "taking into account the margin of error".
    ''' </summary>
    Private Function getSummaryScaleScoreChartDescriptionText(ByVal ScaleScore As Integer) As String
        getSummaryScaleScoreChartDescriptionText = String.Empty

        ' Bands: under 40, 40–44, 45–55, 56–60, and above 60. For example, 44 gives "below
        ' average," and 61 gives "very much above average, even".
        If ScaleScore < 40 Then
            getSummaryScaleScoreChartDescriptionText = "very much below average, even"
        ElseIf ScaleScore >= 40 And ScaleScore < 45 Then
            getSummaryScaleScoreChartDescriptionText = "below average,"
        ElseIf ScaleScore >= 45 And ScaleScore <= 55 Then
            getSummaryScaleScoreChartDescriptionText = "about average,"
        ElseIf ScaleScore > 55 And ScaleScore <= 60 Then
            getSummaryScaleScoreChartDescriptionText = "above average,"
        Else
            getSummaryScaleScoreChartDescriptionText = "very much above average, even"
        End If
    End Function

    ''' <summary>
    ''' Builds the progress sentences. The choice between first-time and change wording depends on
    ''' the HasMultipleSessions field, not on the arguments, so the same call gives different text
    ''' before and after the previous-session search.
    ''' </summary>
    Private Function getProgressSummaryScoresBullet(ByVal PCSScaleScoreChangeText As String, ByVal MCSScaleScoreChangeText As String, ByVal BulletID As Byte) As String
        Dim strSummaryScoresProgressBullet As String = String.Empty
        Dim SummaryScoreChangeFlag As Boolean
        Dim strMessage As String

        SummaryScoreChangeFlag = False

        ' Without a previous session the first-time sentence is returned for every bullet ID, and
        ' no ID error is raised.
        If HasMultipleSessions = False Then
            If Me._ReportType = "provider" Then
                strSummaryScoresProgressBullet = "This is the first time the individual has completed the survey.  We will report changes in scores the next time the individual completes this survey. "

            Else
                strSummaryScoresProgressBullet = "This is the first time you have completed the survey.  We will report changes in scores the next time you complete this survey."
            End If

        Else    'Multiple sessions
            If Me._ReportType = "provider" Then
                strSummaryScoresProgressBullet = "This individual's"

            Else
                strSummaryScoresProgressBullet = "Your"
            End If

            Select Case BulletID
                Case 1
                    ' Any change text other than "same" counts as a change. For example, "better"
                    ' for PCS with "same" for MCS gives "Your physical health summary score
                    ' changed significantly compared to the last time the survey was taken."
                    If PCSScaleScoreChangeText <> "same" And MCSScaleScoreChangeText <> "same" Then
                        strSummaryScoresProgressBullet &= " physical and mental health summary scores"
                        SummaryScoreChangeFlag = True
                    ElseIf PCSScaleScoreChangeText <> "same" Then
                        strSummaryScoresProgressBullet &= " physical health summary score"
                        SummaryScoreChangeFlag = True
                    ElseIf MCSScaleScoreChangeText <> "same" Then
                        strSummaryScoresProgressBullet &= " mental health summary score"
                        SummaryScoreChangeFlag = True
                    End If

                    If SummaryScoreChangeFlag = True Then
                        strSummaryScoresProgressBullet &= " changed significantly compared to the last time the survey was taken.  Be sure to mention this to your doctor."
                    Else
                        ' When neither score changed, the prefix already written is discarded and
                        ' the bullet is empty.
                        strSummaryScoresProgressBullet = String.Empty
                    End If

                Case 2
                    ' Bullet 2 replaces the prefix entirely with a fixed note about the 5-point
                    ' threshold that getSummaryScaleScoreChangeText uses.
                    strSummaryScoresProgressBullet = "The margin of error can cause small changes in scores.  This survey focuses on changes of 5 points or more.  However, you should always report to your doctor changes that are important to you."

                Case Else
                    strSummaryScoresProgressBullet = String.Empty
                    strMessage = "ERR: Unrecognized 'Your Progress' bullet ID " & "'" & BulletID.ToString() & "'." & Chr(13) & Chr(10)
                    _LoadErrorEncountered = True
                    _LoadErrorMessage = strMessage
            End Select
        End If

        Return (strSummaryScoresProgressBullet)
    End Function

    ''' <summary>
    ''' Builds the sentence above a summary chart, such as "Your mental health score is about
    ''' average, taking into account the margin of error." It uses condition benchmarks when a
    ''' benchmark type is set, and the fixed bands otherwise.
    ''' </summary>
    Private Function getSummaryScoreChartSummary(ByVal ScaleScore As Integer, ByVal ScaleType As SFNormScaleTypes) As String
        Dim psReportType As String
        Dim oBenchmarkID As Integer
        Dim oSFGender As Benchmarks.Gender
        Dim sBenchmarkInterpretation As String

        If Me._ReportType = "provider" Then
            psReportType = "This individual's"

        Else
            psReportType = "Your"
        End If

        If ScaleType = SFNormScaleTypes.PCS Then
            psReportType &= " physical health"
        Else
            psReportType &= " mental health"
        End If
        psReportType &= " score is"

        If BenchmarkType <> "" Then    ' We have a valid BenchmarkType
            ' Compares the Gender property, which always holds "Male", "Female" or "Unknown".
            ' Anything but Female uses the men's benchmark.
            If Gender = "Male" Then
                oSFGender = Benchmarks.Gender.Men
            ElseIf Gender = "Female" Then
                oSFGender = Benchmarks.Gender.Women
            Else    ' Actually, Gender should never be nothing but MALE or FEMALE here.
                oSFGender = Benchmarks.Gender.Men
            End If

            ' The benchmark type name is mapped to an ID. The interpretation then comes from the
            ' score, the scale name, the gender and the age, with -1 standing for an unknown age.
            oBenchmarkID = colItemBenchmarks.GetConditionBenchmarkID(_BenchmarkType) 'BenchmarkType is like "Heart Disease" - From SF LookUp.xml
            ' An unknown age is passed as -1.
            sBenchmarkInterpretation = colItemBenchmarks.GetConditionBenchmarkInterpretation(oBenchmarkID, ScaleScore, ScaleType.ToString, oSFGender, IIf(_Age = Integer.MinValue, -1, _Age))
            ' The interpretation and the benchmark name are lower-cased to fit the middle of the
            ' sentence, giving text of the form "... score is <interpretation> average for
            ' <benchmark> patients, ...".
            getSummaryScoreChartSummary = psReportType & " " & sBenchmarkInterpretation.ToLower & " average for " & _BenchmarkType.ToLower & " patients, taking into account the margin of error."
        Else
            getSummaryScoreChartSummary = psReportType & " " & getSummaryScaleScoreChartDescriptionText(ScaleScore) & " taking into account the margin of error."
        End If


    End Function

    ''' <summary>
    ''' Compares the rounded expenditure with the age and gender average filled in by
    ''' GetMedicalExpenditureMeans. For example, 5000 against 4000 gives 25, so the text reads "is
    ''' 25% above the U.S. General Population Average."
    ''' </summary>
    Private Function getMedicalExpenditureComparisonToNormBullet() As String
        getMedicalExpenditureComparisonToNormBullet = String.Empty
        Dim [ME] As Double

        [ME] = Math.Round(Me._MedicalExpenditure, 0)

        ' Only a strictly higher average gives the "equal to or below" text. An average equal to
        ' the expenditure goes to the other branch and reads "is 0% above".
        If Me._MedicalExpenditureAvgAgeGender > [ME] Then
            getMedicalExpenditureComparisonToNormBullet = "equal to or below the norm"
        Else
            getMedicalExpenditureComparisonToNormBullet = "is " & Math.Round((([ME] - Me._MedicalExpenditureAvgAgeGender) / Me._MedicalExpenditureAvgAgeGender) * 100, 0) & "% above the U.S. General Population Average."
        End If
    End Function

    ''' <summary>
    ''' Looks up two expenditure averages in the norms XML: one for the member's gender and age, and
    ''' one for the overall healthy group. It goes from the scoring module to a means-set ID, then
    ''' to that set, then to the two mean records. Each missing step records its own error and
    ''' leaves the remaining averages at Double.MinValue.
    ''' </summary>
    Public Sub GetMedicalExpenditureMeans()
        Dim oXmlDocument As System.Xml.XmlDocument
        Dim oXmlNode As System.Xml.XmlNode
        Dim oMeanNode As System.Xml.XmlNode
        Dim iMedicalExpenditureMeansSetID As Integer
        Dim strGender As String = String.Empty
        Dim strXPathExpression As String
        Dim strXmlSource As String = My.Application.Info.DirectoryPath & My.Settings.MedicalExpenditureNorms
        Dim strMedicalExpenditureNorm As String
        Dim strMessage As String
        Dim dblMedicalExpenditureNorm As Double

        ' Only "M" and "F" set a category. Any other result leaves strGender empty, and the age
        ' and gender query then asks for Category=''.
        Select Case GetGender(Me._Gender)
            Case "M"
                strGender = "Male"
            Case "F"
                strGender = "Female"
        End Select

        oXmlDocument = New System.Xml.XmlDocument
        oXmlDocument.XmlResolver = Nothing
        Try

            oXmlDocument.Load(strXmlSource)

            'Find the MedicalExpenditureMeanSetID to use
            strXPathExpression = "MedicalExpenditureMeans/MedicalExpenditureMeansLookupMaps/MedicalExpenditureMeansLookupMap[@ScoringModule='" & oCurrentSurvey.ScoringModule & "']"
            oXmlNode = oXmlDocument.SelectSingleNode(strXPathExpression)
            If oXmlNode Is Nothing Then
                strMessage = "ERR: MedicalExpenditureMeans records NOT retrieved." & Chr(13) & Chr(10)
                strMessage &= "XML Source: " & strXmlSource & Chr(13) & Chr(10)
                strMessage &= "XPath Expression: " & strXPathExpression & Chr(13) & Chr(10)
                _LoadErrorEncountered = True
                _LoadErrorMessage = strMessage

            Else
                iMedicalExpenditureMeansSetID = CInt(GetXmlAttribute(oXmlNode, "MedicalExpenditureMeanSetID"))

                'Get the set based on the ID
                oXmlNode = oXmlDocument.SelectSingleNode("MedicalExpenditureMeans/MedicalExpenditureMeansSet[@MedicalExpenditureMeanSetID=" & iMedicalExpenditureMeansSetID.ToString() & "]")
                If oXmlNode Is Nothing Then
                    strMessage = "ERR: MedicalExpenditureMeans records NOT retrieved." & Chr(13) & Chr(10)
                    strMessage &= "XML Source: " & strXmlSource & Chr(13) & Chr(10)
                    strMessage &= "XPath Expression: " & strXPathExpression & Chr(13) & Chr(10)
                    _LoadErrorEncountered = True
                    _LoadErrorMessage = strMessage

                Else
                    'Get the mean for the user
                    strXPathExpression = "MedicalExpenditureMean[@Category='" & strGender & "' and @AgeStart <= " & Me._Age.ToString() & " and @AgeEnd >= " & Me._Age.ToString() & "]"
                    oMeanNode = oXmlNode.SelectSingleNode(strXPathExpression)
                    If oMeanNode Is Nothing Then
                        strMessage = "ERR: MedicalExpenditureMeans records NOT retrieved." & Chr(13) & Chr(10)
                        strMessage &= "XML Source: " & strXmlSource & Chr(13) & Chr(10)
                        strMessage &= "XPath Expression: " & strXPathExpression & Chr(13) & Chr(10)
                        _LoadErrorEncountered = True
                        _LoadErrorMessage = strMessage

                    Else
                        strMedicalExpenditureNorm = GetXmlAttribute(oMeanNode, "Norm")
                        ' The norm is parsed with the en-US format, so the file must use "." as
                        ' its decimal separator whatever the current culture is.
                        dblMedicalExpenditureNorm = Double.Parse(strMedicalExpenditureNorm, modMain.enUS_NumberFormatInfo)
                        strMedicalExpenditureNorm = dblMedicalExpenditureNorm.ToString()
                        Me._MedicalExpenditureAvgAgeGender = CDbl(strMedicalExpenditureNorm)

                        'Get the mean for the overall health mean (not age gender dependent)
                        strXPathExpression = "MedicalExpenditureMean[@Category='OverallHealthy']"
                        oMeanNode = oXmlNode.SelectSingleNode(strXPathExpression)
                        If oMeanNode Is Nothing Then
                            strMessage = "ERR: MedicalExpenditureMeans records NOT retrieved." & Chr(13) & Chr(10)
                            strMessage &= "XML Source: " & strXmlSource & Chr(13) & Chr(10)
                            strMessage &= "XPath Expression: " & strXPathExpression & Chr(13) & Chr(10)
                            _LoadErrorEncountered = True
                            _LoadErrorMessage = strMessage

                        Else
                            strMedicalExpenditureNorm = GetXmlAttribute(oMeanNode, "Norm")
                            dblMedicalExpenditureNorm = Double.Parse(strMedicalExpenditureNorm, modMain.enUS_NumberFormatInfo)
                            strMedicalExpenditureNorm = dblMedicalExpenditureNorm.ToString()
                            Me._MedicalExpenditureAvgHealthy = CDbl(strMedicalExpenditureNorm)
                        End If

                    End If
                End If
            End If

        Catch ex As Exception
            ' Any exception, such as an unreadable file or a bad number, becomes the load error.
            ' Averages already filled before the failure keep their values.
            _LoadErrorEncountered = True
            _LoadErrorMessage = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Same rounding and formula as the norm bullet, but against the healthy-group average. For
    ''' example, 6000 against 4000 gives 50, so the text reads "50% higher than the norm".
    ''' </summary>
    Private Function getMedicalExpenditureComparisonToHealthyBullet() As String
        getMedicalExpenditureComparisonToHealthyBullet = String.Empty
        Dim [ME] As Double

        [ME] = Math.Round(Me._MedicalExpenditure, 0)

        If Me._MedicalExpenditureAvgHealthy > [ME] Then
            getMedicalExpenditureComparisonToHealthyBullet = "equal to or below the norm"
        Else
            getMedicalExpenditureComparisonToHealthyBullet = Math.Round((([ME] - Me._MedicalExpenditureAvgHealthy) / Me._MedicalExpenditureAvgHealthy) * 100, 0) & "% higher than the norm"
        End If
    End Function

#End Region

End Class
