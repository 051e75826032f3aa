Imports PainImpactScoring

Public Class PainImpactScoringTests

    ''' <summary>
    ''' Sets the six answers, scores them and returns the scorer so the test can read its results.
    ''' </summary>
    Private Function Score(ByVal f1 As Integer, ByVal f2 As Integer, ByVal f3 As Integer, _
                           ByVal f4 As Integer, ByVal f5 As Integer, ByVal f6 As Integer) As PainImpactScoring.PainImpactScoring
        Dim piq As New PainImpactScoring.PainImpactScoring
        piq.SetResponses(f1, f2, f3, f4, f5, f6)
        piq.ScoreItems()
        Return piq
    End Function

    <Fact>
    Public Sub PIQ6MorePainImpactScoresHigher()
        Dim mild = Score(2, 2, 2, 2, 2, 2)
        Dim worse = Score(4, 3, 3, 3, 3, 3)
        Assert.Equal(52.0, mild.PainImpactSumScore)
        ' Raw answer totals of 12 and 19 give sum scores of 52 and 60.
        Assert.Equal(60.0, worse.PainImpactSumScore)
        Assert.Equal(52.36, mild.PainImpactWMLScore, 2)
        Assert.Equal(60.86, worse.PainImpactWMLScore, 2)
    End Sub

    <Fact>
    Public Sub PIQ6OutOfRangeAnswerCountsAsMissing()
        ' An answer of 0 is below the range, and the sum score comes back as -1.
        Assert.Equal(-1.0, Score(1, 1, 1, 1, 1, 0).PainImpactSumScore)
    End Sub

End Class
