Option Compare Text

Imports System.Xml

''' <summary>
''' AggregateReport Object.  This model will be expected to encapsulate all of the
''' data required to build a full fledged aggregate report.  This model will contain
''' the data to disply any general aggregate report.
''' </summary>
''' <remarks></remarks>
Public Class AggregateReport

    ''' <summary>
    ''' Rollup of scores across the listed age groups.  This object will contain the numeric information required to display
    ''' the table in the report side of the solution.
    ''' </summary>
    ''' <remarks></remarks>
    Private _ReportTotal As New AggReportTotal

    ''' <summary>
    ''' Rollup of scores across the listed age groups.  This object will contain the numeric information required to display
    ''' the table in the report side of the solution.
    ''' </summary>
    ''' <remarks></remarks>
    Private _ReportByAge As New AggReportByAge

    ''' <summary>
    ''' Rollup of scores across the listed age groups.  This object will contain the numeric information required to display
    ''' the table in the report side of the solution.
    ''' </summary>
    ''' <remarks></remarks>
    Private _ReportByGender As New AggReportByGender

    ''' <summary>
    ''' TabularData Object:  This object will be used to display GRID Based data in the report engine.
    ''' </summary>
    ''' <remarks></remarks>
    Private _TabularData As New AggReportTabledData

    ''' <summary>
    ''' TimepointTabularData Object:  This object will be used to display GRID Based data SPLIT BY TIMEPOINT in the report engine.
    ''' </summary>
    ''' <remarks></remarks>
    Private _TimepointTabularData As New AggReportTimepointTabledData

    ''' <summary>
    ''' ReportDate.  In some reports this will correspond to the best date for the Report in the case of "REPEATING" aggregate reports.
    ''' </summary>
    ''' <remarks></remarks>
    Private _ReportDate As Date = Date.MinValue

    ''' <summary>
    ''' TodayDate.  Not used for reporting purposes but needed when a user is filtering for last 6 months, 3 months, etc.  
    ''' To help make date comps easier there has to be a TODAY date to Compute boundaries.
    ''' </summary>
    ''' <remarks></remarks>
    Private _TodaysDate As Date = Date.Today

    ''' <summary>
    ''' StartDate.  In some cases the report may contain a date range of results.  This should contain the start of the Date Range
    ''' around the given report.  In the case that the report does not contain a date range this field should not be used.
    ''' </summary>
    ''' <remarks></remarks>
    Private _StartDate As Date = Date.MinValue

    ''' <summary>
    ''' EndDate.  In some cases the report may contain a date range of results.  This should contain the END of the Date Range
    ''' around the given report.  In the case that the report does not contain a date range this field should not be used.
    ''' </summary>
    ''' <remarks></remarks>
    Private _EndDate As Date = Date.MinValue

    ''' <summary>
    ''' ReportDateRange.  In some aggregate reports there may be a multiple repeating messages.  This describes a report date range.  This will
    ''' often be stored in the database like - 11/1/2008 - 12/20/2008
    ''' </summary>
    ''' <remarks></remarks>
    Private _ReportDateRange As String

    ''' <summary>
    ''' Rebuilt on every read from StartDate and EndDate, in the current culture's short date
    ''' format. With neither date set, both halves show Date.MinValue.
    ''' </summary>
    Public ReadOnly Property ReportDateRange() As String
        Get
            Return _StartDate.ToShortDateString() & " - " & _EndDate.ToShortDateString()
        End Get
    End Property

    ''' <summary>
    ''' Comments.  This is some general (very general) text that might describe the report further.
    ''' </summary>
    ''' <remarks></remarks>
    Private _Comments As String = String.Empty

    ''' <summary>
    ''' Benchmarks.  General information around the norms associated to this report.
    ''' </summary>
    ''' <remarks></remarks>
    Private _Norms As String = String.Empty

    ''' <summary>
    ''' Timepoint.  Date timepoint.  Used to help in some cases.
    ''' </summary>
    ''' <remarks></remarks>
    Private _Timepoint As String = Nothing

    ''' <summary>
    ''' EncouterFacility.  Encounter Facility.  Encoutner Facility is an alias for some usecases of a conditional benchmark
    ''' </summary>
    ''' <remarks></remarks>
    Private _ConditionBenchmark As String = Nothing

    ''' <summary>
    ''' Base survey type.  This will determine what tables and columns we are getting our data from.
    ''' </summary>
    ''' <remarks></remarks>
    Private _BaseSurveyType As String = String.Empty

    ''' <summary>
    ''' Title.  This is a title used for the report at the very top of most reports.
    ''' </summary>
    ''' <remarks></remarks>
    Private _ReportTitle As String = String.Empty

    Private _MaxAge As Integer = 0

    Public Property ReportTotal() As AggReportTotal
        Get
            Return _ReportTotal
        End Get
        Set(ByVal Value As AggReportTotal)
            _ReportTotal = Value
        End Set
    End Property
    Public Property ReportByAge() As AggReportByAge
        Get
            Return _ReportByAge
        End Get
        Set(ByVal Value As AggReportByAge)
            _ReportByAge = Value
        End Set
    End Property
    Public Property ReportByGender() As AggReportByGender
        Get
            Return _ReportByGender
        End Get
        Set(ByVal Value As AggReportByGender)
            _ReportByGender = Value
        End Set
    End Property
    Public Property TabularData() As AggReportTabledData
        Get
            Return _TabularData
        End Get
        Set(ByVal Value As AggReportTabledData)
            _TabularData = Value
        End Set
    End Property
    Public Property TimepointTabularData() As AggReportTimepointTabledData
        Get
            Return _TimepointTabularData
        End Get
        Set(ByVal Value As AggReportTimepointTabledData)
            _TimepointTabularData = Value
        End Set
    End Property
    Public Property ReportDate() As Date
        Get
            Return _ReportDate
        End Get
        Set(ByVal Value As Date)
            _ReportDate = Value
        End Set
    End Property

    Public Property TodaysDate() As Date
        Get
            Return _TodaysDate
        End Get
        Set(ByVal Value As Date)
            _TodaysDate = Value
        End Set
    End Property

    Public Property StartDate() As Date
        Get
            Return _StartDate
        End Get
        Set(ByVal Value As Date)
            _StartDate = Value
        End Set
    End Property

    Public Property EndDate() As Date
        Get
            Return _EndDate
        End Get
        Set(ByVal Value As Date)
            _EndDate = Value
        End Set
    End Property
    Public Property Comments() As String
        Get
            Return _Comments
        End Get
        Set(ByVal Value As String)
            _Comments = Value
        End Set
    End Property
    Public Property Norms() As String
        Get
            Return _Norms
        End Get
        Set(ByVal Value As String)
            _Norms = Value
        End Set
    End Property
    Public Property Timepoint() As String
        Get
            If _Timepoint Is Nothing Then
                Return Nothing
            Else
                ' The getter URL-encodes but the setter stores the raw text. Copying Timepoint
                ' from one report to another through this property therefore encodes it again; a
                ' space becomes "+", then stays "+". Nothing is passed through as Nothing.
                Return Web.HttpUtility.UrlEncode(_Timepoint)
            End If
        End Get
        Set(ByVal Value As String)
            _Timepoint = Value
        End Set
    End Property
    Public Property ConditionBenchmark() As String
        Get
            If _ConditionBenchmark Is Nothing Then
                Return Nothing
            Else
                ' Same encoding rule as Timepoint: reads are URL-encoded, writes are stored raw,
                ' and Nothing stays Nothing.
                Return Web.HttpUtility.UrlEncode(_ConditionBenchmark)
            End If
        End Get
        Set(ByVal Value As String)
            _ConditionBenchmark = Value
        End Set
    End Property
    Public Property BaseSurveyType() As String
        Get
            Return _BaseSurveyType
        End Get
        Set(ByVal Value As String)
            _BaseSurveyType = Value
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

    ''' <summary>
    ''' Sample size used to display and render the Aggregate Report.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SampleSize() As Integer
        Get
            ' These sample and age figures come from whichever collection _RawData holds now.
            ' LoadData and the RawData setter both replace it.
            Return _RawData.SampleSize
        End Get
    End Property

    ''' <summary>
    ''' Sample size for Male knowns
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SampleSizeMale() As Integer
        Get
            Return _RawData.SampleSizeMale
        End Get
    End Property

    ''' <summary>
    ''' Sample size for Female knowns.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SampleSizeFemale() As Integer
        Get
            Return _RawData.SampleSizeFemale
        End Get
    End Property

    ''' <summary>
    ''' Sample size for records that indicate gender.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SampleSizeReportingGender() As Integer
        Get
            Return _RawData.SampleSizeReportingGender
        End Get
    End Property

    ''' <summary>
    ''' Percentage of male records.  Zero in the case there are no male records.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PercentMale() As Integer
        Get
            Return _RawData.PercentMale
        End Get
    End Property
    ''' <summary>
    ''' Percentage of female records.  Zero in the case there are no female records.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PercentFemale() As Integer
        Get
            Return _RawData.PercentFemale
        End Get
    End Property

    ''' <summary>
    ''' Minumum age of records.  Nothing if no records exist.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MinAge() As Integer
        Get
            Return _RawData.MinAge
        End Get
    End Property

    ''' <summary>
    ''' Maximum age of records.  Nothing if no records exist.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MaxAge() As Integer
        Get
            Return _RawData.MaxAge
        End Get
    End Property

    ''' <summary>
    ''' Sample size of records for age.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SampleSizeAge() As Integer
        Get
            Return _RawData.SampleSizeAge
        End Get
    End Property

    ''' <summary>
    ''' Total of all the ages.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TotalAge() As Integer
        Get
            Return _RawData.TotalAge
        End Get
    End Property

    ''' <summary>
    ''' Average age of all records.  Zero if no records exist.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AverageAge() As Integer
        Get
            Return _RawData.AverageAge
        End Get
    End Property

    ''' <summary>
    ''' Age range string.  Nothing if no records exist.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AgeRange() As String
        Get
            Return _RawData.AgeRange
        End Get
    End Property

    ''' <summary>
    ''' Raw data collection of records assocaited with this report.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RawData() As AggReportRawDataCollection
        Get
            Return _RawData
        End Get
        Set(ByVal Value As AggReportRawDataCollection)
            _RawData = Value
        End Set
    End Property
    ''' <summary>
    ''' Initialized when the object is built, so the properties above see an empty collection, never
    ''' Nothing, before LoadData runs.
    ''' </summary>
    Private _RawData As New AggReportRawDataCollection

    ''' <summary>
    ''' Report Template.  This XML Document will contain file nodes required to stitch
    ''' together several report elements in order to render a full report to the users
    ''' desktop.
    ''' </summary>
    ''' <remarks></remarks>
    Private _ReportTemplate As String

    Public Property ReportTemplate() As String
        Get
            Return _ReportTemplate
        End Get
        Set(ByVal Value As String)
            _ReportTemplate = Value
        End Set
    End Property

    ''' <summary>
    ''' Report Type.  This will tell as what report template to look for.  
    ''' </summary>
    ''' <remarks></remarks>
    Private _ReportType As String

    Public Property ReportType() As String
        Get
            Return _ReportType
        End Get
        Set(ByVal Value As String)
            ' Setting ReportType always overwrites ReportTemplate. Assign a custom template after
            ' ReportType, not before.
            _ReportType = Value
            'Need to assign a template to the _reporttemplate value
            'Which table are we going to use to lookup the template.
            Select Case _ReportType
                Case "overall"
                    ' The setting is appended straight to the application folder, which has no
                    ' trailing separator, so the setting must begin with one.
                    _ReportTemplate = My.Application.Info.DirectoryPath & My.Settings.OverallReport
                Case "age"
                    _ReportTemplate = My.Application.Info.DirectoryPath & My.Settings.AgeReport
                Case "gender"
                    _ReportTemplate = My.Application.Info.DirectoryPath & My.Settings.GenderReport
                Case Else
                    _ReportTemplate = String.Empty
            End Select
        End Set
    End Property

    ''' <summary>
    ''' String which contains the report content (page content) that will be assigned to the report template and sent to the client.
    ''' </summary>
    ''' <remarks></remarks>
    Private _ReportContent As String

    Public Property ReportContent() As String
        Get
            Return _ReportContent
        End Get
        Set(ByVal Value As String)
            _ReportContent = Value
        End Set
    End Property

    Public Sub LoadData(Optional ByVal timepointValue As String = Nothing)
        ' A fresh collection is made first, so rows from an earlier load never carry over.
        _RawData = New AggReportRawDataCollection
        _RawData.LoadData(timepointValue)
    End Sub

    ''' <summary>
    ''' Set each records ... percentile rank...
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetMedicalExpenditurePercentileRank(ByVal bMedicalExpenditureFlag As Boolean)

    End Sub
    ''' <summary>
    ''' Returns the PercentileRank of the last row in document order whose MedicalExpenditure is
    ''' strictly below the rounded input, or -1 if no row matches. Rows must be stored in ascending
    ''' expenditure order for this to be the nearest lower bracket. Example: with rows at 0, 100 and
    ''' 500, an input of 499.6 rounds to 500; only 0 and 100 are below it, so the 100 row's rank is
    ''' returned.
    ''' </summary>
    Public Function CalculateMedicalExpenditurePercentileRank(ByVal medicalExpenditure As Double) As Double
        Dim _PercentileRank As Double = -1
        Dim oXmlNodes As XmlNodeList
        Dim oXmlDocument As XmlDocument
        Dim sFilePath As String
        Dim iCount As Integer
        Dim sSurvey As String = String.Empty
        Dim iMedicalExpenditure As Integer

        'format input expenditure as integer
        iMedicalExpenditure = CInt(Math.Round(medicalExpenditure, 0))

        sFilePath = Application.StartupPath & "\xml\MedicalExpenditurePercentileRank.xml"
        oXmlDocument = modXmlUtil.LoadXMLFile(sFilePath)

        ' String.StartsWith is case-sensitive here and matches on prefix, so any module name
        ' beginning with SF12 uses the SF12 rows.
        If modMain.oCurrentSurvey.ScoringModule.StartsWith("SF12") Then
            sSurvey = "SF12"
        ElseIf modMain.oCurrentSurvey.ScoringModule.StartsWith("SF36") Then
            sSurvey = "SF36"
        End If

        ' XPath "<" converts the attribute to a number, so the comparison is numeric, not textual.
        oXmlNodes = oXmlDocument.SelectNodes("MedicalExpenditurePercentiles/MedicalExpenditurePercentile[@Survey='" & sSurvey & "' and @MedicalExpenditure < " & iMedicalExpenditure.ToString & "]")
        iCount = oXmlNodes.Count

        If oXmlNodes.Count > 0 Then
            ' The last node in the match list is the highest bracket still below the input, given
            ' ascending order in the file.
            _PercentileRank = GetXmlAttribute(oXmlNodes.Item(iCount - 1), "PercentileRank")
        Else
            _PercentileRank = -1
        End If
        Return _PercentileRank
    End Function


    ''' <summary>
    ''' Nothing gives "All Timepoints", and a blank value gives "No Timepoint Defined". Any other
    ''' value is returned raw, not URL-encoded like the Timepoint property.
    ''' </summary>
    Public Function GetTimepointDescription() As String
        Dim sTimepointText As String = String.Empty

        If _Timepoint Is Nothing Then
            sTimepointText = "All Timepoints"
        ElseIf Trim(_Timepoint) = "" Then
            sTimepointText = "No Timepoint Defined"
        Else
            sTimepointText = _Timepoint
        End If

        Return sTimepointText
    End Function
