Option Compare Text
Option Explicit On
Option Infer On

Imports Scripting

Public Class Survey
    ''' <summary>
    ''' Starts as Guid.Empty until a caller sets SystemRecordID.
    ''' </summary>
    Private gSystemRecordID As Guid
    Private sRecordID As String
    Private iSurveyID As Integer
    Private iProductID As Integer
    Private sSurveyName As String
    Private sSurveyType As String
    Private sReportType As String
    ''' <summary>
    ''' Date fields hold Date.MinValue until they are assigned, so an unset start or end time still
    ''' looks like a date.
    ''' </summary>
    Private dtSurveyDate As Date
    ''' <summary>
    ''' IsActive and the three enhanced-set flags start False, and HasSurveyForm starts True. The
    ''' other Boolean flags default to False implicitly.
    ''' </summary>
    Private bIsActive As Boolean = False
    Private sScoringModule As String
    Private sSurveyIntroduction As String
    Private sMDELabelText As String
    Private sNormSetName As String
    Private sSurveyCopyright As String
    Private sSurveyTrademark As String
    Private iNumRequiredItems As Integer
    Private iNumRequiredScales As Integer
    Private iRecallID As Integer
    Private sRecallPeriodName As String
    Private sRecallPeriodText As String
    ''' <summary>
    ''' Starts as an empty string, unlike RecallPeriodText and the other String fields, which start
    ''' as Nothing.
    ''' </summary>
    Private sHT_RecallPeriodText As String = String.Empty
    Private bHasDQE As Boolean
    Private bHasUtilityIndex As Boolean
    Private bHasUtilityIndex_R2 As Boolean
    Private bHasOblique As Boolean
    Private bHasMedicalExpenditure As Boolean
    Private bHasMHEnhanced As Boolean = False
    Private bHasPainEnhanced As Boolean = False
    Private bHasSET As Boolean = False
    Private bHasRCI As Boolean
    Private bHasSurveyForm As Boolean = True
    Private dtStartDatetime As Date
    Private dtEndDateTime As Date
    Private sInputMethod As String
    ''' <summary>
    ''' Created with the survey, so ClearResponses and GetQuestionResponse can iterate at once, as
    ''' long as no caller assigns Nothing through the Scales property.
    ''' </summary>
    Private colScales As New Scales
    Private colItemStems As New ItemStems
    Private colRecalls As New Recalls
    ''' <summary>
    ''' Declared without New, so these stay Nothing until set through their properties and must be
    ''' checked before use.
    ''' </summary>
    Private colNorms As Norms
    Private colMDEMethods As MDEMethods
    Private colScaleScoringMethods As ScaleScoringMethods
    Private dCurrentResults As Dictionary
    'A local variable in which to hold the responses
    Private sTimepoint As String = String.Empty
    ''' <summary>
    ''' Has an empty-string default, like Timepoint.
    ''' </summary>
    Private sXMLConfig As String = String.Empty

    ''' <summary>
    ''' Surveys.ItemById matches on this value, and the Surveys.SurveyID enum names the known IDs.
    ''' </summary>
    Public Property SurveyID() As Integer
        Get
            Return Me.iSurveyID
        End Get
        Set(ByVal Value As Integer)
            iSurveyID = Value
        End Set
    End Property

    Public Property ProductID() As Integer
        Get
            Return Me.iProductID
        End Get
        Set(ByVal Value As Integer)
            iProductID = Value
        End Set
    End Property

    Public Property SystemRecordID() As Guid
        Get
            Return Me.gSystemRecordID
        End Get
        Set(ByVal Value As Guid)
            gSystemRecordID = Value
        End Set
    End Property

    Public Property RecordID() As String
        Get
            Return Me.sRecordID
        End Get
        Set(ByVal Value As String)
            sRecordID = Value
        End Set
    End Property

    Public Property SurveyDate() As Date
        Get
            Return Me.dtSurveyDate
        End Get
        Set(ByVal Value As Date)
            dtSurveyDate = Value
        End Set
    End Property

    Public Property SurveyType() As String
        Get
            Return Me.sSurveyType
        End Get
        Set(ByVal Value As String)
            sSurveyType = Value
        End Set
    End Property

    Public Property ReportType() As String
        Get
            Return Me.sReportType
        End Get
        Set(ByVal Value As String)
            sReportType = Value
        End Set
    End Property


    Public Property IsActive() As Boolean
        Get
            Return Me.bIsActive
        End Get
        Set(ByVal Value As Boolean)
            bIsActive = Value
        End Set
    End Property

    Public Property SurveyName() As String
        Get
            Return Me.sSurveyName
        End Get
        Set(ByVal Value As String)
            sSurveyName = Value
        End Set
    End Property

    ''' <summary>
    ''' SFNorms.DetermineNormSetID compares this string, ignoring case, with "SF36v2" and "SF12v2"
    ''' to choose a norm set. Any other spelling gives no norm set there.
    ''' </summary>
    Public Property ScoringModule() As String
        Get
            Return Me.sScoringModule
        End Get
        Set(ByVal Value As String)
            sScoringModule = Value
        End Set
    End Property

    Public Property SurveyIntroduction() As String
        Get
            Return Me.sSurveyIntroduction
        End Get
        Set(ByVal Value As String)
            sSurveyIntroduction = Value
        End Set
    End Property

    Public Property MDELabelText() As String
        Get
            Return sMDELabelText
        End Get
        Set(ByVal value As String)
            sMDELabelText = value
        End Set
    End Property

    Public Property NormSetName() As String
        Get
            Return Me.sNormSetName
        End Get
        Set(ByVal Value As String)
            sNormSetName = Value
        End Set
    End Property

    Public Property HasDQE() As Boolean
        Get
            Return bHasDQE
        End Get
        Set(ByVal value As Boolean)
            bHasDQE = value
        End Set
    End Property

    Public Property HasUtilityIndex() As Boolean
        Get
            Return bHasUtilityIndex
        End Get
        Set(ByVal value As Boolean)
            bHasUtilityIndex = value
        End Set
    End Property

    Public Property HasUtilityIndex_R2() As Boolean
        Get
            Return bHasUtilityIndex_R2
        End Get
        Set(ByVal value As Boolean)
            bHasUtilityIndex_R2 = value
        End Set
    End Property

    Public Property HasOblique() As Boolean
        Get
            Return bHasOblique
        End Get
        Set(ByVal value As Boolean)
            bHasOblique = value
        End Set
    End Property

    Public Property HasMedicalExpenditure() As Boolean
        Get
            Return bHasMedicalExpenditure
        End Get
        Set(ByVal value As Boolean)
            bHasMedicalExpenditure = value
        End Set
    End Property

    'SF36v2 Mental Health Enhanced Set
    Public Property HasMHEnhanced() As Boolean
        Get
            Return bHasMHEnhanced
        End Get
        Set(ByVal value As Boolean)
            bHasMHEnhanced = value
        End Set
    End Property

    'SF36v2 Pain Enhanced Set
    Public Property HasPainEnhanced() As Boolean
        Get
            Return bHasPainEnhanced
        End Get
        Set(ByVal value As Boolean)
            bHasPainEnhanced = value
        End Set
    End Property

    'SF12v2 Mental or Physical Health Enhanced Set
    Public Property HasSET() As Boolean
        Get
            Return bHasSET
        End Get
        Set(ByVal value As Boolean)
            bHasSET = value
        End Set
    End Property

    Public Property HasRCI() As Boolean
        Get
            Return bHasRCI
        End Get
        Set(ByVal value As Boolean)
            bHasRCI = value
        End Set
    End Property

    Public Property HasSurveyForm() As Boolean
        Get
            Return bHasSurveyForm
        End Get
        Set(ByVal Value As Boolean)
            bHasSurveyForm = Value
        End Set
    End Property

    Public Property SurveyCopyright() As String
        Get
            Return Me.sSurveyCopyright
        End Get
        Set(ByVal Value As String)
            sSurveyCopyright = Value
        End Set
    End Property

    Public Property SurveyTrademark() As String
        Get
            Return Me.sSurveyTrademark
        End Get
        Set(ByVal Value As String)
            sSurveyTrademark = Value
        End Set
    End Property

    ''' <summary>
    ''' DetermineNormSetID reads the recall period from the current project, not from this property,
    ''' so changing it here does not change which norms are chosen.
    ''' </summary>
    Public Property RecallID() As Integer
        Get
            Return Me.iRecallID
        End Get
        Set(ByVal Value As Integer)
            iRecallID = Value
        End Set
    End Property


    Public Property RecallPeriodName() As String
        Get
            Return Me.sRecallPeriodName
        End Get
        Set(ByVal Value As String)
            sRecallPeriodName = Value
        End Set
    End Property

    Public Property RecallPeriodText() As String
        Get
            Return Me.sRecallPeriodText

        End Get
        Set(ByVal Value As String)
            sRecallPeriodText = Value
        End Set
    End Property

    Public Property HT_RecallPeriodText() As String
        Get
            Return Me.sHT_RecallPeriodText

        End Get
        Set(ByVal Value As String)
            sHT_RecallPeriodText = Value
        End Set
    End Property

    Public Property NumRequiredItems() As Integer
        Get
            Return Me.iNumRequiredItems
        End Get
        Set(ByVal Value As Integer)
            iNumRequiredItems = Value
        End Set
    End Property

    Public Property NumRequiredScales() As Integer
        Get
            Return Me.iNumRequiredScales
        End Get
        Set(ByVal Value As Integer)
            iNumRequiredScales = Value
        End Set
    End Property

    Public Property StartDateTime() As Date
        Get
            Return Me.dtStartDatetime
        End Get
        Set(ByVal Value As Date)
            dtStartDatetime = Value
        End Set
    End Property


    Public Property EndDateTime() As Date
        Get
            Return Me.dtEndDateTime
        End Get
        Set(ByVal Value As Date)
            dtEndDateTime = Value
        End Set
    End Property

    Public Property InputMethod() As String
        Get
            Return Me.sInputMethod
        End Get
        Set(ByVal Value As String)
            sInputMethod = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter swaps the whole collection. Later calls to ClearResponses and GetQuestionResponse
    ''' work on whichever collection is current.
    ''' </summary>
    Public Property Scales() As Scales
        Get
            Return colScales
        End Get
        Set(ByVal value As Scales)
            colScales = value
        End Set
    End Property

    Public Property ItemStems() As ItemStems
        Get
            Return Me.colItemStems
        End Get
        Set(ByVal Value As ItemStems)
            colItemStems = Value
        End Set
    End Property

    Public Property Recalls() As Recalls
        Get
            Return Me.colRecalls
        End Get
        Set(ByVal Value As Recalls)
            colRecalls = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing unless a caller has assigned a Norms collection.
    ''' </summary>
    Public Property Norms() As Norms
        Get
            Return Me.colNorms
        End Get
        Set(ByVal Value As Norms)
            colNorms = Value
        End Set
    End Property

    Public Property MDEMethods() As MDEMethods
        Get
            Return Me.colMDEMethods
        End Get
        Set(ByVal Value As MDEMethods)
            colMDEMethods = Value
        End Set
    End Property

    Public Property ScaleScoringMethods() As ScaleScoringMethods
        Get
            Return Me.colScaleScoringMethods
        End Get
        Set(ByVal Value As ScaleScoringMethods)
            colScaleScoringMethods = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the assigned dictionary object itself, so entries changed through the returned
    ''' reference are seen by this survey too.
    ''' </summary>
    Public Property CurrentResults() As Dictionary
        Get
            Return Me.dCurrentResults
        End Get
        Set(ByVal Value As Dictionary)
            dCurrentResults = Value
        End Set
    End Property

    Public Property Timepoint() As String
        Get
            Return Me.sTimepoint
        End Get
        Set(ByVal Value As String)
            sTimepoint = Value
        End Set
    End Property

    Public Property XMLConfig() As String
        Get
            Return Me.sXMLConfig
        End Get
        Set(ByVal Value As String)
            sXMLConfig = Value
        End Set
    End Property


    ''' <summary>
    ''' Walks this survey's own scales and resets their items.
    ''' </summary>
    Public Sub ClearResponses()

        Dim oScale As Scale
        Dim oScaleItem As Item


        ' Only the items reachable through Scales are reset. ItemStems, Recalls and CurrentResults
        ' are left unchanged, and an empty Scales collection makes the loop a no-op.
        For Each oScale In Me.colScales
            For Each oScaleItem In oScale.Items
                ' Each item's ResponseValue is set to the string "-1", not cleared to an empty
                ' string or Nothing.
                oScaleItem.ResponseValue = "-1"
            Next
        Next

    End Sub


    ''' <summary>
    ''' Given a scalename and the value of an answer to an item on the scale, 
    ''' this function returns the response of the named question on the scale 
    ''' that corresponds with the specified answer value.
    ''' </summary>
    ''' <param name="scaleName">Scale Name of the question to be retrieved.</param>
    ''' <param name="questionName">Item name of the question to be retrieved.</param>
    ''' <param name="ResponseValue">The answer value of the response to be retrieved.</param>
    Public Function GetQuestionResponse(ByVal scaleName As String, ByVal questionName As String, ByVal ResponseValue As Integer) As Response

        ' Takes the first scale whose name matches, ignoring case under Option Compare Text, so
        ' "pf" finds "PF". A later scale with the same name is never reached.
        Dim oCurrentScale As Scale = (From scl As Scale In Me.colScales Where scl.ScaleName = scaleName).FirstOrDefault
        Dim oQuestions As Items
        Dim sclQuestion As Item
        Dim oResponses As Responses

        If oCurrentScale IsNot Nothing = True Then
            oQuestions = oCurrentScale.Items
        Else
            ' A missing scale ends the lookup with Nothing before any item is searched.
            Return Nothing
        End If


        ' The item name is matched in the same way: first match wins and case is ignored.
        sclQuestion = (From sclItem As Item In oQuestions _
                         Where sclItem.ItemName = questionName).FirstOrDefault


        If sclQuestion IsNot Nothing = True Then
            oResponses = sclQuestion.Responses
        Else
            ' A missing item also returns Nothing, so a caller cannot tell whether the scale or
            ' the item was absent.
            Return Nothing
        End If

        ' Returns the first response whose Value equals the given number. Asking for 6 on an item
        ' whose responses hold values 1 to 5 returns Nothing.
        Dim result = (From resp As Response In oResponses Where resp.Value = ResponseValue).FirstOrDefault
        Return result
    End Function

End Class
