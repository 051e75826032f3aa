' Holds one norm row: the survey it belongs to, its norm set and recall period, the scale and
' category it describes, an AgeStart/AgeEnd pair and the norm value. SFNorms.Load creates one
' instance for each matching SFNorm element of its XML source and copies each attribute into the
' matching property before adding it to its list. Every property wraps a field without validation,
' so the values are whatever the source held.
Option Explicit On
Option Infer On

Public Class SFNorm

#Region "Private Variables"

    Private iSurveyID As Integer
    Private sSurveyName As String
    Private sNormset As String
    Private iRecallPeriodID As Integer
    Private sScale As String
    Private sCategory As String
    Private iAgeStart As Integer
    Private iAgeEnd As Integer
    ''' <summary>
    ''' Stored as Double, although Load converts the attribute with CDec first, so the Decimal is
    ''' widened when it is assigned.
    ''' </summary>
    Private dNorm As Double

#End Region

    Public Property SurveyID() As Integer
        Get
            Return iSurveyID
        End Get
        Set(ByVal value As Integer)
            iSurveyID = value
        End Set
    End Property

    Public Property SurveyName() As String
        Get
            Return sSurveyName
        End Get
        Set(ByVal value As String)
            sSurveyName = value
        End Set
    End Property

    Public Property NormSet() As String
        Get
            Return sNormset
        End Get
        Set(ByVal value As String)
            sNormset = value
        End Set
    End Property

    ''' <summary>
    ''' The property is named RecallPeriod but backs iRecallPeriodID, which Load fills from the
    ''' RecallPeriodID attribute.
    ''' </summary>
    Public Property RecallPeriod() As Integer
        Get
            Return iRecallPeriodID
        End Get
        Set(ByVal value As Integer)
            iRecallPeriodID = value
        End Set
    End Property

    Public Property Scale() As String
        Get
            Return sScale
        End Get
        Set(ByVal value As String)
            sScale = value
        End Set
    End Property


    Public Property Category() As String
        Get
            Return sCategory
        End Get
        Set(ByVal value As String)
            sCategory = value
        End Set
    End Property

    Public Property AgeStart() As Integer
        Get
            Return iAgeStart
        End Get
        Set(ByVal value As Integer)
            iAgeStart = value
        End Set
    End Property

    Public Property AgeEnd() As Integer
        Get
            Return iAgeEnd
        End Get
        Set(ByVal value As Integer)
            iAgeEnd = value
        End Set
    End Property

    Public Property Norm() As Double
        Get
            Return dNorm
        End Get
        Set(ByVal value As Double)
            dNorm = value
        End Set
    End Property
End Class