End Class

'Age group that contains aggreate stats about a certain range of ages...
Public Class AggReportAgeGroup

    ''' <summary>
    ''' One age band for one scale, holding its norm and a running score total. Both AgeStart and
    ''' AgeEnd are inclusive.
    ''' </summary>
    Private _ScaleName As String = String.Empty
    Public Property ScaleName() As String
        Get
            Return _ScaleName
        End Get
        Set(ByVal Value As String)
            _ScaleName = Value
        End Set
    End Property

    ''' <summary>
    ''' -1 until MakeReport copies the project's recall period in.
    ''' </summary>
    Private _RecallPeriodID As Integer = -1
    Public Property RecallPeriodID() As Integer
        Get
            Return _RecallPeriodID
        End Get
        Set(ByVal Value As Integer)
            _RecallPeriodID = Value
        End Set
    End Property

    ''' <summary>
    ''' Double.MinValue means no norm has been loaded. AddScore treats the same value as a missing
    ''' score.
    ''' </summary>
    Private _Norm As Double = Double.MinValue
    Public Property Norm() As Double
        Get
            Return _Norm
        End Get
        Set(ByVal Value As Double)
            _Norm = Value
        End Set
    End Property

    Private _AgeStart As Integer = 0
    Public Property AgeStart() As Integer
        Get
            Return _AgeStart
        End Get
        Set(ByVal Value As Integer)
            _AgeStart = Value
        End Set
    End Property

    Private _AgeEnd As Integer = 0
    Public Property AgeEnd() As Integer
        Get
            Return _AgeEnd
        End Get
        Set(ByVal Value As Integer)
            _AgeEnd = Value
        End Set
    End Property

    Private _AgeDescription As String = String.Empty
    Public Property AgeDescription() As String
        Get
            ' Read back URL-encoded, so "18 to 24" comes out as "18+to+24".
            Return Web.HttpUtility.UrlEncode(_AgeDescription)
        End Get
        Set(ByVal Value As String)
            _AgeDescription = Value
        End Set
    End Property

    Private _SampleSize As Integer = 0

    ''' <summary>
    ''' Sample size.  Number of records assocaited with this age range.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SampleSize() As Integer
        Get
            Return _SampleSize
        End Get
        Set(ByVal Value As Integer)
            _SampleSize = Value
        End Set
    End Property

    ''' <summary>
    ''' AddScore accumulates into this Double field, and AverageScore divides this field directly.
    ''' </summary>
    Private _TotalScores As Double = 0

    ''' <summary>
    ''' Total Scores.  This is the cumulative sum of the scores that have been added to the object.
    ''' In the end it is used to calculate the overall average score for the age group.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TotalScores() As Integer
        Get
            Return _TotalScores
        End Get
        Set(ByVal Value As Integer)
            _TotalScores = Value
        End Set
    End Property
    ''' <summary>
    ''' Average score.  This is the average score of the records associated with this age range.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' This a calculated field that should be one average with all of the scores assocaited with this age group.
    ''' </remarks>
    Public ReadOnly Property AverageScore() As Double
        Get
            ' An empty band reports 0.0 instead of dividing by zero. That cannot be told apart
            ' from a real mean of zero.
            If _SampleSize = 0 Then
                Return 0.0
            Else
                ' Example: scores 40, 45 and 50.5 sum to 135.5; 135.5 / 3 = 45.1666…, which rounds
                ' to 45.17.
                Return Math.Round(_TotalScores / _SampleSize, 2)
            End If
        End Get
    End Property

    ''' <summary>
    ''' AddScore. Sub used to add a score back into the age group.  This will update the search but
    ''' also the running total used to calculate this age groups average score.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddScore(ByVal Score As Double)
        ' Double.MinValue marks a missing score. It is skipped entirely and does not raise
        ' SampleSize.
        If Score <> Double.MinValue Then
            Me._SampleSize += 1
            Me._TotalScores += Score
        End If
    End Sub

End Class

''' <summary>
''' AggReportAgeGroups.  This collection will be used to store age specific aggregate data.
''' </summary>
''' <remarks></remarks>
Public Class AggReportAgeGroups
    Inherits CollectionBase

    ''' <summary>
    ''' Duplicate or overlapping ranges are accepted as given, and insertion order is kept.
    ''' </summary>
    Public Sub Add(ByVal pAggReportAgeGroup As AggReportAgeGroup)
        List.Add(pAggReportAgeGroup)
    End Sub

    ' Implement a Remove method.
    Public Sub Remove(ByVal iIndex As Integer)
        ' Remove the object from the collection.
        If iIndex <= _
        Count - 1 And iIndex >= 0 Then
            List.RemoveAt(iIndex)
        End If
    End Sub

    ' Implement a read-only Item property.
    Public ReadOnly Property Item(ByVal iIndex _
         As Integer) As AggReportAgeGroup
        Get
            Return CType(List(iIndex), AggReportAgeGroup)
        End Get
    End Property

    ''' <summary>
    ''' Return a specific Age Group object by providing the actual age. The object will be returned IF
    ''' the actual age is between the start of the range
    ''' and the end of the range provided.  NULL will be returned from the function if the age does not sit
    ''' within any of these ranges.  Basically this function maps a 32 year old to a 30 - 39 age group object, etc.
    ''' </summary>
    ''' <param name="Age">
    ''' Actual age.
    ''' </param>
    ''' <returns>
    ''' A specific age group object, or NULL depending on whether one containing the provided age actually exists.
    ''' </returns>
    ''' <remarks></remarks>
    Public Function GetAgeGroupByAge(ByVal Age As Integer) As AggReportAgeGroup
        ' The first group in insertion order whose inclusive range holds the age wins; 39 falls in
        ' 30–39. Returns Nothing when no range covers the age.
        Dim pAggReportAgeGroup As AggReportAgeGroup = Nothing
        For Each apAggReportAgeGroup As AggReportAgeGroup In Me
            If apAggReportAgeGroup.AgeStart <= Age And apAggReportAgeGroup.AgeEnd >= Age Then
                pAggReportAgeGroup = apAggReportAgeGroup
                Exit For
            End If
        Next
        Return pAggReportAgeGroup
    End Function

End Class

''' <summary>
''' Better same worse object.
''' </summary>
''' <remarks></remarks>
Public Class AggReportBetterSameWorse

    ''' <summary>
    ''' Sorts scores into better, same or worse against one norm, using a band of 5 points either
    ''' side.
    ''' </summary>
    Private _ScaleName As String = String.Empty
    Public Property ScaleName() As String
        Get
            Return _ScaleName
        End Get
        Set(ByVal Value As String)
            _ScaleName = Value
        End Set
    End Property

    Private _RecallPeriodID As Integer = -1
    Public Property RecallPeriodID() As Integer
        Get
            Return _RecallPeriodID
        End Get
        Set(ByVal Value As Integer)
            _RecallPeriodID = Value
        End Set
    End Property

    Private _Gender As String = String.Empty
    Public Property Gender() As String
        Get
            Return _Gender
        End Get
        Set(ByVal Value As String)
            _Gender = Value
        End Set
    End Property

    ''' <summary>
    ''' Call LoadScale with a non-empty scale name before AddScore, or scores are compared against
    ''' Double.MinValue.
    ''' </summary>
    Private _Norm As Double = Double.MinValue
    Public Property Norm() As Double
        Get
            Return _Norm
        End Get
        Set(ByVal Value As Double)
            _Norm = Value
        End Set
    End Property

    Private _SampleSize As Integer = 0
    Public Property SampleSize() As Integer
        Get
            Return _SampleSize
        End Get
        Set(ByVal Value As Integer)
            _SampleSize = Value
        End Set
    End Property

    Private _NumberBetter As Integer = 0
    Public Property NumberBetter() As Integer
        Get
            Return _NumberBetter
        End Get
        Set(ByVal Value As Integer)
            _NumberBetter = Value
        End Set
    End Property

    Private _NumberSame As Integer = 0
    Public Property NumberSame() As Integer
        Get
            Return _NumberSame
        End Get
        Set(ByVal Value As Integer)
            _NumberSame = Value
        End Set
    End Property

    Private _NumberWorse As Integer = 0
    Public Property NumberWorse() As Integer
        Get
            Return _NumberWorse
        End Get
        Set(ByVal Value As Integer)
            _NumberWorse = Value
        End Set
    End Property

    Public ReadOnly Property PercentBetter() As Double
        Get
            If _SampleSize = 0 Then
                Return 0
            Else
                ' Each percentage is rounded to two places on its own, so the three may not total
                ' 100. One of three each gives 33.33, summing to 99.99.
                Return Math.Round((_NumberBetter / _SampleSize) * 100, 2)
            End If
        End Get
    End Property
    Public ReadOnly Property PercentSame() As Double
        Get
            If _SampleSize = 0 Then
                Return 0
            Else
                Return Math.Round((_NumberSame / _SampleSize) * 100, 2)
            End If
        End Get
    End Property
    Public ReadOnly Property PercentWorse() As Double
        Get
            If _SampleSize = 0 Then
                Return 0
            Else
                Return Math.Round((_NumberWorse / _SampleSize) * 100, 2)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Set the current scale for this object.  This will be used to calculate a NORM for the BSW object.
    ''' From this point forward any new scores will be evaluted against the newly assigned norm.  
    ''' </summary>
    ''' <param name="_ScaleName"></param>
    ''' <remarks></remarks>
    Public Sub LoadScale(ByVal _ScaleName As String, Optional ByVal _GenderItem As String = "Overall")
        ' The name is always stored, but the norm only reloads for a non-empty name, so an empty
        ' name keeps the previous norm.
        Me._ScaleName = _ScaleName
        If _ScaleName <> String.Empty Then
            _Norm = GetNormForScale(_ScaleName, _GenderItem)
        End If
    End Sub

    ''' <summary>
    ''' Add Score.  Adding score to the object will modify the count of the score or
    ''' SetSampleSize property.  This new score will also be evaluated to see whether or
    ''' not the new score is better, worse or the same as the current norm assigned to this object.
    ''' </summary>
    ''' <param name="_Score"></param>
    ''' <remarks></remarks>
    Public Sub AddScore(ByVal _Score As Double)
        If _Score <> Double.MinValue Then
            Me._SampleSize += 1
            ' Both bounds are inclusive. With a norm of 50, a score of 55 is better, 45 is worse,
            ' and 54.99 is the same.
            If _Score >= _Norm + 5 Then
                _NumberBetter += 1
            ElseIf _Score <= _Norm - 5 Then
                _NumberWorse += 1
            Else
                _NumberSame += 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the norm value requested from our snapshot norms tables meeting the given criteria.
    ''' </summary>
    ''' <param name="ScaleName">
    ''' ScaleName
    ''' </param>
    ''' <returns>
    ''' Norm.  
    ''' </returns>
    ''' <remarks></remarks>
    Private Function GetNormForScale(ByVal _ScaleName As String, ByVal _GenderItem As String) As Double

        Dim _Norm As Double
        Dim xmlSourceDocument As New XmlDocument
        Dim sNormSet As String = String.Empty

        ' The norms file is read again on every call.
        xmlSourceDocument = modXmlUtil.LoadXMLFile(System.Windows.Forms.Application.StartupPath & "\xml\SFNormsLookup.xml")

        ' A scoring module with no map entry leaves this node Nothing, and the next line then
        ' throws NullReferenceException.
        Dim xmlDocumentNode As XmlNode = xmlSourceDocument.SelectSingleNode("Norms/SurveyNormsMaps/SurveyNormMap[@ScoringModule='" & modMain.oCurrentSurvey.ScoringModule.ToString & "']")
        sNormSet = xmlDocumentNode.Attributes.GetNamedItem("NormSetID").Value

        ' Under "2009 US Norms", SF36v2 and SF12v2 replace the mapped NormSetID with a fixed one.
        ' Recall period 1 picks one ID and any other period picks the other. All other modules
        ' keep the mapped ID. These "=" tests ignore case under Option Compare Text.
        If modMain.oCurrentProject.NormSet = "2009 US Norms" Then
            If modMain.oCurrentSurvey.ScoringModule.ToString = "SF36v2" Then
                If modMain.oCurrentProject.RecallPeriodID = 1 Then
                    sNormSet = "8"
                Else
                    sNormSet = "7"
                End If

            End If
            If modMain.oCurrentSurvey.ScoringModule.ToString = "SF12v2" Then
                If modMain.oCurrentProject.RecallPeriodID = 1 Then
                    sNormSet = "6"
                Else
                    sNormSet = "5"
                End If
            End If
        End If

        ' The norm set, gender sample (default "Overall") and scale short name must all match.
        ' Otherwise the node is Nothing and the next line throws.
        Dim xmlNormSetDocumentNode As XmlNode = xmlSourceDocument.SelectSingleNode("Norms/SurveyNorms[@NormSetID='" & sNormSet & "']" & _
                                                                                    "/Sample[@Item='" & _GenderItem & "']" & _
                                                                                    "/Scale[@ShortName='" & _ScaleName & "']")

        ' Parsed with en-US number rules, so "49.5" reads the same on any machine culture, then
        ' rounded to two places; 49.876 becomes 49.88.
        _Norm = Math.Round(Double.Parse(xmlNormSetDocumentNode.Attributes.GetNamedItem("Norm").Value, enUS_NumberFormatInfo), 2)
        Return _Norm

    End Function

