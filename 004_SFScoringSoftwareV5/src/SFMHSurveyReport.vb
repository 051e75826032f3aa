' Builds the text of a health survey report for one survey record. LoadReport loads the project,
' the survey record and the member who took it, and checks that the physical, mental and MH
' enhanced summaries and the age are usable. It then fills read-only fields that a caller reads
' after checking Loaded or LoadErrorMessage. Per-scale bullet sentences come from an XML file read
' into a DataTable and matched by score range, while the physical and mental summaries are
' compared with norm rows from a second XML file matched by survey, recall period, norm set,
' gender category and age. Helper functions turn score thresholds into advice, progress and chart
' sentences, and use third-person wording when ReportType is "provider". Every helper reports
' failure through the shared _LoadErrorEncountered and _LoadErrorMessage fields, and Option
' Compare Text makes the class's string tests with =, <> and Select Case case-insensitive.
Option Compare Text
Public Class SFMHSurveyReport
    ''' <summary>
    ''' Holds the member's SystemUserID as text, set by LoadMember and again by LoadReport;
    ''' LoadReport also passes it through the SystemUserID property to the member sessions lookup.
    ''' </summary>
    Private _SystemUserID As String = String.Empty
    Private _FullName As String = String.Empty
    ''' <summary>
    ''' Integer.MinValue marks an age that was never set; the Age property, the heading built in
    ''' LoadReport and the -1 passed to the norm lookup all test for it.
    ''' </summary>
    Private _Age As Integer = Integer.MinValue
    Private _Gender As String = String.Empty
    Private _SurveyID As Integer = Integer.MinValue
    Public ReadOnly Property SystemUserID() As String
        Get
            Return _SystemUserID
        End Get
    End Property
    Public ReadOnly Property FullName() As String
        Get
            ' The name is stored trimmed, so a member with neither first nor last name reads as
            ' "Unknown" rather than a blank or a lone space.
            Return CStr(IIf(_FullName = String.Empty, "Unknown", _FullName))
        End Get
    End Property
    Public ReadOnly Property Age() As String
        Get
            ' Returns text so "Unknown" can stand in for the MinValue marker; LoadReport runs
            ' IsNumeric on this text to skip its age range check when the age is unknown, and
            ' converts it back with CDbl and CInt when it is known.
            Return CStr(IIf(_Age = Integer.MinValue, "Unknown", _Age))
        End Get
    End Property
    Public ReadOnly Property Gender() As String
        Get
            ' Trims before testing, so a gender made only of spaces also reads as "Unknown";
            ' LoadReport itself only ever stores Male, Female or Unknown here.
            Return CStr(IIf(_Gender.Trim = String.Empty, "Unknown", _Gender))
        End Get
    End Property
    ''' <summary>
    ''' Comes from the project and is cast to SFNormSurveyTypes when LoadReport calls the norm
    ''' comparison.
    ''' </summary>
    Public ReadOnly Property SurveyID() As Integer
        Get
            Return _SurveyID
        End Get
    End Property

    ''' <summary>
    ''' Set by LoadReport from its sReportType argument. The value "provider", in any letter case
    ''' under Option Compare Text, switches the norm, progress and chart sentences to third person.
    ''' </summary>
    Private _ReportType As String
    Public Property ReportType() As String
        Set(ByVal value As String)
            _ReportType = value
        End Set
        Get
            Return _ReportType
        End Get
    End Property

    Private _SurveyName As String = String.Empty
    Public ReadOnly Property SurveyName() As String
        Get
            Return _SurveyName
        End Get
    End Property

    Public _ProjectName As String = String.Empty
    Public ReadOnly Property ProjectName() As String
        Get
            Return _ProjectName
        End Get
    End Property
    ''' <summary>
    ''' These identity values are public fields, so callers can also write them directly; their
    ''' properties return "Unknown" in place of an empty value.
    ''' </summary>
    Public _SystemRecordID As String = String.Empty
    Public ReadOnly Property SystemRecordID() As String
        Get
            Return CStr(IIf(_SystemRecordID = String.Empty, "Unknown", _SystemRecordID))
        End Get
    End Property
    Public _RecordID As String = String.Empty
    Public ReadOnly Property RecordID() As String
        Get
            Return CStr(IIf(_RecordID = String.Empty, "Unknown", _RecordID))
        End Get
    End Property
    Public _UserID As String = String.Empty
    Public ReadOnly Property UserID() As String
        Get
            Return CStr(IIf(_UserID = String.Empty, "Unknown", _UserID))
        End Get
    End Property
    ''' <summary>
    ''' LoadReport sets both ReportDate and CurrentSurveyDate from the survey record's SurveyDate;
    ''' DateTime.MinValue means no record was loaded.
    ''' </summary>
    Private _ReportDate As DateTime = DateTime.MinValue
    Public ReadOnly Property ReportDate() As DateTime
        Get
            Return _ReportDate
        End Get
    End Property
    Private _CurrentSurveyDate As DateTime = DateTime.MinValue
    Public ReadOnly Property CurrentSurveyDate() As DateTime
        Get
            Return _CurrentSurveyDate
        End Get
    End Property
    ''' <summary>
    ''' The page title, report title and report conditions are set and read only by callers; nothing
    ''' in this class assigns them.
    ''' </summary>
    Private _PageTitle As String
    Public Property PageTitle() As String
        Set(ByVal value As String)
            _PageTitle = value
        End Set
        Get
            Return _PageTitle
        End Get
    End Property
    Private _ReportTitle As String
    Public Property ReportTitle() As String
        Set(ByVal value As String)
            _ReportTitle = value
        End Set
        Get
            Return _ReportTitle
        End Get
    End Property
    Private _ReportConditions As String
    Public Property ReportConditions() As String
        Set(ByVal value As String)
            _ReportConditions = value
        End Set
        Get
            Return _ReportConditions
        End Get
    End Property

    ''' <summary>
    ''' Rounded PCS of the current record, or Integer.MinValue until LoadReport sets it. It drives
    ''' the PCS threshold of 40 in the advice text and the physical chart sentence.
    ''' </summary>
    Private _PHSScore As Integer = Integer.MinValue
    Public Property PHSScore() As Integer
        Get
            Return _PHSScore
        End Get
        Set(ByVal value As Integer)
            _PHSScore = value
        End Set
    End Property
    Private _PHSYourScores As String
    Public Property PHSYourScores() As String
        Set(ByVal value As String)
            _PHSYourScores = value
        End Set
        Get
            Return _PHSYourScores
        End Get
    End Property
    Private _PHSWhatMean As String
    Public Property PHSWhatMean() As String
        Set(ByVal value As String)
            _PHSWhatMean = value
        End Set
        Get
            Return _PHSWhatMean
        End Get
    End Property
    Private _PHSWhatDo As String
    Public Property PHSWhatDo() As String
        Set(ByVal value As String)
            _PHSWhatDo = value
        End Set
        Get
            Return _PHSWhatDo
        End Get
    End Property
    ''' <summary>
    ''' Pipe-separated history entries of the form score,date,chart value, filled by the session
    ''' loop in LoadReport.
    ''' </summary>
    Private _PHSHistory As String
    Public Property PHSHistory() As String
        Set(ByVal value As String)
            _PHSHistory = value
        End Set
        Get
            Return _PHSHistory
        End Get
    End Property
    ''' <summary>
    ''' Rounded MCS of the current record. The advice thresholds of 42 and 45 apply to it, both in
    ''' LoadReport and in getWhatYouShouldDoSummaryScoresBullet.
    ''' </summary>
    Private _MHSScore As Integer = Integer.MinValue
    Public Property MHSScore() As Integer
        Get
            Return _MHSScore
        End Get
        Set(ByVal value As Integer)
            _MHSScore = value
        End Set
    End Property
    Private _MHSYourScores As String
    Public Property MHSYourScores() As String
        Set(ByVal value As String)
            _MHSYourScores = value
        End Set
        Get
            Return _MHSYourScores
        End Get
    End Property
    Private _MHSWhatMean As String
    Public Property MHSWhatMean() As String
        Set(ByVal value As String)
            _MHSWhatMean = value
        End Set
        Get
            Return _MHSWhatMean
        End Get
    End Property
    Private _MHSWhatDo As String
    Public Property MHSWhatDo() As String
        Set(ByVal value As String)
            _MHSWhatDo = value
        End Set
        Get
            Return _MHSWhatDo
        End Get
    End Property
    Private _MHSHistory As String
    Public Property MHSHistory() As String
        Set(ByVal value As String)
            _MHSHistory = value
        End Set
        Get
            Return _MHSHistory
        End Get
    End Property
    ''' <summary>
    ''' Rounded MH enhanced score, which LoadReport sorts into the minimal, mild, moderate or severe
    ''' depression wording of _MSYourScores.
    ''' </summary>
    Private _MSScore As Integer = Integer.MinValue
    Public Property MSScore() As Integer
        Get
            Return _MSScore
        End Get
        Set(ByVal value As Integer)
            _MSScore = value
        End Set
    End Property
    Private _MSYourScores As String
    Public Property MSYourScores() As String
        Set(ByVal value As String)
            _MSYourScores = value
        End Set
        Get
            Return _MSYourScores
        End Get
    End Property
    Private _MSWhatMean As String
    Public Property MSWhatMean() As String
        Set(ByVal value As String)
            _MSWhatMean = value
        End Set
        Get
            Return _MSWhatMean
        End Get
    End Property
    Private _MSWhatDo As String
    Public Property MSWhatDo() As String
        Set(ByVal value As String)
            _MSWhatDo = value
        End Set
        Get
            Return _MSWhatDo
        End Get
    End Property
    Private _MSHistory As String
    Public Property MSHistory() As String
        Set(ByVal value As String)
            _MSHistory = value
        End Set
        Get
            Return _MSHistory
        End Get
    End Property

    ''' <summary>
    ''' The previous session's date and rounded summaries stay at MinValue unless LoadReport finds
    ''' an earlier session with both PCS and MCS known.
    ''' </summary>
    Private _PreviousSurveyDate As DateTime = DateTime.MinValue
    Public ReadOnly Property PreviousSurveyDate() As DateTime
        Get
            Return _PreviousSurveyDate
        End Get
    End Property
    Private _PreviousPhysicalHealthSummary As Integer = Integer.MinValue
    Public ReadOnly Property PreviousPhysicalHealthSummary() As Integer
        Get
            Return _PreviousPhysicalHealthSummary
        End Get
    End Property
    Private _PreviousMentalHealthSummary As Integer = Integer.MinValue
    Public ReadOnly Property PreviousMentalHealthSummary() As Integer
        Get
            Return _PreviousMentalHealthSummary
        End Get
    End Property
    ''' <summary>
    ''' Each Scale_XX_Bullet holds the BulletText of the first bullet row whose Domain is XX and
    ''' whose range contains that scale's NBS score. It stays empty when the score is unknown, no
    ''' row matches or the bullet table failed to load.
    ''' </summary>
    Private _Scale_GH_Bullet As String = String.Empty
    Public ReadOnly Property Scale_GH_Bullet() As String
        Get
            Return _Scale_GH_Bullet
        End Get
    End Property
    Private _Scale_PF_Bullet As String = String.Empty
    Public ReadOnly Property Scale_PF_Bullet() As String
        Get
            Return _Scale_PF_Bullet
        End Get
    End Property
    Private _Scale_RP_Bullet As String = String.Empty
    Public ReadOnly Property Scale_RP_Bullet() As String
        Get
            Return _Scale_RP_Bullet
        End Get
    End Property
    Private _Scale_BP_Bullet As String = String.Empty
    Public ReadOnly Property Scale_BP_Bullet() As String
        Get
            Return _Scale_BP_Bullet
        End Get
    End Property
    Private _Scale_VT_Bullet As String = String.Empty
    Public ReadOnly Property Scale_VT_Bullet() As String
        Get
            Return _Scale_VT_Bullet
        End Get
    End Property
    Private _Scale_SF_Bullet As String = String.Empty
    Public ReadOnly Property Scale_SF_Bullet() As String
        Get
            Return _Scale_SF_Bullet
        End Get
    End Property
    Private _Scale_MH_Bullet As String = String.Empty
    Public ReadOnly Property Scale_MH_Bullet() As String
        Get
            Return _Scale_MH_Bullet
        End Get
    End Property
    Private _Scale_RE_Bullet As String = String.Empty
    Public ReadOnly Property Scale_RE_Bullet() As String
        Get
            Return _Scale_RE_Bullet
        End Get
    End Property
    ''' <summary>
    ''' Sentences such as "your emotional health appears to be about the same" from
    ''' getSFNormsScaleComparison; empty when no norm row matched.
    ''' </summary>
    Private _Scale_MCS_SFNormComparison As String = String.Empty
    Public ReadOnly Property Scale_MCS_SFNormComparison() As String
        Get
            Return _Scale_MCS_SFNormComparison
        End Get
    End Property
    Private _Scale_PCS_SFNormComparison As String = String.Empty
    Public ReadOnly Property Scale_PCS_SFNormComparison() As String
        Get
            Return _Scale_PCS_SFNormComparison
        End Get
    End Property
    ''' <summary>
    ''' The three 'What You Should Do' sentences, one per bullet ID 1 to 3 of
    ''' getWhatYouShouldDoSummaryScoresBullet.
    ''' </summary>
    Private _SummaryScoresWYSDBullet1 As String = String.Empty
    Public ReadOnly Property SummaryScoresWYSDBullet1() As String
        Get
            Return _SummaryScoresWYSDBullet1
        End Get
    End Property
    Private _SummaryScoresWYSDBullet2 As String = String.Empty
    Public ReadOnly Property SummaryScoresWYSDBullet2() As String
        Get
            Return _SummaryScoresWYSDBullet2
        End Get
    End Property
    Private _SummaryScoresWYSDBullet3 As String = String.Empty
    Public ReadOnly Property SummaryScoresWYSDBullet3() As String
        Get
            Return _SummaryScoresWYSDBullet3
        End Get
    End Property

    ''' <summary>
    ''' LoadReport sets progress bullet 1 to the first-time sentence before sessions are read, and
    ''' rebuilds both bullets once an earlier session is found; otherwise bullet 2 stays empty.
    ''' </summary>
    Private _SummaryScoresProgressBullet1 As String = String.Empty
    Public ReadOnly Property SummaryScoresProgressBullet1() As String
        Get
            Return _SummaryScoresProgressBullet1
        End Get
    End Property
    Private _SummaryScoresProgressBullet2 As String = String.Empty
    Public ReadOnly Property SummaryScoresProgressBullet2() As String
        Get
            Return _SummaryScoresProgressBullet2
        End Get
    End Property
    ''' <summary>
    ''' Each change text is "better", "same" or "worse" from getSummaryScaleScoreChangeText, and
    ''' stays empty until an earlier session with both summaries is found.
    ''' </summary>
    Private _MentalHealthSummaryProgressChangeText As String = String.Empty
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

    ''' <summary>
    ''' Each chart summary is a sentence from getSummaryScoreChartSummary that places the rounded
    ''' summary in one of five bands around average.
    ''' </summary>
    Private _MentalHealthChartSummaryText As String = String.Empty
    Public ReadOnly Property MentalHealthChartSummaryText() As String
        Get
            Return _MentalHealthChartSummaryText
        End Get
    End Property
    Private _PhysicalHealthChartSummaryText As String = String.Empty
    Public ReadOnly Property PhysicalHealthChartSummaryText() As String
        Get
            Return _PhysicalHealthChartSummaryText
        End Get
    End Property

    ''' <summary>
    ''' True only when the member's second session has both PCS and MCS;
    ''' getProgressSummaryScoresBullet reads it to choose between the first-time sentence and change
    ''' sentences.
    ''' </summary>
    Private _HasMultipleSessions As Boolean = False
    Public ReadOnly Property HasMultipleSessions() As Boolean
        Get
            Return _HasMultipleSessions
        End Get
    End Property
    ''' <summary>
    ''' Set when the member record loaded, whether or not any earlier sessions exist.
    ''' </summary>
    Private _HasMemberInfo As Boolean = False
    Public ReadOnly Property HasMemberInfo() As Boolean
        Get
            Return _HasMemberInfo
        End Get
    End Property

    ''' <summary>
    ''' The recall phrase chosen from the project's recall period; it stays empty for a
    ''' RecallPeriodID outside the three enum values.
    ''' </summary>
    Private _SurveyRecallText As String = String.Empty
    Public ReadOnly Property SurveyRecallText() As String
        Get
            Return _SurveyRecallText
        End Get
    End Property

    ''' <summary>
    ''' Load status shared by LoadReport and every helper: any step may set the flag and message,
    ''' and the last message written is the one reported.
    ''' </summary>
    Private _Loaded As Boolean = False
    Private _LoadErrorEncountered As Boolean = False
    Private _LoadErrorMessage As String = String.Empty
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
    ''' <summary>
    ''' Sets the status fields to the same values as their initializers, so a new report reads as
    ''' not loaded and error-free.
    ''' </summary>
    Public Sub New()
        _Loaded = False
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty
    End Sub
    ''' <summary>
    ''' Loads in a fixed order: project, survey record, member, scale bullets, norm comparisons,
    ''' advice and chart text, then member sessions and progress. Missing summaries and an
    ''' out-of-range age exit at once; errors from the XML tables and helpers are recorded while
    ''' loading goes on, and Loaded is decided at the end. Inside this method the SystemRecordID
    ''' parameter shadows the property of the same name.
    ''' </summary>
    Public Sub LoadReport(ByVal ProjectID As String, _
                          ByVal SystemRecordID As String, _
                          ByVal DataSource As String, _
                          ByVal sReportType As String)

        Dim oProject As New Project
        Dim oMember As New Member
        Dim oSurveyData As New SurveyData
        Dim sPointDynamicsSnippetSurveyPeriodFilterExp As String
        Dim sUserID As String = String.Empty
        Dim sGender As String
        Dim oCategoryType As SFNormCategoryTypes

        ' Resets the status first, so a failed call does not report the status of an earlier call.
        _Loaded = False
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty
        ' --- Load the Project Object
        oProject.Load(ProjectID, DataSource)
        ' On a missing or failed project, the project's own error is kept if it has one; otherwise
        ' a not-found message naming the ID is used, and nothing else is loaded.
        If Not oProject.Loaded Then
            _LoadErrorEncountered = True
            _LoadErrorMessage = IIf(oProject.LoadErrorEncountered, _
                                        oProject.LoadErrorMessage, _
                                        "ERR: Project ID '" & ProjectID & "' NOT FOUND.")
        Else
            With Me
                ._SurveyID = oProject.SurveyID
                ._SurveyName = oProject.SurveyName

                ' Maps the project's numeric recall period to the phrase shown in the report; for
                ' example Standard, value 0, gives "past 4 weeks".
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
                ' ReportType has to be set here, before getSFNormsScaleComparison,
                ' getProgressSummaryScoresBullet and getSummaryScoreChartSummary read it for their
                ' wording.
                ._ReportType = sReportType
            End With

            ' Uses the method's SystemRecordID argument, not the property.
            oSurveyData.Load(SystemRecordID, DataSource)


            ' The three summaries are tested before oSurveyData.Loaded, so a record whose summary
            ' equals Double.MinValue gets that summary's message and exits with Loaded False.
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

            If oSurveyData.MHEnhancedScore = Double.MinValue Then
                _LoadErrorEncountered = True
                _LoadErrorMessage = "The report cannot be generated because the MH Enhanced is unknown."
                Exit Sub
            End If

            ' sUserID identifies the member who owns the survey record and becomes the key for
            ' LoadMember; IIf evaluates both branches, so SystemUserID is read even when Loaded is
            ' False.
            sUserID = IIf(oSurveyData.Loaded, oSurveyData.SystemUserID, String.Empty)


            If oSurveyData.Loaded Then
                With Me
                    ' Math.Round rounds halves to the even neighbour, so a PCS of 42.5 becomes 42
                    ' and one of 43.5 becomes 44.
                    ._CurrentSurveyDate = oSurveyData.SurveyDate
                    ._SystemRecordID = oSurveyData.SystemRecordID
                    ._RecordID = oSurveyData.RecordID
                    ._ReportDate = oSurveyData.SurveyDate
                    If Not oSurveyData.PCS = Double.MinValue Then ._PHSScore = CInt(Math.Round(oSurveyData.PCS))
                    If Not oSurveyData.MCS = Double.MinValue Then ._MHSScore = CInt(Math.Round(oSurveyData.MCS))
                    If Not oSurveyData.MHEnhancedScore = Double.MinValue Then ._MSScore = CInt(Math.Round(oSurveyData.MHEnhancedScore))
                End With

                ' LoadMember also fills the name, gender and user fields; the block below sets
                ' them again the same way, adds the age and picks the norm category for the
                ' comparisons.
                oMember = LoadMember(sUserID, DataSource)

                With Me
                    ._SystemUserID = oMember.SystemUserID.ToString
                    ' The age comes from the survey record, not from the member.
                    ._Age = oSurveyData.Age
                    ._FullName = (oMember.FirstName & " " & oMember.LastName).Trim
                    ' A gender code of M or F, in any case under Option Compare Text, selects the
                    ' Male or Female norm category; any other code uses Overall and shows
                    ' "Unknown".
                    sGender = modProject.GetGender(oMember.Gender)
                    If sGender = "M" Then
                        ._Gender = "Male"
                        oCategoryType = SFNormCategoryTypes.Male
                    ElseIf sGender = "F" Then
                        ._Gender = "Female"
                        oCategoryType = SFNormCategoryTypes.Female
                    Else
                        ._Gender = "Unknown"
                        oCategoryType = SFNormCategoryTypes.Overall
                    End If

                    ._UserID = oMember.UserID
                    If Not oSurveyData.PCS = Double.MinValue Then ._PHSScore = CInt(Math.Round(oSurveyData.PCS))
                    If Not oSurveyData.MCS = Double.MinValue Then ._MHSScore = CInt(Math.Round(oSurveyData.MCS))
                    If Not oSurveyData.MHEnhancedScore = Double.MinValue Then ._MSScore = CInt(Math.Round(oSurveyData.MHEnhancedScore))
                End With

                'we only calculate bullets for ages 18 and above
                If IsNumeric(Me.Age) Then
                    ' A numeric age must lie from 18 to 200; for example 17 exits with the norms
                    ' message. An unknown age skips this check and reaches the norm lookup as -1.
                    If CDbl(Me.Age) < 18 Or CDbl(Me.Age) > 200 Then
                        _LoadErrorEncountered = True
                        _LoadErrorMessage = "The report cannot be generated because SF norms are unavailable for the specified age."
                        Exit Sub
                    End If
                End If

                ' getSFBulletsDataTables reports failure only through the error fields, so the
                ' flag is tested right after the call. On failure every scale bullet stays empty,
                ' loading continues, and Loaded ends False.
                Dim dtSFBullets As DataTable = getSFBulletsDataTables()
                If Not LoadErrorEncountered Then

                    ' Each scale follows this pattern: match rows of its domain whose range is
                    ' start-exclusive and end-inclusive. For example, a GH score of 50 matches a
                    ' row from 45 to 50 but not one from 50 to 55. The score is written in the
                    ' table's invariant locale so the filter parser reads a period as the decimal
                    ' point. The filter is built before the unknown test but runs only for a known
                    ' score, and the first matching row wins.
                    sPointDynamicsSnippetSurveyPeriodFilterExp = "Domain = 'GH'"
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeStart < " & oSurveyData.GH_NBS.ToString(dtSFBullets.Locale)
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeEnd >= " & oSurveyData.GH_NBS.ToString(dtSFBullets.Locale)
                    If Not oSurveyData.GH_NBS = Double.MinValue Then
                        Dim aRows() As DataRow = dtSFBullets.Select(sPointDynamicsSnippetSurveyPeriodFilterExp)
                        If Not aRows.Length = 0 Then
                            Dim oRow As DataRow = aRows(0)
                            _Scale_GH_Bullet = CStr(oRow("BulletText"))
                        End If
                    End If

                    ' PF, together with BP and RP, feeds the physical section of _PHSWhatMean.
                    sPointDynamicsSnippetSurveyPeriodFilterExp = "Domain = 'PF'"
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeStart < " & oSurveyData.PF_NBS.ToString(dtSFBullets.Locale)
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeEnd >= " & oSurveyData.PF_NBS.ToString(dtSFBullets.Locale)
                    If Not oSurveyData.PF_NBS = Double.MinValue Then
                        Dim aRows() As DataRow = dtSFBullets.Select(sPointDynamicsSnippetSurveyPeriodFilterExp)
                        If Not aRows.Length = 0 Then
                            Dim oRow As DataRow = aRows(0)
                            _Scale_PF_Bullet = CStr(oRow("BulletText"))
                        End If
                    End If

                    sPointDynamicsSnippetSurveyPeriodFilterExp = "Domain = 'RP'"
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeStart < " & oSurveyData.RP_NBS.ToString(dtSFBullets.Locale)
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeEnd >= " & oSurveyData.RP_NBS.ToString(dtSFBullets.Locale)
                    If Not oSurveyData.RP_NBS = Double.MinValue Then
                        Dim aRows() As DataRow = dtSFBullets.Select(sPointDynamicsSnippetSurveyPeriodFilterExp)
                        If Not aRows.Length = 0 Then
                            Dim oRow As DataRow = aRows(0)
                            _Scale_RP_Bullet = CStr(oRow("BulletText"))
                        End If
                    End If

                    sPointDynamicsSnippetSurveyPeriodFilterExp = "Domain = 'BP'"
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeStart < " & oSurveyData.BP_NBS.ToString(dtSFBullets.Locale)
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeEnd >= " & oSurveyData.BP_NBS.ToString(dtSFBullets.Locale)
                    If Not oSurveyData.BP_NBS = Double.MinValue Then
                        Dim aRows() As DataRow = dtSFBullets.Select(sPointDynamicsSnippetSurveyPeriodFilterExp)
                        If Not aRows.Length = 0 Then
                            Dim oRow As DataRow = aRows(0)
                            _Scale_BP_Bullet = CStr(oRow("BulletText"))
                        End If
                    End If

                    sPointDynamicsSnippetSurveyPeriodFilterExp = "Domain = 'VT'"
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeStart < " & oSurveyData.VT_NBS.ToString(dtSFBullets.Locale)
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeEnd >= " & oSurveyData.VT_NBS.ToString(dtSFBullets.Locale)
                    If Not oSurveyData.VT_NBS = Double.MinValue Then
                        Dim aRows() As DataRow = dtSFBullets.Select(sPointDynamicsSnippetSurveyPeriodFilterExp)
                        If Not aRows.Length = 0 Then
                            Dim oRow As DataRow = aRows(0)
                            _Scale_VT_Bullet = CStr(oRow("BulletText"))
                        End If
                    End If

                    ' SF, MH and RE feed the emotional part of _MHSWhatMean; GH and VT feed its
                    ' overall part.
                    sPointDynamicsSnippetSurveyPeriodFilterExp = "Domain = 'SF'"
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeStart < " & oSurveyData.SF_NBS.ToString(dtSFBullets.Locale)
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeEnd >= " & oSurveyData.SF_NBS.ToString(dtSFBullets.Locale)
                    If Not oSurveyData.SF_NBS = Double.MinValue Then
                        Dim aRows() As DataRow = dtSFBullets.Select(sPointDynamicsSnippetSurveyPeriodFilterExp)
                        If Not aRows.Length = 0 Then
                            Dim oRow As DataRow = aRows(0)
                            _Scale_SF_Bullet = CStr(oRow("BulletText"))
                        End If
                    End If

                    sPointDynamicsSnippetSurveyPeriodFilterExp = "Domain = 'MH'"
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeStart < " & oSurveyData.MH_NBS.ToString(dtSFBullets.Locale)
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeEnd >= " & oSurveyData.MH_NBS.ToString(dtSFBullets.Locale)
                    If Not oSurveyData.MH_NBS = Double.MinValue Then
                        Dim aRows() As DataRow = dtSFBullets.Select(sPointDynamicsSnippetSurveyPeriodFilterExp)
                        If Not aRows.Length = 0 Then
                            Dim oRow As DataRow = aRows(0)
                            _Scale_MH_Bullet = CStr(oRow("BulletText"))
                        End If
                    End If

                    sPointDynamicsSnippetSurveyPeriodFilterExp = "Domain = 'RE'"
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeStart < " & oSurveyData.RE_NBS.ToString(dtSFBullets.Locale)
                    sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RangeEnd >= " & oSurveyData.RE_NBS.ToString(dtSFBullets.Locale)
                    If Not oSurveyData.RE_NBS = Double.MinValue Then
                        Dim aRows() As DataRow = dtSFBullets.Select(sPointDynamicsSnippetSurveyPeriodFilterExp)
                        If Not aRows.Length = 0 Then
                            Dim oRow As DataRow = aRows(0)
                            _Scale_RE_Bullet = CStr(oRow("BulletText"))
                        End If
                    End If
                End If
                ' Both comparisons use the project's recall period and the gender category chosen
                ' above; an unknown age is sent as -1, and CInt turns the numeric Age text back
                ' into a number.
                _Scale_PCS_SFNormComparison = getSFNormsScaleComparison(oSurveyData.PCS, SFNormScaleTypes.PCS, CType(SurveyID, SFNormSurveyTypes), CType(oProject.RecallPeriodID, RecallPeriodTypes), CInt(IIf(_Age = Integer.MinValue, -1, Age)), oCategoryType)
                _Scale_MCS_SFNormComparison = getSFNormsScaleComparison(oSurveyData.MCS, SFNormScaleTypes.MCS, CType(SurveyID, SFNormSurveyTypes), CType(oProject.RecallPeriodID, RecallPeriodTypes), CInt(IIf(_Age = Integer.MinValue, -1, Age)), oCategoryType)

                ' Advice bullets use the rounded scores set above; the Integer values widen to the
                ' helper's Double parameters.
                _SummaryScoresWYSDBullet1 = getWhatYouShouldDoSummaryScoresBullet(PHSScore, MHSScore, 1)
                _SummaryScoresWYSDBullet2 = getWhatYouShouldDoSummaryScoresBullet(PHSScore, MHSScore, 2)
                _SummaryScoresWYSDBullet3 = getWhatYouShouldDoSummaryScoresBullet(PHSScore, MHSScore, 3)
                ' HasMultipleSessions is still False at this point, so this yields the first-time
                ' sentence; the session block below replaces it when an earlier session exists.
                _SummaryScoresProgressBullet1 = getProgressSummaryScoresBullet(Me.PhysicalHealthSummaryProgressChangeText, Me.MentalHealthSummaryProgressChangeText, 1)

                ' The chart sentences depend on PHSScore and MHSScore and on ReportType, all set
                ' earlier.
                _PhysicalHealthChartSummaryText = getSummaryScoreChartSummary(PHSScore, SFNormScaleTypes.PCS)
                _MentalHealthChartSummaryText = getSummaryScoreChartSummary(MHSScore, SFNormScaleTypes.MCS)

                'Construct the "What do my scores mean section dependent on the values of algorithmic bullets of individual scales"

                _PHSWhatMean = "<ul>" & "<b>Physically, your...</b>"
                ' Each bullet is wrapped in a list item even when it is empty, so a missing bullet
                ' shows as an empty item.
                _PHSWhatMean += "<li>" & _Scale_PF_Bullet & "</li>"
                _PHSWhatMean += "<li>" & _Scale_BP_Bullet & "</li>"
                _PHSWhatMean += "<li>" & _Scale_RP_Bullet & "</li>"
                _PHSWhatMean += "</ul>"

                ' The emotional bullets, the overall bullets and both the physical and the mental
                ' norm comparisons all go into _MHSWhatMean.
                _MHSWhatMean = "<ul>" & "<b>Emotionally, your...</b>"
                _MHSWhatMean += "<li>" & _Scale_MH_Bullet & "</li>"
                _MHSWhatMean += "<li>" & _Scale_SF_Bullet & "</li>"
                _MHSWhatMean += "<li>" & _Scale_RE_Bullet & "</li>"
                _MHSWhatMean += "<b>Overall, your...</b>"

                _MHSWhatMean += "<li>" & _Scale_GH_Bullet & "</li>"
                _MHSWhatMean += "<li>" & _Scale_VT_Bullet & "</li>"
                _MHSWhatMean += "<b>Compared to other"


                ' Completes the heading: Male gives "Compared to other men", Female "other women",
                ' and any other value "others". With a known age, a woman's heading reads
                ' "Compared to other women of similar age...".
                Select Case _Gender
                    Case "Male"
                        _MHSWhatMean += " men"
                    Case "Female"
                        _MHSWhatMean += " women"
                    Case Else
                        _MHSWhatMean += "s"
                End Select

                If _Age > Integer.MinValue Then _MHSWhatMean += " of similar age"

                _MHSWhatMean += "...</b>"

                _MHSWhatMean += "<li>" & _Scale_PCS_SFNormComparison & "</li>"
                _MHSWhatMean += "<li>" & _Scale_MCS_SFNormComparison & "</li>"
                _MHSWhatMean += "</ul>"

                'Construct the Mental Health Specific Sections for the MH Report

                'Your Scores
                _MSYourScores = "Your depression summary shows you to be "
                'Scoring according to simplified 4 pt criteria
                If Me.MSScore < 14 Then
                    _MSYourScores += "minimally depressed"
                ElseIf Me.MSScore >= 14 And Me.MSScore <= 19 Then
                    _MSYourScores += "mildly depressed"
                ElseIf Me.MSScore >= 20 And Me.MSScore <= 28 Then
                    _MSYourScores += "moderately depressed"
                ElseIf Me.MSScore >= 29 Then
                    _MSYourScores += "severely depressed"
                End If

                ' The bands cover every integer score: below 14 minimal, 14 to 19 mild, 20 to 28
                ' moderate, 29 and up severe. A score of 22 therefore reads "moderately depressed
                ' taking into account the margin of error."
                _MSYourScores += " taking into account the margin of error."

                'What you should do
                _MSWhatDo = "<ul>"

                ' Uses the same thresholds as bullets 1 and 2 of
                ' getWhatYouShouldDoSummaryScoresBullet, written as HTML list items. MHS of 42 or
                ' less asks for an appointment today, above 42 up to 45 for the next visit, and
                ' above 45 with PHS of 40 or less for the next visit about health problems; above
                ' 45 and 40 adds no first item.
                If Me.MHSScore <= 42 Then
                    _MSWhatDo += "<li>Schedule today, an appointment with your doctor to discuss the impact "
                    _MSWhatDo += "that your personal and emotional problems are having on your life.</li>"
                ElseIf Me.MHSScore > 42 And Me.MHSScore <= 45 Then
                    _MSWhatDo += "<li>On your next visit to the doctor be sure to discuss the impact that your personal "
                    _MSWhatDo += "and emotional problems are having on your life...</li>"
                ElseIf Me.MHSScore > 45 And Me.PHSScore <= 40 Then
                    _MSWhatDo += "<li>On your next visit to the doctor be sure to discuss the impact health problems "
                    _MSWhatDo += "are having on your life..</li>"
                End If

                ' Retest interval: one month if either summary is at or below its threshold,
                ' otherwise three months; for example MHS 50 with PHS 38 gives one month.
                If Me.MHSScore <= 45 Or Me.PHSScore <= 40 Then
                    _MSWhatDo += "<li>In one month, take this survey again to continue monitoring your progress.</li>"
                ElseIf Me.PHSScore > 40 And Me.MHSScore > 45 Then
                    _MSWhatDo += "<li>In three months, take this survey again to continue monitoring your progress.</li>"
                End If

                _MSWhatDo += "<li>By showing this report to your doctor or other health care provider, you can work together " & _
                               "to make sure that your physical and mental health are as good as they can be.</li>"

                _MSWhatDo += "</ul>"

                ' Histories and progress need the member, so without it this block is skipped and
                ' HasMemberInfo and HasMultipleSessions are not set.
                If oMember.Loaded Then
                    Dim iSessionsCount As Integer
                    Dim sPHSSessionValue As String
                    Dim sMHSSessionValue As String
                    Dim sMSSessionValue As String

                    _HasMemberInfo = True
                    _HasMultipleSessions = False

                    Dim oMemberSessions As New MemberSessionsData
                    ' SystemUserID is the property filled from the member, and SystemRecordID is
                    ' the method's argument.
                    oMemberSessions.Load(SystemUserID, DataSource, SystemRecordID)

                    iSessionsCount = -1
                    iSessionsCount = oMemberSessions.Count
                    ' Only the first four sessions go into the histories; a count of 0 skips the
                    ' loop.
                    If iSessionsCount > 4 Then iSessionsCount = 4
                    For iCount As Integer = 1 To iSessionsCount
                        ' oSurveyData is reused for each session item; the current record's values
                        ' were already copied into fields, and later code reads only session items
                        ' from it.
                        oSurveyData = oMemberSessions.Item(iCount)
                        sPHSSessionValue = "-1"
                        sMHSSessionValue = "-1"
                        sMSSessionValue = "-1"
                        ' A missing score is written as -1, both in the score position and in the
                        ' chart position.
                        If Not oSurveyData.PCS = Double.MinValue Then sPHSSessionValue = Math.Round(oSurveyData.PCS, 0).ToString()
                        If Not oSurveyData.MCS = Double.MinValue Then sMHSSessionValue = Math.Round(oSurveyData.MCS, 0).ToString()
                        If Not oSurveyData.MHEnhancedScore = Double.MinValue Then sMSSessionValue = Math.Round(oSurveyData.MHEnhancedScore, 0).ToString()

                        ' Each entry is score,date,chart value, where the chart value is
                        ' 2*(score-10); for example a PCS of 47.6 gives "48,date,76". Each new
                        ' entry is put in front with a pipe, so the finished string lists the
                        ' items in reverse collection order and ends with item 1. The date uses
                        ' the current culture's short date format.
                        If _PHSHistory <> "" Then
                            Me._PHSHistory = sPHSSessionValue & "," & oSurveyData.SurveyDate.ToShortDateString() & "," & CStr(IIf(oSurveyData.PCS = Double.MinValue, -1, 2 * (Math.Round(oSurveyData.PCS, 0) - 10))) & "|" & _PHSHistory
                        Else
                            Me._PHSHistory = sPHSSessionValue & "," & oSurveyData.SurveyDate.ToShortDateString() & "," & CStr(IIf(oSurveyData.PCS = Double.MinValue, -1, 2 * (Math.Round(oSurveyData.PCS, 0) - 10)))
                        End If

                        ' The mental summary history uses the same layout and the same
                        ' 2*(score-10) chart value.
                        If _MHSHistory <> "" Then
                            Me._MHSHistory = sMHSSessionValue & "," & oSurveyData.SurveyDate.ToShortDateString() & "," & CStr(IIf(oSurveyData.MCS = Double.MinValue, -1, 2 * (Math.Round(oSurveyData.MCS, 0) - 10))) & "|" & _MHSHistory
                        Else
                            Me._MHSHistory = sMHSSessionValue & "," & oSurveyData.SurveyDate.ToShortDateString() & "," & CStr(IIf(oSurveyData.MCS = Double.MinValue, -1, 2 * (Math.Round(oSurveyData.MCS, 0) - 10)))
                        End If

                        ' The MH enhanced chart value is 2*score with no offset; for example a
                        ' score of 22 gives "22,date,44".
                        If _MSHistory <> "" Then
                            Me._MSHistory = sMSSessionValue & "," & oSurveyData.SurveyDate.ToShortDateString() & "," & CStr(IIf(oSurveyData.MHEnhancedScore = Double.MinValue, -1, 2 * (Math.Round(oSurveyData.MHEnhancedScore, 0) - 0))) & "|" & _MSHistory
                        Else
                            Me._MSHistory = sMSSessionValue & "," & oSurveyData.SurveyDate.ToShortDateString() & "," & CStr(IIf(oSurveyData.MHEnhancedScore = Double.MinValue, -1, 2 * (Math.Round(oSurveyData.MHEnhancedScore, 0) - 0)))
                        End If

                    Next

                    ' Item 1 is this record and item 2 the session before it, whose summary
                    ' scores the progress texts compare with.
                    If oMemberSessions.Count > 1 Then
                        ' Progress is reported only when that earlier session has both summaries;
                        ' for example a current PHS of 48 against a previous 42 gives "better" for
                        ' the physical summary.
                        oSurveyData = oMemberSessions.Item(2)
                        If oSurveyData.PCS <> Double.MinValue And oSurveyData.MCS <> Double.MinValue Then
                            _HasMultipleSessions = True
                            _PreviousSurveyDate = oSurveyData.SurveyDate
                            _PreviousPhysicalHealthSummary = CInt(Math.Round(oSurveyData.PCS))
                            _PreviousMentalHealthSummary = CInt(Math.Round(oSurveyData.MCS))
                            _PhysicalHealthSummaryProgressChangeText = getSummaryScaleScoreChangeText(PHSScore, PreviousPhysicalHealthSummary)
                            _MentalHealthSummaryProgressChangeText = getSummaryScaleScoreChangeText(MHSScore, PreviousMentalHealthSummary)
                            ' Recomputed now that HasMultipleSessions is True, replacing the
                            ' first-time sentence set earlier.
                            _SummaryScoresProgressBullet1 = getProgressSummaryScoresBullet(PhysicalHealthSummaryProgressChangeText, MentalHealthSummaryProgressChangeText, 1)
                            _SummaryScoresProgressBullet2 = getProgressSummaryScoresBullet(PhysicalHealthSummaryProgressChangeText, MentalHealthSummaryProgressChangeText, 2)
                        End If
                    End If
                End If

                ' Only reached when no earlier step exited the method; stays False if a step recorded an error.
                _Loaded = Not _LoadErrorEncountered

            Else
                ' On a missing survey record, the record's own error is kept if it has one;
                ' otherwise a not-found message naming the ID is used.
                _LoadErrorEncountered = True
                _LoadErrorMessage = IIf(oSurveyData.LoadErrorEncountered, _
                                            oSurveyData.LoadErrorMessage, _
                                            "ERR: SystemRecordID '" & SystemRecordID & "' NOT FOUND.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the project connection, loads the member by system user ID and copies name, gender and
    ''' user ID into the report. The norm category worked out here stays local, since LoadReport
    ''' derives its own. The member is returned so LoadReport can test Loaded and read its fields.
    ''' </summary>
    Private Function LoadMember(ByVal sSystemUserID As String, ByVal sDataSource As String) As Member
        Dim oMember As New Member
        Dim sGender As String
        Dim oCategoryType As SFNormCategoryTypes

        Try
            ' Any exception is discarded, so the member load below runs whether or not the
            ' connection opened.
            OpenConnection(oCurrentProject.ProjectPath)
        Catch ex As Exception
        End Try

        oMember.LoadBySystemUserID(sSystemUserID, sDataSource)

        With Me
            ._SystemUserID = oMember.SystemUserID.ToString
            ._FullName = (oMember.FirstName & " " & oMember.LastName).Trim
            sGender = modProject.GetGender(oMember.Gender)
            If sGender = "M" Then
                ._Gender = "Male"
                oCategoryType = SFNormCategoryTypes.Male
            ElseIf sGender = "F" Then
                ._Gender = "Female"
                oCategoryType = SFNormCategoryTypes.Female
            Else
                ._Gender = "Unknown"
                oCategoryType = SFNormCategoryTypes.Overall
            End If
            ._UserID = oMember.UserID
        End With
        Return oMember
    End Function
    ''' <summary>
    ''' Builds a DataTable of bullet rows from the XML file named in settings, one row per node
    ''' matched by the XPath setting, with column values taken from the node's attributes. The table
    ''' is returned even on failure, possibly empty or partly filled, and failure is reported only
    ''' through the shared error fields.
    ''' </summary>
    Private Function getSFBulletsDataTables() As DataTable
        Dim dtSFBullets As DataTable
        Dim dColumn As DataColumn
        Dim drNew As DataRow
        Dim oXMLAttribute As Xml.XmlAttribute
        Dim oXMLDocument As Xml.XmlDocument
        Dim oXMLNode As Xml.XmlNode
        Dim oXMLNodes As Xml.XmlNodeList
        Dim sXMLSource As String
        Dim sXPathExp As String
        Dim sErrorMessage As String
        Dim aPrimaryKey() As DataColumn

        sXMLSource = My.Application.Info.DirectoryPath & My.Settings.SFBulletsXMLSource
        sXPathExp = My.Settings.SFBulletsRecordXPath

        ' --- Initialize XML Utilities
        oXMLDocument = New Xml.XmlDocument
        ' With no resolver, references to external resources inside the XML are not fetched.
        oXMLDocument.XmlResolver = Nothing

        ' --- Define a SF Bullets Data Table
        dtSFBullets = New DataTable("SFBullets")

        ' Domain, RangeStart and RangeEnd form the key, so a second row with the same three values
        ' throws on Rows.Add, and the Catch below records that as the load error.
        aPrimaryKey = New DataColumn(2) {}

        ' The invariant locale governs how the table's filter expressions read numbers; LoadReport
        ' formats scores with this same locale.
        dtSFBullets.Locale = System.Globalization.CultureInfo.InvariantCulture

        ' String: Domain
        dColumn = New DataColumn("Domain", Type.GetType("System.String"))
        dColumn.AllowDBNull = False
        dtSFBullets.Columns.Add(dColumn)
        aPrimaryKey(0) = dColumn

        ' Double: NBS RangeStart
        dColumn = New DataColumn("RangeStart", Type.GetType("System.Double"))
        dColumn.AllowDBNull = False
        dtSFBullets.Columns.Add(dColumn)
        aPrimaryKey(1) = dColumn

        ' Double: NBS RangeEnd
        dColumn = New DataColumn("RangeEnd", Type.GetType("System.Double"))
        dColumn.AllowDBNull = False
        dtSFBullets.Columns.Add(dColumn)
        aPrimaryKey(2) = dColumn

        ' Byte: NBS RangeStartInclusive
        dColumn = New DataColumn("RangeStartInclusive", Type.GetType("System.Byte"))
        dColumn.AllowDBNull = False
        dtSFBullets.Columns.Add(dColumn)

        ' Byte: NBS RangeEndInclusive
        dColumn = New DataColumn("RangeEndInclusive", Type.GetType("System.Byte"))
        dColumn.AllowDBNull = False
        dtSFBullets.Columns.Add(dColumn)

        ' String: BulletText
        dColumn = New DataColumn("BulletText", Type.GetType("System.String"))
        dColumn.AllowDBNull = False
        dtSFBullets.Columns.Add(dColumn)

        dtSFBullets.PrimaryKey = aPrimaryKey

        Try
            oXMLDocument.Load(sXMLSource)
            oXMLNodes = oXMLDocument.SelectNodes(sXPathExp)
            If oXMLNodes.Count = 0 Then
                sErrorMessage = "ERR: SFBullets records NOT retrieved." & vbCrLf
                sErrorMessage &= "XML Source: " & sXMLSource & vbCrLf
                sErrorMessage &= "XPath Expression: " & sXPathExp & vbCrLf
                _LoadErrorEncountered = True
                _LoadErrorMessage = sErrorMessage
            Else
                For Each oXMLNode In oXMLNodes
                    drNew = dtSFBullets.NewRow()
                    ' Attributes with other names are ignored. A required attribute that is absent
                    ' leaves its non-null column empty, so Rows.Add throws and the Catch records
                    ' it.
                    For Each oXMLAttribute In oXMLNode.Attributes
                        Select Case oXMLAttribute.Name
                            Case "Domain", "BulletText"
                                drNew(oXMLAttribute.Name) = oXMLAttribute.Value
                            Case "RangeStart", "RangeEnd"
                                ' Ranges are parsed with enUS_NumberFormatInfo whatever the
                                ' machine's culture; CByte below throws for flag values outside 0
                                ' to 255.
                                drNew(oXMLAttribute.Name) = Double.Parse(oXMLAttribute.Value, enUS_NumberFormatInfo)
                            Case "RangeStartInclusive", "RangeEndInclusive"
                                drNew(oXMLAttribute.Name) = CByte(oXMLAttribute.Value)
                        End Select
                    Next
                    dtSFBullets.Rows.Add(drNew)
                Next
            End If
        Catch ex As Exception
            ' Any load, parse or constraint failure becomes the error message, and rows added
            ' before it stay in the returned table.
            _LoadErrorEncountered = True
            _LoadErrorMessage = ex.Message
        End Try

        Return dtSFBullets

    End Function
    ''' <summary>
    ''' Loads the norms file the same way as getSFBulletsDataTables loads the bullets; it is read
    ''' again on every call, so LoadReport's two comparisons read the file twice.
    ''' </summary>
    Private Function getSFNormsDataTable() As DataTable
        Dim dtSFNorms As DataTable
        Dim dColumn As DataColumn
        Dim drNew As DataRow
        Dim oXMLAttribute As Xml.XmlAttribute
        Dim oXMLDocument As Xml.XmlDocument
        Dim oXMLNode As Xml.XmlNode
        Dim oXMLNodes As Xml.XmlNodeList
        Dim sXMLSource As String
        Dim sXPathExp As String
        Dim sErrorMessage As String
        Dim aPrimaryKey() As DataColumn

        sXMLSource = My.Application.Info.DirectoryPath & My.Settings.SFNormsXMLSource
        sXPathExp = My.Settings.SFNormsRecordXPath

        ' --- Initialize XML Utilities
        oXMLDocument = New Xml.XmlDocument
        oXMLDocument.XmlResolver = Nothing

        ' --- Define a SFNorms Data Table
        dtSFNorms = New DataTable("SFNorms")

        ' The key spans survey, recall period, scale, category, age start, age end and norm set,
        ' so two rows may not match on all seven.
        aPrimaryKey = New DataColumn(7) {}

        ' Integer: SFNorms SurveyID
        dColumn = New DataColumn("SurveyID", Type.GetType("System.Int32"))
        dColumn.AllowDBNull = False
        dtSFNorms.Columns.Add(dColumn)
        aPrimaryKey(0) = dColumn

        ' String: NBS Survey Name
        dColumn = New DataColumn("SurveyName", Type.GetType("System.String"))
        dColumn.AllowDBNull = False
        dtSFNorms.Columns.Add(dColumn)

        ' Integer: NBS Recall Period Type ID
        dColumn = New DataColumn("RecallPeriodID", Type.GetType("System.Int32"))
        dColumn.AllowDBNull = False
        dtSFNorms.Columns.Add(dColumn)
        aPrimaryKey(1) = dColumn

        ' String: Scale
        dColumn = New DataColumn("Scale", Type.GetType("System.String"))
        dColumn.AllowDBNull = False
        dtSFNorms.Columns.Add(dColumn)
        aPrimaryKey(2) = dColumn

        ' String: Category (old age group code name)
        dColumn = New DataColumn("Category", Type.GetType("System.String"))
        dColumn.AllowDBNull = False
        dtSFNorms.Columns.Add(dColumn)
        aPrimaryKey(3) = dColumn

        ' Integer: SFNorms AgeStart
        dColumn = New DataColumn("AgeStart", Type.GetType("System.Int32"))
        dColumn.AllowDBNull = False
        dtSFNorms.Columns.Add(dColumn)
        aPrimaryKey(4) = dColumn

        ' Integer: SFNorms AgeEnd
        dColumn = New DataColumn("AgeEnd", Type.GetType("System.Int32"))
        dColumn.AllowDBNull = False
        dtSFNorms.Columns.Add(dColumn)
        aPrimaryKey(5) = dColumn

        ' String: Norm Set Name
        dColumn = New DataColumn("NormSet", Type.GetType("System.String"))
        dColumn.AllowDBNull = False
        dtSFNorms.Columns.Add(dColumn)
        aPrimaryKey(6) = dColumn

        ' Double: The Norm Score
        dColumn = New DataColumn("Norm", Type.GetType("System.Double"))
        dColumn.AllowDBNull = False
        dtSFNorms.Columns.Add(dColumn)

        dtSFNorms.PrimaryKey = aPrimaryKey

        Try
            oXMLDocument.Load(sXMLSource)
            oXMLNodes = oXMLDocument.SelectNodes(sXPathExp)
            If oXMLNodes.Count = 0 Then
                sErrorMessage = "ERR: SFNorms records NOT retrieved." & vbCrLf
                sErrorMessage &= "XML Source: " & sXMLSource & vbCrLf
                sErrorMessage &= "XPath Expression: " & sXPathExp & vbCrLf
                _LoadErrorEncountered = True
                _LoadErrorMessage = sErrorMessage
            Else
                For Each oXMLNode In oXMLNodes
                    drNew = dtSFNorms.NewRow()
                    For Each oXMLAttribute In oXMLNode.Attributes
                        Select Case oXMLAttribute.Name
                            ' The integer attributes use CInt, which follows the current culture,
                            ' while Norm uses the fixed number format.
                            Case "SurveyID", "AgeStart", "AgeEnd", "RecallPeriodID"
                                drNew(oXMLAttribute.Name) = CInt(oXMLAttribute.Value)
                            Case "SurveyName", "NormSet", "Scale", "Category"
                                drNew(oXMLAttribute.Name) = oXMLAttribute.Value
                            Case "Norm"
                                drNew(oXMLAttribute.Name) = Double.Parse(oXMLAttribute.Value, enUS_NumberFormatInfo)
                        End Select
                    Next
                    dtSFNorms.Rows.Add(drNew)
                Next
            End If
        Catch ex As Exception
            _LoadErrorEncountered = True
            _LoadErrorMessage = ex.Message
        End Try

        Return dtSFNorms

    End Function
    ''' <summary>
    ''' Finds the norm row for one summary scale and returns a sentence comparing the score with it.
    ''' The survey name and norm set in the filter come from oCurrentSurvey and oCurrentProject, not
    ''' from the arguments, so SurveyType is used only for the no-match rule and its message.
    ''' </summary>
    Private Function getSFNormsScaleComparison(ByVal ScaleScore As Double, _
                                               ByVal ScaleType As SFNormScaleTypes, _
                                               ByVal SurveyType As SFNormSurveyTypes, _
                                               ByVal RecallPeriodType As RecallPeriodTypes, _
                                               ByVal Age As Integer, _
                                               ByVal CategoryType As SFNormCategoryTypes) As String

        Dim dSFNorm As Double
        Dim oRow As DataRow
        Dim aRows() As DataRow
        Dim dtSFNorms As DataTable

        Dim sNormComparisonConclusion As String = String.Empty
        Dim sPointDynamicsSnippetSurveyPeriodFilterExp As String = String.Empty
        Dim sSubject As String

        Dim sAdverb As String
        Dim dDiff As Double

        ' Provider reports name "this individual's" health; all other report types say "your".
        If (_ReportType = "provider") Then
            sAdverb = "this individual's"
        Else
            sAdverb = "your"
        End If

        ' If the norms table failed to load, the error stays set and an empty sentence is
        ' returned.
        dtSFNorms = getSFNormsDataTable()
        If Not LoadErrorEncountered Then
            Select Case ScaleType
                Case SFNormScaleTypes.MCS
                    sNormComparisonConclusion = sAdverb & " emotional health appears to be "

                Case Else
                    sNormComparisonConclusion = sAdverb & " physical health appears to be "

            End Select

            ' Scale and Category are matched by enum name, such as PCS, MCS, Male, Female or
            ' Overall; RecallPeriodType is joined as its number and compared with the integer
            ' column.
            sPointDynamicsSnippetSurveyPeriodFilterExp = "Scale = '" & ScaleType.ToString & "'"
            sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND SurveyName = '" & oCurrentSurvey.ScoringModule & "' "
            sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND RecallPeriodID = " & RecallPeriodType
            sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND NormSet = '" & oCurrentProject.NormSet & "' "
            sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND Category = '" & CategoryType.ToString & "'"

            ' Three age tests accept a range that includes its start, one that includes its end,
            ' or a single-age row. For example, age 45 matches both a 35 to 45 row and a 45 to 55
            ' row, and aRows(0) takes whichever Select returns first. An age of -1 matches only
            ' rows whose range covers -1.
            sPointDynamicsSnippetSurveyPeriodFilterExp &= " AND ((AgeStart <= " & Age.ToString & " AND AgeEnd > " & Age.ToString & ")"
            sPointDynamicsSnippetSurveyPeriodFilterExp &= " OR (AgeStart = " & Age.ToString & " AND AgeEnd = " & Age.ToString & ")"
            sPointDynamicsSnippetSurveyPeriodFilterExp &= " OR (AgeStart < " & Age.ToString & " AND AgeEnd >= " & Age.ToString & "))"

            aRows = dtSFNorms.Select(sPointDynamicsSnippetSurveyPeriodFilterExp)
            If Not aRows.Length = 0 Then
                oRow = aRows(0)
                dSFNorm = CDbl(oRow("Norm"))

                ' The difference is rounded first, so the bands work on whole numbers: -10 or less
                ' much worse, -9 to -6 worse, -5 to 5 about the same, 6 to 9 better, 10 or more
                ' much better. For example, a score of 42.3 against a norm of 50.1 gives -7.8,
                ' rounded to -8, so "worse".
                dDiff = Math.Round(ScaleScore - dSFNorm)

                If dDiff <= -10 Then
                    sNormComparisonConclusion &= "much worse"
                ElseIf dDiff > -10 And dDiff < -5 Then
                    sNormComparisonConclusion &= "worse"
                ElseIf dDiff >= -5 And dDiff <= 5 Then
                    sNormComparisonConclusion &= "about the same"
                ElseIf dDiff > 5 And dDiff < 10 Then
                    sNormComparisonConclusion &= "better"
                Else
                    sNormComparisonConclusion &= "much better"
                End If


            Else

                ' A missing norm is accepted silently only for SF8 with a male or female category,
                ' acute or 24-hour recall and a known age; any other miss records an error, so
                ' Loaded ends False.
                If SurveyType = SFNormSurveyTypes.SF8 And CategoryType <> SFNormCategoryTypes.Overall And _
                   (RecallPeriodType = RecallPeriodTypes.Acute Or RecallPeriodType = RecallPeriodTypes.TwentyFourHour) And Age <> -1 Then
                    sNormComparisonConclusion = String.Empty
                Else
                    sNormComparisonConclusion = String.Empty
                    sSubject = "ERR: SF norm record NOT retrieved." & vbCrLf
                    sSubject &= "Survey: " & SurveyType.ToString() & vbCrLf
                    sSubject &= "Scale: " & ScaleType.ToString() & vbCrLf
                    sSubject &= "Age: " & Age.ToString() & vbCrLf
                    sSubject &= "Category: " & CategoryType.ToString() & vbCrLf
                    _LoadErrorEncountered = True
                    _LoadErrorMessage = sSubject
                End If
            End If
        End If

        Return sNormComparisonConclusion

    End Function
    ''' <summary>
    ''' Returns one advice sentence by ID. Bullet 1: MCS of 42 or less asks for an appointment
    ''' today, above 42 up to 45 for the next visit, above 45 with PCS of 40 or less for the next
    ''' visit about health problems, otherwise empty. Bullet 2: one month if MCS is 45 or less or
    ''' PCS is 40 or less, else three months. Bullet 3 is fixed text, and any other ID records an
    ''' error.
    ''' </summary>
    Private Function getWhatYouShouldDoSummaryScoresBullet(ByVal PCSScaleScore As Double, ByVal MCSScaleScore As Double, ByVal BulletID As Byte) As String

        Dim sErrorMessage As String
        Dim sBullet As String = String.Empty

        Select Case BulletID
            Case 1
                If MCSScaleScore <= 42 Then
                    sBullet = "Schedule today, an appointment with your doctor to discuss the impact that your personal and emotional problems are having on your life."
                ElseIf MCSScaleScore > 42 And MCSScaleScore <= 45 Then
                    sBullet = "On your next visit to the doctor be sure to discuss the impact that your personal and emotional problems are having on your life."
                ElseIf MCSScaleScore > 45 And PCSScaleScore <= 40 Then
                    sBullet = "On your next visit to the doctor be sure to discuss the impact health problems are having on your life."
                Else
                    sBullet = String.Empty
                End If

            Case 2
                If MCSScaleScore <= 45 Or PCSScaleScore <= 40 Then
                    sBullet = "In one month, take this survey again to continue monitoring your progress."
                ElseIf PCSScaleScore > 40 And MCSScaleScore > 45 Then
                    sBullet = "In three months, take this survey again to continue monitoring your progress."
                Else
                    sBullet = String.Empty
                End If

            Case 3
                sBullet = "By showing this report to your doctor or other health care provider, you can work together to make sure that your physical and mental health are as good as they can be."

            Case Else
                sBullet = String.Empty
                sErrorMessage = "ERR: Unrecognized 'What You Should Do' bullet ID '" & BulletID.ToString & "'." & vbCrLf
                _LoadErrorEncountered = True
                _LoadErrorMessage = sErrorMessage
        End Select

        Return sBullet
    End Function
    ''' <summary>
    ''' Bands the difference between two rounded summaries: 5 or more is better, -4 to 4 is same, -5
    ''' or less is worse. For example 48 against 42 gives "better" and 40 against 44 gives "same".
    ''' getProgressSummaryScoresBullet treats any text other than "same" as a significant change.
    ''' </summary>
    Private Function getSummaryScaleScoreChangeText(ByVal CurrentScaleScore As Integer, ByVal PreviousScaleScore As Integer) As String

        Dim sChangeText As String = String.Empty
        Dim dChange As Double

        dChange = CDbl(Math.Round(CurrentScaleScore - PreviousScaleScore))
        If dChange >= 5 Then
            sChangeText = "better"
        ElseIf dChange < 5 And dChange > -5 Then
            sChangeText = "same"
        Else 'dChange <= -5 
            sChangeText = "worse"
        End If

        Return sChangeText

    End Function
    ''' <summary>
    ''' Bands a summary score as below 40, 40 to 44, 45 to 55, 56 to 60 or above 60. Each phrase
    ''' ends with a comma or "even", which getSummaryScoreChartSummary follows with "taking into
    ''' account the margin of error."
    ''' </summary>
    Private Function getSummaryScaleScoreChartDescriptionText(ByVal ScaleScore As Integer) As String

        Dim sScaleScoreChartDescription As String = String.Empty

        If ScaleScore < 40 Then
            sScaleScoreChartDescription = "very much below average, even"
        ElseIf ScaleScore >= 40 And ScaleScore < 45 Then
            sScaleScoreChartDescription = "below average,"
        ElseIf ScaleScore >= 45 And ScaleScore <= 55 Then
            sScaleScoreChartDescription = "about average,"
        ElseIf ScaleScore > 55 And ScaleScore <= 60 Then
            sScaleScoreChartDescription = "above average,"
        Else    ' > 60
            sScaleScoreChartDescription = "very much above average, even"
        End If

        Return sScaleScoreChartDescription

    End Function
    ''' <summary>
    ''' Without an earlier session, any ID returns the first-time sentence and the ID is not
    ''' checked. Otherwise ID 1 names the summaries that changed: physical "better" with mental
    ''' "same" gives "Your physical health summary score changed significantly...". ID 1 returns
    ''' empty when neither summary changed, and ID 2 is a fixed margin-of-error note.
    ''' </summary>
    Private Function getProgressSummaryScoresBullet(ByVal PCSScaleScoreChangeText As String, ByVal MCSScaleScoreChangeText As String, ByVal BulletID As Byte) As String

        Dim sBullet As String = String.Empty
        Dim sErrorMessage As String
        Dim bHasSignificantChanges As Boolean = False

        If Not Me.HasMultipleSessions Then
            If (_ReportType = "provider") Then
                sBullet = "This is the first time the individual has completed the survey.  We will report changes in scores the next time the individual completes this survey. "
            Else
                sBullet = "This is the first time you have completed the survey.  We will report changes in scores the next time you complete this survey."
            End If
        Else
            If (_ReportType = "provider") Then
                sBullet = "This individual's"
            Else
                sBullet = "Your"
            End If

            Select Case BulletID
                Case 1
                    'Phys & Ment Scores have changed significantly
                    If Not PCSScaleScoreChangeText = "same" And Not MCSScaleScoreChangeText = "same" Then
                        sBullet &= " physical and mental health summary scores"
                        bHasSignificantChanges = True
                    ElseIf Not PCSScaleScoreChangeText = "same" Then
                        'Phys Scores have changed significantly
                        sBullet &= " physical health summary score"
                        bHasSignificantChanges = True
                    ElseIf Not MCSScaleScoreChangeText = "same" Then
                        'Ment Scores have changed significantly
                        sBullet &= " mental health summary score"
                        bHasSignificantChanges = True
                    End If

                    If bHasSignificantChanges Then
                        ' The trailing advice to mention the change to a doctor is in second
                        ' person even for provider reports.
                        sBullet &= " changed significantly compared to the last time the survey was taken.  Be sure to mention this to your doctor."
                    Else
                        sBullet = String.Empty
                    End If

                Case 2
                    sBullet = "The margin of error can cause small changes in scores.  This survey focuses on changes of 5 points or more.  " & _
                                  "However, you should always report to your doctor changes that are important to you."

                Case Else
                    sBullet = String.Empty
                    ' Only IDs 1 and 2 are defined; any other ID records an error that leaves
                    ' Loaded False.
                    sErrorMessage = "ERR: Unrecognized 'Your Progress' bullet ID '" & BulletID.ToString & "'." & vbCrLf
                    _LoadErrorEncountered = True
                    _LoadErrorMessage = sErrorMessage
            End Select
        End If

        Return sBullet

    End Function
    ''' <summary>
    ''' A PCS of 42 builds "Your physical health score is below average, taking into account the
    ''' margin of error.", and 38 gives "...very much below average, even taking into account...".
    ''' Any ScaleType other than PCS reads as mental health.
    ''' </summary>
    Private Function getSummaryScoreChartSummary(ByVal ScaleScore As Integer, ByVal ScaleType As SFNormScaleTypes) As String

        Dim sMessage As String = String.Empty

        If (_ReportType = "provider") Then
            sMessage = "This individual's"
        Else
            sMessage = "Your"
        End If


        If ScaleType = SFNormScaleTypes.PCS Then
            sMessage &= " physical health"
        Else
            sMessage &= " mental health"
        End If

        sMessage &= " score is"
        sMessage &= " " & getSummaryScaleScoreChartDescriptionText(ScaleScore)
        sMessage &= " taking into account the margin of error."

        Return sMessage

    End Function

    ''' <summary>
    ''' The numbers are compared with the project's RecallPeriodID and with the norm rows'
    ''' RecallPeriodID column.
    ''' </summary>
    Private Enum RecallPeriodTypes As Integer
        Standard = 0
        Acute = 1
        TwentyFourHour = 2
    End Enum

    ''' <summary>
    ''' The names are written into the norm filter as Category text, so they have to match the
    ''' Category values in the norms XML.
    ''' </summary>
    Private Enum SFNormCategoryTypes As Integer
        Male = 1
        Female = 2
        Overall = 3
    End Enum

    ''' <summary>
    ''' The names become the Scale text in the norm filter; any value other than PCS reads as mental
    ''' health in the sentences.
    ''' </summary>
    Private Enum SFNormScaleTypes As Integer
        PCS = 1
        MCS = 2
    End Enum

    ''' <summary>
    ''' The project's SurveyID is cast to this type; SF8 enables the silent no-match case in
    ''' getSFNormsScaleComparison.
    ''' </summary>
    Private Enum SFNormSurveyTypes As Integer
        SF36V1 = 1
        SF36V2 = 2
        SF12V1 = 3
        SF12V2 = 4
        SF8 = 5
    End Enum

End Class
