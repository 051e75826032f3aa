' Summarizes the rows in oAggReport.RawData into per-scale report accumulators for an aggregate
' report, plus a depression screen and, when the project has the medical expenditure flag set,
' expenditure summaries by gender and age group. MakeReport works in three phases. It first sets
' up every accumulator, then builds age groups from an XML lookup, then passes each raw record
' once through all accumulators before deriving percentile ranks. GetBenchmarkBetterWorse works on
' its own: it counts the same raw data against a condition benchmark mean and returns a percentage
' of the sample size. Both routines read shared module state (oCurrentProject, oCurrentSurvey,
' oAggReport, colItemBenchmarks) rather than parameters. Option Compare Text makes every string
' comparison in this file case-insensitive, including the Select Case on scale codes, gender
' letters and the "SF12V2" check.
Option Compare Text

Imports System.Xml
Imports SFScoringSoftwareV5.modMain
Imports SFScoringSoftwareV5.modProject

Public Class AggReportTotal

    ''' <summary>
    ''' Ten distribution accumulators, one per scale code. PCS and MCS receive the raw PCS/MCS
    ''' values, while the other eight receive the matching *_NBS field of each record.
    ''' </summary>
    Private _PCSReportScale As New AggReportScale
    Private _MCSReportScale As New AggReportScale
    Private _PFReportScale As New AggReportScale
    Private _RPReportScale As New AggReportScale
    Private _BPReportScale As New AggReportScale
    Private _GHReportScale As New AggReportScale
    Private _VTReportScale As New AggReportScale
    Private _SFReportScale As New AggReportScale
    Private _REReportScale As New AggReportScale
    Private _MHReportScale As New AggReportScale

    ''' <summary>
    ''' A parallel set of better/same/worse accumulators. MakeReport feeds each one exactly the same
    ''' value as its AggReportScale counterpart above, so both sets always cover the same records.
    ''' </summary>
    Private _PCSReportBetterSameWorse As New AggReportBetterSameWorse
    Private _MCSReportBetterSameWorse As New AggReportBetterSameWorse
    Private _PFReportBetterSameWorse As New AggReportBetterSameWorse
    Private _RPReportBetterSameWorse As New AggReportBetterSameWorse
    Private _BPReportBetterSameWorse As New AggReportBetterSameWorse
    Private _GHReportBetterSameWorse As New AggReportBetterSameWorse
    Private _VTReportBetterSameWorse As New AggReportBetterSameWorse
    Private _SFReportBetterSameWorse As New AggReportBetterSameWorse
    Private _REReportBetterSameWorse As New AggReportBetterSameWorse
    Private _MHReportBetterSameWorse As New AggReportBetterSameWorse

    ''' <summary>
    ''' Receives a pair of values per record (MCS and MH_NBS) and is set up with the
    ''' "GeneralPopulation" norms rather than "Overall".
    ''' </summary>
    Private _DepressionScreen As New AggReportDepressionScreen

    ''' <summary>
    ''' Set to True only inside MakeReport when the project flag is on. Otherwise it keeps its False
    ''' default, and every medical expenditure field below stays at its initial value.
    ''' </summary>
    Private _HasMedExpend As Boolean = False
    Private _MedExpendReportSample As New AggReportScale
    ''' <summary>
    ''' The percentile fields start at -1. MakeReport overwrites them only when the project has the
    ''' medical expenditure flag, so a remaining -1 means no percentile was computed.
    ''' </summary>
    Private _MedExpendReportSamplePercentile As Integer = -1
    Private _MedExpendReportSampleFemale As New AggReportScale
    Private _MedExpendReportSamplePercentileFemale As Integer = -1
    Private _MedExpendReportSampleMale As New AggReportScale
    Private _MedExpendReportSamplePercentileMale As Integer = -1
    ''' <summary>
    ''' Also -1 until MakeReport sets it to 137 or 130, depending on the survey's scoring module.
    ''' </summary>
    Private _MedExpendReportSampleGeneral As Integer = -1

    ''' <summary>
    ''' Separate male and female collections built from the same XML age ranges. Each receives its
    ''' own AggReportAgeGroup objects, so scores added for one gender never appear in the other.
    ''' </summary>
    Private _MedExpendMaleAgeGroups As New AggReportAgeGroups
    Private _MedExpendFemaleAgeGroups As New AggReportAgeGroups

    ''' <summary>
    ''' Each getter returns the live accumulator object, not a snapshot, so callers see the results
    ''' MakeReport added. A setter swaps the object that MakeReport will load and fill, and it only
    ''' takes effect in the report if it is called before MakeReport.
    ''' </summary>
    Public Property PCSReportScale() As AggReportScale
        Get
            Return _PCSReportScale
        End Get
        Set(ByVal value As AggReportScale)
            _PCSReportScale = value
        End Set
    End Property
    Public Property MCSReportScale() As AggReportScale
        Get
            Return _MCSReportScale
        End Get
        Set(ByVal value As AggReportScale)
            _MCSReportScale = value
        End Set
    End Property
    Public Property PFReportScale() As AggReportScale
        Get
            Return _PFReportScale
        End Get
        Set(ByVal value As AggReportScale)
            _PFReportScale = value
        End Set
    End Property
    Public Property RPReportScale() As AggReportScale
        Get
            Return _RPReportScale
        End Get
        Set(ByVal value As AggReportScale)
            _RPReportScale = value
        End Set
    End Property
    Public Property BPReportScale() As AggReportScale
        Get
            Return _BPReportScale
        End Get
        Set(ByVal value As AggReportScale)
            _BPReportScale = value
        End Set
    End Property
    Public Property GHReportScale() As AggReportScale
        Get
            Return _GHReportScale
        End Get
        Set(ByVal value As AggReportScale)
            _GHReportScale = value
        End Set
    End Property
    Public Property VTReportScale() As AggReportScale
        Get
            Return _VTReportScale
        End Get
        Set(ByVal value As AggReportScale)
            _VTReportScale = value
        End Set
    End Property
    Public Property SFReportScale() As AggReportScale
        Get
            Return _SFReportScale
        End Get
        Set(ByVal value As AggReportScale)
            _SFReportScale = value
        End Set
    End Property
    Public Property REReportScale() As AggReportScale
        Get
            Return _REReportScale
        End Get
        Set(ByVal value As AggReportScale)
            _REReportScale = value
        End Set
    End Property
    Public Property MHReportScale() As AggReportScale
        Get
            Return _MHReportScale
        End Get
        Set(ByVal value As AggReportScale)
            _MHReportScale = value
        End Set
    End Property
    Public Property PCSReportBetterSameWorse() As AggReportBetterSameWorse
        Get
            Return _PCSReportBetterSameWorse
        End Get
        Set(ByVal value As AggReportBetterSameWorse)
            _PCSReportBetterSameWorse = value
        End Set
    End Property
    Public Property MCSReportBetterSameWorse() As AggReportBetterSameWorse
        Get
            Return _MCSReportBetterSameWorse
        End Get
        Set(ByVal value As AggReportBetterSameWorse)
            _MCSReportBetterSameWorse = value
        End Set
    End Property
    Public Property PFReportBetterSameWorse() As AggReportBetterSameWorse
        Get
            Return _PFReportBetterSameWorse
        End Get
        Set(ByVal value As AggReportBetterSameWorse)
            _PFReportBetterSameWorse = value
        End Set
    End Property
    Public Property RPReportBetterSameWorse() As AggReportBetterSameWorse
        Get
            Return _RPReportBetterSameWorse
        End Get
        Set(ByVal value As AggReportBetterSameWorse)
            _RPReportBetterSameWorse = value
        End Set
    End Property
    Public Property BPReportBetterSameWorse() As AggReportBetterSameWorse
        Get
            Return _BPReportBetterSameWorse
        End Get
        Set(ByVal value As AggReportBetterSameWorse)
            _BPReportBetterSameWorse = value
        End Set
    End Property
    Public Property GHReportBetterSameWorse() As AggReportBetterSameWorse
        Get
            Return _GHReportBetterSameWorse
        End Get
        Set(ByVal value As AggReportBetterSameWorse)
            _GHReportBetterSameWorse = value
        End Set
    End Property
    Public Property VTReportBetterSameWorse() As AggReportBetterSameWorse
        Get
            Return _VTReportBetterSameWorse
        End Get
        Set(ByVal value As AggReportBetterSameWorse)
            _VTReportBetterSameWorse = value
        End Set
    End Property
    Public Property SFReportBetterSameWorse() As AggReportBetterSameWorse
        Get
            Return _SFReportBetterSameWorse
        End Get
        Set(ByVal value As AggReportBetterSameWorse)
            _SFReportBetterSameWorse = value
        End Set
    End Property
    Public Property REReportBetterSameWorse() As AggReportBetterSameWorse
        Get
            Return _REReportBetterSameWorse
        End Get
        Set(ByVal value As AggReportBetterSameWorse)
            _REReportBetterSameWorse = value
        End Set
    End Property
    Public Property MHReportBetterSameWorse() As AggReportBetterSameWorse
        Get
            Return _MHReportBetterSameWorse
        End Get
        Set(ByVal value As AggReportBetterSameWorse)
            _MHReportBetterSameWorse = value
        End Set
    End Property

    Public Property DepressionScreen() As AggReportDepressionScreen
        Get
            Return _DepressionScreen
        End Get
        Set(ByVal value As AggReportDepressionScreen)
            _DepressionScreen = value
        End Set
    End Property
    Public Property HasMedExpend() As Boolean
        Get
            Return _HasMedExpend
        End Get
        Set(ByVal value As Boolean)
            _HasMedExpend = value
        End Set
    End Property
    Public Property MedExpendReportSample() As AggReportScale
        Get
            Return _MedExpendReportSample
        End Get
        Set(ByVal value As AggReportScale)
            _MedExpendReportSample = value
        End Set
    End Property
    Public Property MedExpendReportSamplePercentile() As Integer
        Get
            Return _MedExpendReportSamplePercentile
        End Get
        Set(ByVal value As Integer)
            _MedExpendReportSamplePercentile = value
        End Set
    End Property
    Public Property MedExpendReportSampleFemale() As AggReportScale
        Get
            Return _MedExpendReportSampleFemale
        End Get
        Set(ByVal value As AggReportScale)
            _MedExpendReportSampleFemale = value
        End Set
    End Property
    Public Property MedExpendReportSamplePercentileFemale() As Integer
        Get
            Return _MedExpendReportSamplePercentileFemale
        End Get
        Set(ByVal value As Integer)
            _MedExpendReportSamplePercentileFemale = value
        End Set
    End Property
    Public Property MedExpendReportSampleMale() As AggReportScale
        Get
            Return _MedExpendReportSampleMale
        End Get
        Set(ByVal value As AggReportScale)
            _MedExpendReportSampleMale = value
        End Set
    End Property
    Public Property MedExpendReportSamplePercentileMale() As Integer
        Get
            Return _MedExpendReportSamplePercentileMale
        End Get
        Set(ByVal value As Integer)
            _MedExpendReportSamplePercentileMale = value
        End Set
    End Property
    Public Property MedExpendReportSampleGeneral() As Integer
        Get
            Return _MedExpendReportSampleGeneral
        End Get
        Set(ByVal value As Integer)
            _MedExpendReportSampleGeneral = value
        End Set
    End Property
    Public Property MedExpendMaleAgeGroups() As AggReportAgeGroups
        Get
            Return _MedExpendMaleAgeGroups
        End Get
        Set(ByVal value As AggReportAgeGroups)
            _MedExpendMaleAgeGroups = value
        End Set
    End Property
    Public Property MedExpendFemaleAgeGroups() As AggReportAgeGroups
        Get
            Return _MedExpendFemaleAgeGroups
        End Get
        Set(ByVal value As AggReportAgeGroups)
            _MedExpendFemaleAgeGroups = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the whole report in a fixed order: set up accumulators, optionally build age groups,
    ''' stream the raw data in, then derive percentiles. The age groups must exist before the loop,
    ''' because the loop looks records up by age. Age groups are appended to the existing
    ''' collections and never cleared here.
    ''' </summary>
    Public Sub MakeReport()

        ' Working variables reused on each pass of the age range loop below.
        Dim ageDescription As String
        Dim ageStart As String
        Dim ageEnd As String

        Dim ageRangeNode As XmlNode
        Dim ageRangeSetNode As XmlNode


        ' Every accumulator is loaded with its scale code and the "Overall" group before the raw
        ' data loop starts, so each one is set up before it receives its first score.
        _PCSReportScale.LoadScale("PCS", "Overall")
        _MCSReportScale.LoadScale("MCS", "Overall")
        _PFReportScale.LoadScale("PF", "Overall")
        _RPReportScale.LoadScale("RP", "Overall")
        _BPReportScale.LoadScale("BP", "Overall")
        _GHReportScale.LoadScale("GH", "Overall")
        _VTReportScale.LoadScale("VT", "Overall")
        _SFReportScale.LoadScale("SF", "Overall")
        _REReportScale.LoadScale("RE", "Overall")
        _MHReportScale.LoadScale("MH", "Overall")

        _PCSReportBetterSameWorse.LoadScale("PCS", "Overall")
        _MCSReportBetterSameWorse.LoadScale("MCS", "Overall")
        _PFReportBetterSameWorse.LoadScale("PF", "Overall")
        _RPReportBetterSameWorse.LoadScale("RP", "Overall")
        _BPReportBetterSameWorse.LoadScale("BP", "Overall")
        _GHReportBetterSameWorse.LoadScale("GH", "Overall")
        _VTReportBetterSameWorse.LoadScale("VT", "Overall")
        _SFReportBetterSameWorse.LoadScale("SF", "Overall")
        _REReportBetterSameWorse.LoadScale("RE", "Overall")
        _MHReportBetterSameWorse.LoadScale("MH", "Overall")

        ' The depression screen uses a different norm set name from the scales, and it is loaded
        ' at the same stage, ahead of any AddScore.
        _DepressionScreen.LoadNorms("GeneralPopulation")

        'Depends on the Project

        If oCurrentProject.MedicalExpenditureFlag = True Then

            ' Inside this branch the flag is already True, so this line always stores True.
            _HasMedExpend = oCurrentProject.MedicalExpenditureFlag

            Dim oAgeXmlDoc As New XmlDocument
            ' The path is a plain concatenation with no separator inserted, so the AgeRangeLookup
            ' setting must supply any leading path separator itself.
            Dim ageRangeXmlFile As String = My.Application.Info.DirectoryPath & My.Settings.AgeRangeLookup
            Dim AgeRuleLabel As String = String.Empty
            ' No error handling wraps this load. A missing or malformed file raises an exception
            ' out of MakeReport before any raw data is processed.
            oAgeXmlDoc.Load(ageRangeXmlFile)
            ' Finds the lookup map for the current survey's scoring module. XPath string
            ' comparison is case-sensitive, unlike the VB comparisons in this file, so the module
            ' name must match the XML attribute exactly.
            ageRangeNode = oAgeXmlDoc.SelectSingleNode("AgeRangeLookup/AgeRangeLookupMaps/AgeRangeLookupMap[@ScoringModule='" & oCurrentSurvey.ScoringModule & "']")
            ' When no map exists for the module, no age groups are created. Both age group
            ' collections then stay as they were, and every record still reaches the loop below.
            If ageRangeNode Is Nothing = False Then
                ' AgeRangeSetID is the key that links the map entry to the AgeRangeSet holding the
                ' actual ranges.
                Dim ageRangeSetID = ageRangeNode.Attributes.GetNamedItem("AgeRangeSetID").Value

                ' Each child node of the selected set is treated as one age range. Every child
                ' must carry AgeRangeLabel, StartAge and EndAge attributes, because the code reads
                ' .Value from each attribute without checking for Nothing.
                ageRangeSetNode = oAgeXmlDoc.SelectSingleNode("AgeRangeLookup/AgeRangeSet[@AgeRangeSetID ='" & ageRangeSetID & "']")
                'Interate through each AgeRange
                For Each xItem As XmlNode In ageRangeSetNode

                    'For each AgeRange
                    Dim ageRange As New AggReportAgeGroup
                    ' A second object with identical settings, so that the female collection owns
                    ' its own instance and accumulates its own scores.
                    Dim ageRangeFemale As New AggReportAgeGroup

                    ageDescription = xItem.Attributes.GetNamedItem("AgeRangeLabel").Value
                    ageStart = xItem.Attributes.GetNamedItem("StartAge").Value
                    ageEnd = xItem.Attributes.GetNamedItem("EndAge").Value
                    ' The comparison is textual. For example, StartAge "65" and EndAge "65" give
                    ' "65", while "18" and "24" give "18 to 24".
                    If ageStart = ageEnd Then
                        AgeRuleLabel = ageStart
                    Else
                        AgeRuleLabel = ageStart & " to " & ageEnd
                    End If
                    ageRange.ScaleName = "MedicalExpenditure"
                    ' CInt converts the attribute text. Any range bound that is not numeric raises
                    ' an exception here.
                    ageRange.AgeStart = CInt(ageStart)
                    ageRange.AgeEnd = CInt(ageEnd)
                    ageRange.AgeDescription = ageDescription
                    ' Each age group carries the project's recall period along with its bounds.
                    ageRange.RecallPeriodID = oCurrentProject.RecallPeriodID

                    ' Goes through the property rather than the field, which refers to the same
                    ' collection object.
                    MedExpendMaleAgeGroups.Add(ageRange)

                    ageRangeFemale.ScaleName = "MedicalExpenditure"
                    ageRangeFemale.AgeStart = CInt(ageStart)
                    ageRangeFemale.AgeEnd = CInt(ageEnd)
                    ageRangeFemale.AgeDescription = ageDescription
                    ageRangeFemale.RecallPeriodID = oCurrentProject.RecallPeriodID

                    MedExpendFemaleAgeGroups.Add(ageRangeFemale)

                Next

            End If

        End If

        ' The single pass over the raw data. Each record contributes once to every scale
        ' accumulator, to the depression screen and, when the flag is on, to the expenditure
        ' summaries.
        For Each rawData As AggReportRawData In oAggReport.RawData

            ' The composite scores use the raw PCS/MCS fields, and the eight subscales use the
            ' *_NBS fields. The same mapping is repeated for the better/same/worse set and in
            ' GetBenchmarkBetterWorse.
            _PCSReportScale.AddScore(rawData.PCS)
            _MCSReportScale.AddScore(rawData.MCS)
            _PFReportScale.AddScore(rawData.PF_NBS)
            _RPReportScale.AddScore(rawData.RP_NBS)
            _BPReportScale.AddScore(rawData.BP_NBS)
            _GHReportScale.AddScore(rawData.GH_NBS)
            _VTReportScale.AddScore(rawData.VT_NBS)
            _SFReportScale.AddScore(rawData.SF_NBS)
            _REReportScale.AddScore(rawData.RE_NBS)
            _MHReportScale.AddScore(rawData.MH_NBS)

            _PCSReportBetterSameWorse.AddScore(rawData.PCS)
            _MCSReportBetterSameWorse.AddScore(rawData.MCS)
            _PFReportBetterSameWorse.AddScore(rawData.PF_NBS)
            _RPReportBetterSameWorse.AddScore(rawData.RP_NBS)
            _BPReportBetterSameWorse.AddScore(rawData.BP_NBS)
            _GHReportBetterSameWorse.AddScore(rawData.GH_NBS)
            _VTReportBetterSameWorse.AddScore(rawData.VT_NBS)
            _SFReportBetterSameWorse.AddScore(rawData.SF_NBS)
            _REReportBetterSameWorse.AddScore(rawData.RE_NBS)
            _MHReportBetterSameWorse.AddScore(rawData.MH_NBS)

            ' The depression screen takes two inputs from the same record at once, so it sees MCS
            ' and MH_NBS paired per respondent.
            _DepressionScreen.AddScore(rawData.MCS, rawData.MH_NBS)

            ' The flag is checked again for each record. The age groups built above only exist
            ' when it is True.
            If oCurrentProject.MedicalExpenditureFlag = True Then
                ' These fresh instances are placeholders. When the age test passes, they are
                ' replaced by the group found in the collection, so the score goes into the stored
                ' group.
                Dim ageGroupMale As New AggReportAgeGroup
                Dim ageGroupFemale As New AggReportAgeGroup
                ' The overall expenditure sample takes every record, whatever its gender or age.
                _MedExpendReportSample.AddScore(rawData.MedicalExpenditure)

                ' Gender is trimmed and upper-cased before GetGender. A result other than "M" or
                ' "F" counts only toward the overall sample above. Under Option Compare Text, "m"
                ' would also match.
                Select Case GetGender(Trim(UCase(rawData.Gender)))
                    Case "M"
                        _MedExpendReportSampleMale.AddScore(rawData.MedicalExpenditure)
                        ' Respondents under 18 still count in the gender total but in no age
                        ' group. For example, a male aged 16 adds to _MedExpendReportSampleMale
                        ' only.
                        If rawData.Age >= 18 Then
                            ' GetAgeGroupByAge picks the group whose range covers the age, and the
                            ' score is added to that stored object.
                            ageGroupMale = _MedExpendMaleAgeGroups.GetAgeGroupByAge(rawData.Age)
                            ageGroupMale.AddScore(rawData.MedicalExpenditure)
                        End If
                    Case "F"
                        _MedExpendReportSampleFemale.AddScore(rawData.MedicalExpenditure)
                        If rawData.Age >= 18 Then
                            ageGroupFemale = _MedExpendFemaleAgeGroups.GetAgeGroupByAge(rawData.Age)
                            ageGroupFemale.AddScore(rawData.MedicalExpenditure)
                        End If
                End Select

            End If

        Next

        ' Runs after the loop, so each average covers every record added above. CInt rounds to the
        ' nearest integer with ties going to even, so a rank of 42.5 becomes 42 and 43.5 becomes
        ' 44.
        If oCurrentProject.MedicalExpenditureFlag = True Then
            _MedExpendReportSamplePercentileMale = CInt(oAggReport.CalculateMedicalExpenditurePercentileRank(_MedExpendReportSampleMale.AverageScore))
            _MedExpendReportSamplePercentileFemale = CInt(oAggReport.CalculateMedicalExpenditurePercentileRank(_MedExpendReportSampleFemale.AverageScore))
            _MedExpendReportSamplePercentile = CInt(oAggReport.CalculateMedicalExpenditurePercentileRank(_MedExpendReportSample.AverageScore))

            ' Because of Option Compare Text, "sf12v2" also matches. Any other module, including
            ' an empty string, gets 130.
            If oCurrentSurvey.ScoringModule = "SF12V2" Then
                _MedExpendReportSampleGeneral = 137
            Else
                _MedExpendReportSampleGeneral = 130
            End If

        End If


    End Sub

    ''' <summary>
    ''' The numeric values are ordered Better, Worse, Same, not Better, Same, Worse. The code
    ''' selects cases by name, so the numbers matter only to callers that store or compare the
    ''' integer form.
    ''' </summary>
    Public Enum ScoreType
        Better = 0
        Worse = 1
        Same = 2
    End Enum
    ''' <summary>
    ''' Counts raw records against the condition benchmark mean for one scale, optionally for one
    ''' gender. A record scores Better above mean + 3, Same from mean - 3 to mean + 3 inclusive, and
    ''' Worse below mean - 3. For example, with mean 50, a score of 53 is Same, 53.01 is Better and
    ''' 46.99 is Worse. The result is that count as a percentage of oAggReport.SampleSize.
    ''' </summary>
    Public Function GetBenchmarkBetterWorse(ByVal scoreType As ScoreType, ByVal scale As String, Optional ByVal gender As Benchmarks.Gender? = Nothing) As Double
        ' The benchmark ID is resolved from the report's ConditionBenchmark name, then looked up
        ' for this scale and gender, with -1 passed as the final argument.
        Dim benchmark As Benchmark = colItemBenchmarks.GetConditionBenchmark(colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark), scale, gender, -1)
        ' iCount starts at 0. A missing benchmark or a scale code not listed below leaves it at 0,
        ' and the function then returns 0.0.
        Dim iCount As Integer
        If benchmark IsNot Nothing Then
            ' Scale codes match case-insensitively here because of Option Compare Text, so "pcs"
            ' selects the PCS branch.
            Select Case scale
                Case "PCS"
                    Select Case scoreType
                        Case AggReportTotal.ScoreType.Better
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.PCS > benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Same
                            ' Both ends of the Same band are inclusive, so Better, Same and Worse
                            ' split every record into exactly one of the three. With the same
                            ' sample size, the three percentages add up to the share of all
                            ' records counted.
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.PCS >= benchmark.Mean - 3 And item.PCS <= benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Worse
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.PCS < benchmark.Mean - 3).Count
                    End Select
                Case "MCS"
                    Select Case scoreType
                        Case AggReportTotal.ScoreType.Better
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.MCS > benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Same
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.MCS >= benchmark.Mean - 3 And item.MCS <= benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Worse
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.MCS < benchmark.Mean - 3).Count
                    End Select
                ' The eight subscale cases repeat the PCS pattern on their *_NBS field. Adding a
                ' scale means adding a Case here as well as its accumulator fields and its
                ' AddScore calls in MakeReport.
                Case "PF"
                    Select Case scoreType
                        Case AggReportTotal.ScoreType.Better
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.PF_NBS > benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Same
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.PF_NBS >= benchmark.Mean - 3 And item.PF_NBS <= benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Worse
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.PF_NBS < benchmark.Mean - 3).Count
                    End Select
                Case "RP"
                    Select Case scoreType
                        Case AggReportTotal.ScoreType.Better
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.RP_NBS > benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Same
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.RP_NBS >= benchmark.Mean - 3 And item.RP_NBS <= benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Worse
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.RP_NBS < benchmark.Mean - 3).Count
                    End Select
                Case "BP"
                    Select Case scoreType
                        Case AggReportTotal.ScoreType.Better
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.BP_NBS > benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Same
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.BP_NBS >= benchmark.Mean - 3 And item.BP_NBS <= benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Worse
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.BP_NBS < benchmark.Mean - 3).Count
                    End Select
                Case "GH"
                    Select Case scoreType
                        Case AggReportTotal.ScoreType.Better
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.GH_NBS > benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Same
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.GH_NBS >= benchmark.Mean - 3 And item.GH_NBS <= benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Worse
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.GH_NBS < benchmark.Mean - 3).Count
                    End Select
                Case "VT"
                    Select Case scoreType
                        Case AggReportTotal.ScoreType.Better
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.VT_NBS > benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Same
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.VT_NBS >= benchmark.Mean - 3 And item.VT_NBS <= benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Worse
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.VT_NBS < benchmark.Mean - 3).Count
                    End Select
                Case "SF"
                    Select Case scoreType
                        Case AggReportTotal.ScoreType.Better
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.SF_NBS > benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Same
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.SF_NBS >= benchmark.Mean - 3 And item.SF_NBS <= benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Worse
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.SF_NBS < benchmark.Mean - 3).Count
                    End Select
                Case "RE"
                    Select Case scoreType
                        Case AggReportTotal.ScoreType.Better
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.RE_NBS > benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Same
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.RE_NBS >= benchmark.Mean - 3 And item.RE_NBS <= benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Worse
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.RE_NBS < benchmark.Mean - 3).Count
                    End Select
                Case "MH"
                    Select Case scoreType
                        Case AggReportTotal.ScoreType.Better
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.MH_NBS > benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Same
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.MH_NBS >= benchmark.Mean - 3 And item.MH_NBS <= benchmark.Mean + 3).Count
                        Case AggReportTotal.ScoreType.Worse
                            iCount = (From item As AggReportRawData In oAggReport.RawData Where item.MH_NBS < benchmark.Mean - 3).Count
                    End Select
            End Select
        End If

        ' A zero count returns 0.0 straight away, without dividing by SampleSize.
        If iCount = 0 Then
            Return 0.0
        Else
            ' VB's / is floating division, so integer operands are not truncated. For example, 7
            ' of 30 records gives 23.333… and rounds to 23.33. Math.Round here uses its default
            ' to-even midpoint rule at two decimals.
            Return Math.Round((iCount / oAggReport.SampleSize) * 100, 2)
        End If

    End Function


End Class