End Class

''' <summary>
''' Age parent for storing multiple age groups required to run some aggreggate reports... 
''' </summary>
''' <remarks></remarks>
Public Class AggReportByAge

    ''' <summary>
    ''' MakeReport fills the PCS and MCS lists together, with the same ranges in the same order.
    ''' </summary>
    Private _PCSAgeGroups As New AggReportAgeGroups
    Private _MCSAgeGroups As New AggReportAgeGroups
    Public Sub New()
        'Do nothing

    End Sub

    ''' <summary>
    ''' Physical component Age groups.
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    '''  Collection of age groups covering PCS Rollups by Age.
    ''' </returns>
    ''' <remarks></remarks>
    Public Property PCSAgeGroups() As AggReportAgeGroups
        Get
            Return _PCSAgeGroups
        End Get
        Set(ByVal Value As AggReportAgeGroups)
            _PCSAgeGroups = Value
        End Set
    End Property

    ''' <summary>
    ''' Mental Component Age groups
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    ''' Collection of age groups covering MCS rollups by Age.
    ''' </returns>
    ''' <remarks></remarks>
    Public Property MCSAgeGroups() As AggReportAgeGroups
        Get
            Return _MCSAgeGroups
        End Get
        Set(ByVal Value As AggReportAgeGroups)
            _MCSAgeGroups = Value
        End Set
    End Property

    ''' <summary>
    ''' MakeReport.  This function will be used to go get a collection of age buckets and popoulate with
    ''' the given age aggregate scores.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MakeReport()

        ' MakeReport appends to the existing lists without clearing them. A second call adds
        ' duplicate bands, and because lookup takes the first match, scores land only in the
        ' earlier copies.
        Dim g_Xml_NormAgeLookupDoc As New System.Xml.XmlDocument
        Dim g_Xml_NormAgeLookupAgeRangeListNode As System.Xml.XmlNode
        Dim g_xml_NormAgeLookup_ListNode As System.Xml.XmlNode
        Dim _Xml_NormsDocument As XmlDocument
        Dim sName As String
        ' Both setting values are appended to the application folder and need their own leading
        ' separator.
        Dim sFileName As String = My.Application.Info.DirectoryPath & My.Settings.AgeRangeLookup
        Dim sFileName2 As String = My.Application.Info.DirectoryPath & My.Settings.SFNormsXMLSource
        Dim sAgeRangeSetID As String

        _Xml_NormsDocument = New XmlDocument

        Dim sAgeRangeText As String = String.Empty
        ' Only a project norm set equal to "2009 US Norms", ignoring case, replaces this default.
        Dim sNormSet As String = "1998 US Norms"


        ''Pure Code conditional to determine whether we are dealing with 2009 US norms or the base 1998 norms
        'Also need to determine what Report type we want to run and which norms to deal with... 
        ' This will probably drive what we pass into the Norm as well.
        If (oCurrentProject.NormSet = "2009 US Norms") Then
            sNormSet = oCurrentProject.NormSet
        End If

        'New investigation of Norms and rules for applying for snapshotting norms shows that these can be pre-loaded into the
        'Snapshot capability within the statistics tool.

        'Get the Ages to be dealt with in this report from the NormsAge Lookup.
        g_Xml_NormAgeLookupDoc.Load(sFileName)
        ' Load throws if either file is missing or malformed, and nothing here catches it.
        _Xml_NormsDocument.Load(sFileName2)

        'report type -> report template -> tables (lookups) -> 
        'Need to get the available AGE intervals for the current SURVEY
        g_Xml_NormAgeLookupAgeRangeListNode = g_Xml_NormAgeLookupDoc.SelectSingleNode("AgeRangeLookup/AgeRangeLookupMaps/AgeRangeLookupMap[@ScoringModule='" & _
                                                                                    modMain.oCurrentSurvey.ScoringModule & "']")
        sAgeRangeSetID = g_Xml_NormAgeLookupAgeRangeListNode.Attributes.GetNamedItem("AgeRangeSetID").Value

        'Now we have the Norm Age Range list ID
        'Appears that it is now time to scroll through the Norm Age Item list under the 
        If Not g_Xml_NormAgeLookupAgeRangeListNode Is Nothing Then
            Dim g_xml_NormAgeLookup_ListItemNode As System.Xml.XmlNode

            'We have the correct listing.
            g_xml_NormAgeLookup_ListNode = g_Xml_NormAgeLookupDoc.SelectSingleNode("AgeRangeLookup/AgeRangeSet[@AgeRangeSetID ='" & sAgeRangeSetID & "']")

            ' Every child node of the AgeRangeSet is read as a band. Each must be an element
            ' carrying AgeRangeLabel, StartAge and EndAge.
            For Each g_xml_NormAgeLookup_ListItemNode In g_xml_NormAgeLookup_ListNode

                Dim oAggReportAgeGroupPCS As New AggReportAgeGroup
                Dim oAggReportAgeGroupMCS As New AggReportAgeGroup

                sName = g_xml_NormAgeLookup_ListItemNode.Attributes.GetNamedItem("AgeRangeLabel").Value
                Dim sStartAge As String = g_xml_NormAgeLookup_ListItemNode.Attributes.GetNamedItem("StartAge").Value
                Dim sEndAge As String = g_xml_NormAgeLookup_ListItemNode.Attributes.GetNamedItem("EndAge").Value

                ' A single-age band reads as "65"; a wider band reads as "18 to 24".
                If sStartAge = sEndAge Then
                    sAgeRangeText = sStartAge
                Else
                    sAgeRangeText = sStartAge & " to " & sEndAge
                End If

                oAggReportAgeGroupPCS.ScaleName = "PCS"
                ' CInt throws InvalidCastException if the file holds a non-numeric age.
                oAggReportAgeGroupPCS.AgeStart = CInt(sStartAge)
                oAggReportAgeGroupPCS.AgeEnd = CInt(sEndAge)
                oAggReportAgeGroupPCS.AgeDescription = sName
                oAggReportAgeGroupPCS.RecallPeriodID = oCurrentProject.RecallPeriodID

                ' Picks the first norm row whose span covers the whole band, AgeStart ≤ band start
                ' and AgeEnd ≥ band end. A 25–34 band matches a 25–34 row or an 18–44 row. The age
                ' tests are numeric; the other attributes must match exactly, including case.
                ' Category is fixed to Overall.
                Dim _GetPCSNormNode As XmlNode = _Xml_NormsDocument.SelectSingleNode("SFNorms/SFNorm[@SurveyName='" & oCurrentSurvey.ScoringModule & "' and @RecallPeriodID='" & oCurrentProject.RecallPeriodID.ToString & _
                                                                                      "' and @NormSet='" & sNormSet & "' and @Scale='PCS' and @Category='Overall' and @AgeStart <= " & _
                                                                                       sStartAge & " and @AgeEnd >= " & sEndAge & "]")

                ' With no matching norm row the node is Nothing and this line throws.
                oAggReportAgeGroupPCS.Norm = Math.Round(Double.Parse(_GetPCSNormNode.Attributes.GetNamedItem("Norm").Value, enUS_NumberFormatInfo), 2)

                _PCSAgeGroups.Add(oAggReportAgeGroupPCS)

                'MCS Version of the same process

                oAggReportAgeGroupMCS.ScaleName = "MCS"
                oAggReportAgeGroupMCS.AgeStart = CInt(sStartAge)
                oAggReportAgeGroupMCS.AgeEnd = CInt(sEndAge)
                oAggReportAgeGroupMCS.AgeDescription = sName
                oAggReportAgeGroupMCS.RecallPeriodID = oCurrentProject.RecallPeriodID

                Dim _GetMCSNormNode As XmlNode = _Xml_NormsDocument.SelectSingleNode("SFNorms/SFNorm[@SurveyName='" & oCurrentSurvey.ScoringModule & "' and @RecallPeriodID='" & oCurrentProject.RecallPeriodID.ToString & _
                                                                                  "' and @NormSet='" & sNormSet & "' and @Scale='MCS' and @Category='Overall' and @AgeStart <= " & _
                                                                                   sStartAge & " and @AgeEnd >= " & sEndAge & "]")
                oAggReportAgeGroupMCS.Norm = Math.Round(Double.Parse(_GetMCSNormNode.Attributes.GetNamedItem("Norm").Value, enUS_NumberFormatInfo), 2)
                _MCSAgeGroups.Add(oAggReportAgeGroupMCS)

            Next

            ' Scores come from the shared modMain.oAggReport, so its RawData must be loaded before
            ' MakeReport runs.
            For Each oRawData As AggReportRawData In modMain.oAggReport.RawData
                Dim oPCSAggReportAgeGroup As New AggReportAgeGroup
                Dim oMCSAggReportAgeGroup As New AggReportAgeGroup

                ' Records under 18 are left out. Every age of 18 or more in the data must fall
                ' inside some band, or the lookup returns Nothing and AddScore cannot be called on
                ' it.
                If oRawData.Age >= 18 Then
                    oPCSAggReportAgeGroup = Me._PCSAgeGroups.GetAgeGroupByAge(oRawData.Age)
                    oMCSAggReportAgeGroup = Me._MCSAgeGroups.GetAgeGroupByAge(oRawData.Age)

                    ' AddScore skips missing scores separately for PCS and MCS, so the two sample
                    ' sizes for one band can differ.
                    oPCSAggReportAgeGroup.AddScore(oRawData.PCS)
                    oMCSAggReportAgeGroup.AddScore(oRawData.MCS)

                End If
            Next

        End If

    End Sub

End Class
