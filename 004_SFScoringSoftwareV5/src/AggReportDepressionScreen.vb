' Tallies how many scored rows for one gender fall at or below the depression risk thresholds, and
' keeps the matching norm values read from an XML lookup. LoadNorms sets the gender and reads the
' norms, then AddScore is called once per row. The read-only properties derive the not-at-risk
' count and both percentages from the two tallies.
Option Compare Text

Imports Microsoft.VisualBasic
Imports System.Xml

Public Class AggReportDepressionScreen

#Region " Private Variables "

    Private _Gender As String = String.Empty
    ''' <summary>
    ''' Double.MinValue marks norms that are not yet loaded; they stay that way when LoadNorms gets
    ''' an empty gender.
    ''' </summary>
    Private _NormAtRisk As Double = Double.MinValue
    Private _NormNotAtRisk As Double = Double.MinValue
    Private _SampleSize As Integer = 0
    Private _TotalAtRisk As Integer = 0
    Private _TotalNotAtRisk As Integer = 0

#End Region

#Region " Public Property Calls "

    Public Property Gender() As String
        Get
            Return _Gender
        End Get
        Set(ByVal Value As String)
            _Gender = Value
        End Set
    End Property

    Public Property NormAtRisk() As Double
        Get
            Return _NormAtRisk
        End Get
        Set(ByVal Value As Double)
            _NormAtRisk = Value
        End Set
    End Property

    Public Property NormNotAtRisk() As Double
        Get
            Return _NormNotAtRisk
        End Get
        Set(ByVal Value As Double)
            _NormNotAtRisk = Value
        End Set
    End Property

    Public Property SampleSize() As Integer
        Get
            Return _SampleSize
        End Get
        Set(ByVal Value As Integer)
            _SampleSize = Value
        End Set
    End Property

    Public Property TotalAtRisk() As Integer
        Get
            Return _TotalAtRisk
        End Get
        Set(ByVal Value As Integer)
            _TotalAtRisk = Value
        End Set
    End Property

    ''' <summary>
    ''' Derived rather than stored, so it always equals SampleSize minus TotalAtRisk, even after
    ''' either of those is set directly.
    ''' </summary>
    Public ReadOnly Property TotalNotAtRisk() As Integer
        Get
            Return _SampleSize - _TotalAtRisk
        End Get
    End Property

    Public ReadOnly Property PercentAtRisk() As Double
        Get
            ' A zero sample returns 0 instead of dividing. Otherwise, for example, 3 at risk out
            ' of 8 gives 37.5.
            If _SampleSize = 0 Then
                Return 0
            Else
                Return Math.Round(((_TotalAtRisk / _SampleSize) * 100), 2)
            End If
        End Get
    End Property

    Public ReadOnly Property PercentNotAtRisk() As Double
        Get
            If _SampleSize = 0 Then
                Return 0
            Else
                Return Math.Round(((TotalNotAtRisk / _SampleSize) * 100), 2)
            End If
        End Get
    End Property

    Public Sub LoadNorms(Optional ByVal _GenderItem As String = "GeneralPopulation")

        _Gender = _GenderItem

        If _GenderItem <> "" Then

            GetNorms(_GenderItem)

        End If

    End Sub

    Public Sub AddScore(ByVal _MCSScore As Double, ByVal _MHScore As Double)

        ' Double.MinValue is the unset marker, so a row needs both scores to be counted at all.
        If _MCSScore <> Double.MinValue And _MHScore <> Double.MinValue Then

            _SampleSize += 1

            ' An MCS at or below 42 marks risk on its own. Otherwise an MH score at or below 37
            ' marks risk, but only when the base survey type is SF36.
            If _MCSScore <= 42 Then

                _TotalAtRisk += 1

            ElseIf oAggReport.BaseSurveyType = "SF36" And _MHScore <= 37 Then

                _TotalAtRisk += 1

            End If

        End If

    End Sub

    ''' <summary>
    ''' Resolves the current scoring module to a screen set ID, then reads that set's entry for the
    ''' gender. If either node is missing, SelectSingleNode returns Nothing and the attribute read
    ''' throws. Values are parsed with enUS_NumberFormatInfo rather than the machine culture.
    ''' </summary>
    Private Sub GetNorms(ByVal _GenderItem As String)

        Dim _XMLDoc As XmlDocument = New XmlDocument
        Dim _DepressionScreenSetID As String = String.Empty

        _XMLDoc = LoadXMLFile(Application.StartupPath & "\xml\DepressionScreenLookup.xml")

        Dim _XMLNode As XmlNode = _XMLDoc.SelectSingleNode("DepressionScreenLookup/DepressionScreenLookupMaps/DepressionScreenLookupMap[@ScoringModule='" & oCurrentSurvey.ScoringModule.ToString & "']")
        _DepressionScreenSetID = _XMLNode.Attributes.GetNamedItem("DepressionScreenSetID").Value

        _XMLNode = _XMLDoc.SelectSingleNode("DepressionScreenLookup/DepressionScreenSet[@DepressionScreenSetID='" & _DepressionScreenSetID & "']/DepressionRisk[@Item='" & _GenderItem & "']")

        '****Normative Data****
        _NormAtRisk = Double.Parse(_XMLNode.Attributes.GetNamedItem("AtRisk").Value, enUS_NumberFormatInfo)
        _NormNotAtRisk = Double.Parse(_XMLNode.Attributes.GetNamedItem("NotAtRisk").Value, enUS_NumberFormatInfo)

    End Sub

#End Region

End Class
