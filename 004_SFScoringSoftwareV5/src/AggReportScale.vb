''' <summary>
''' One scale of an aggregate report: the mean of its scores and the norm it is compared with.
''' The scores are kept by an AggReportAgeGroup and the norm is looked up the way
''' AggReportBetterSameWorse does it. Without LoadScale the norm stays Double.MinValue.
''' </summary>
Public Class AggReportScale

    Private _Scores As New AggReportAgeGroup
    Private _Norm As Double = Double.MinValue

    Public ReadOnly Property Norm() As Double
        Get
            Return _Norm
        End Get
    End Property

    Public ReadOnly Property AverageScore() As Double
        Get
            Return _Scores.AverageScore
        End Get
    End Property

    ''' <summary>
    ''' Double.MinValue marks a missing score and is skipped.
    ''' </summary>
    Public Sub AddScore(ByVal Score As Double)
        _Scores.AddScore(Score)
    End Sub

    ''' <summary>
    ''' Loads the norm of the scale for the group "Overall", "Male" or "Female".
    ''' </summary>
    Public Sub LoadScale(ByVal ScaleName As String, ByVal GroupItem As String)
        Dim oBetterSameWorse As New AggReportBetterSameWorse
        oBetterSameWorse.LoadScale(ScaleName, GroupItem)
        _Norm = oBetterSameWorse.Norm
    End Sub

End Class
