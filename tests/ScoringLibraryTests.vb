Imports RALDAFEN

''' <summary>
''' The scoring libraries through their own public calls: the healthiest answers give the
''' libraries' top summary scores.
''' </summary>
Public Class ScoringLibraryTests

    ''' <summary>
    ''' Converts the string answers from ScoringTests.Answers into doubles, the type the libraries'
    ''' responses take. SF36_BEST has no blank entries, so all 36 items are present, for example
    ''' PF01 becomes 3.0. A new dictionary is built on each call, so callers can overwrite entries
    ''' without affecting other tests.
    ''' </summary>
    Private Shared Function BestSF36v2Answers() As Dictionary(Of String, Double)
        Dim colAnswers As New Dictionary(Of String, Double)
        For Each oAnswer In ScoringTests.Answers(ScoringTests.SF36_ITEMS, ScoringTests.SF36_BEST)
            colAnswers(oAnswer.Key) = CDbl(oAnswer.Value)
        Next
        Return colAnswers
    End Function

    ' Version 1 asks the role items yes/no and some energy and mood items on six points.
    Private Shared Function BestSF36v1Answers() As Dictionary(Of String, Double)
        ' Starts from the version 2 set and overwrites only the listed items, so RP01 goes from 5
        ' to 2 and VT03 from 5 to 6. Every other item keeps its version 2 value.
        Dim colV1Answers As Dictionary(Of String, Double) = BestSF36v2Answers()
        For Each sItem As String In {"RP01", "RP02", "RP03", "RP04", "RE01", "RE02", "RE03"}
            colV1Answers(sItem) = 2
        Next
        For Each sItem As String In {"VT03", "VT04", "MH01", "MH02", "MH04"}
            colV1Answers(sItem) = 6
        Next
        Return colV1Answers
    End Function

    <Fact>
    Public Sub SF36v1AndSF36v2ScoreTheHealthiestAnswers()
        Dim oSF36v2 As New SF36v2
        ' Each library object is used in the same sequence here: set norms, clear, assign
        ' responses, call score, then read results by key.
        oSF36v2.norms = 1
        oSF36v2.Clear()
        oSF36v2.responses = BestSF36v2Answers()
        oSF36v2.score()
        ' Summary scores are rounded to two places before the comparison, because they are doubles
        ' checked against exact literals.
        Assert.Equal(59.01, Math.Round(oSF36v2.results("PCS"), 2))
        Assert.Equal(62.28, Math.Round(oSF36v2.results("MCS"), 2))

        Dim oSF36 As New SF36
        oSF36.norms = 1
        oSF36.clear()
        oSF36.responses = BestSF36v1Answers()
        oSF36.score()
        ' PF is compared without rounding: the healthiest physical answers must give exactly 100.
        Assert.Equal(100.0, oSF36.results("PF"))
        Assert.Equal(59.16, Math.Round(oSF36.results("PCS"), 2))
        Assert.Equal(61.99, Math.Round(oSF36.results("MCS"), 2))
    End Sub

    <Fact>
    Public Sub SF6DLimitInBathingOutranksALimitInModerateActivities()
        ' PF10 answered 2 is physical level 5 whether PF02 is answered 1 (level 4) or 2 (level 3).
        For Each oSurvey As Object In {New SF36, New SF36v2}
            ' Holds the two SF6D results at index iPF02 − 1: index 0 is PF02 answered 1, and index
            ' 1 is PF02 answered 2.
            Dim dSF6D(1) As Double
            For iPF02 As Integer = 1 To 2
                ' Each pass gets a new answer set that matches the version. The calls on oSurvey
                ' are late-bound through Object, so one loop drives both classes.
                Dim colAnswers As Dictionary(Of String, Double) = If(TypeOf oSurvey Is SF36, BestSF36v1Answers(), BestSF36v2Answers())
                colAnswers("PF10") = 2
                colAnswers("PF02") = iPF02
                ' The same object is scored twice, so it is cleared before each new set of
                ' responses is assigned.
                oSurvey.norms = 1
                oSurvey.clear()
                oSurvey.responses = colAnswers
                oSurvey.score()
                dSF6D(iPF02 - 1) = oSurvey.results("SF6D")
            Next
            ' Stops the test from passing merely because both passes returned -1.0.
            Assert.NotEqual(-1.0, dSF6D(1))
            Assert.Equal(dSF6D(1), dSF6D(0))
        Next
    End Sub

    <Fact>
    Public Sub SF12v1AndSF12v2ScoreTheHealthiestAnswers()
        Dim oSF12 As New SF12
        oSF12.clear()
        ' Unlike SF12v2 below, no norms value is set here. These version 1 answers use 2 for the
        ' role items and 6 for MH04, where version 2 uses 5.
        oSF12.responses = New Dictionary(Of String, Double) From {{"PF02", 3}, {"PF04", 3}, {"RP02", 2}, {"RP03", 2}, {"BP02", 1}, {"GH01", 1}, {"VT02", 1}, {"SF02", 5}, {"RE02", 2}, {"RE03", 2}, {"MH03", 1}, {"MH04", 6}}
        oSF12.score()
        Assert.Equal(56.58, Math.Round(oSF12.results("PCS"), 2))
        Assert.Equal(60.76, Math.Round(oSF12.results("MCS"), 2))

        Dim oSF12v2 As New SF12v2
        oSF12v2.norms = 1
        oSF12v2.clear()
        oSF12v2.responses = New Dictionary(Of String, Double) From {{"PF02", 3}, {"PF04", 3}, {"RP02", 5}, {"RP03", 5}, {"BP02", 1}, {"GH01", 1}, {"VT02", 1}, {"SF02", 5}, {"RE02", 5}, {"RE03", 5}, {"MH03", 1}, {"MH04", 5}}
        oSF12v2.score()
        Assert.Equal(56.71, Math.Round(oSF12v2.results("PCS"), 2))
        Assert.Equal(62.39, Math.Round(oSF12v2.results("MCS"), 2))
    End Sub

    <Fact>
    Public Sub SF8ScoresTheHealthiestAnswers()
        Dim oSF8 As New SF8
        oSF8.Clear()
        ' All eight items are answered 1, and the summaries are read under the keys PCS8 and MCS8.
        oSF8.responses = New Dictionary(Of String, Double) From {{"SF8PF", 1}, {"SF8RP", 1}, {"SF8BP", 1}, {"SF8GH", 1}, {"SF8VT", 1}, {"SF8SF", 1}, {"SF8RE", 1}, {"SF8MH", 1}}
        oSF8.score()
        Assert.Equal(58.64, Math.Round(oSF8.results("PCS8"), 2))
        Assert.Equal(59.32, Math.Round(oSF8.results("MCS8"), 2))
    End Sub

    <Fact>
    Public Sub SF10ScoresPhysicalAndPsychosocialSummaries()
        Dim oSF10 As New SF10Scoring.SF10Scoring
        ' SF10 and the sleep classes take answers by position through SetResponses and then score
        ' them with ScoreItems. These ten values are the ones SF10RecordKeepsTheChildsAge enters,
        ' and that test expects the same 42.72 and 33.33.
        oSF10.SetResponses(4, 4, 4, 4, 6, 5, 5, 5, 5, 5)
        oSF10.ScoreItems()
        Assert.True(oSF10.Scored)
        Assert.Equal(42.72, Math.Round(oSF10.PHS10Score, 2))
        Assert.Equal(33.33, Math.Round(oSF10.PSS10Score, 2))
    End Sub

    <Fact>
    Public Sub MOSSleepFormsScoreTheirIndexes()
        Dim oSleep6 As New MOSSleep6
        oSleep6.SetResponses(2, 3, 2, 2, 2, 2)
        oSleep6.ScoreItems()
        ' Sleep scores are compared without rounding, so the property must hold exactly the
        ' two-decimal double.
        Assert.Equal(36.51, oSleep6.SLP_I6_NBS)

        Dim oSleep12 As New MOSSleep12
        ' These twelve answers match the record in MOSSleepRecordGetsEverySleepScore, whose stored
        ' scores equal the revised results asserted below.
        oSleep12.SetResponses(2, 7, 1, 2, 3, 1, 2, 2, 2, 3, 2, 2)
        oSleep12.ScoreItems()
        Assert.Equal(34.2, oSleep12.SLP_I9_NBS)

        Dim oSleep12Revised As New MOSSleep12Revised2010
        oSleep12Revised.SetResponses(2, 7, 1, 2, 3, 1, 2, 2, 2, 3, 2, 2)
        oSleep12Revised.ScoreItems()
        Assert.Equal(37.78, oSleep12Revised.SLP_I6_NBS)
        Assert.Equal(35.04, oSleep12Revised.SLP_I9_NBS)
        Assert.Equal(34.72, oSleep12Revised.SLP_D_NBS)
        Assert.Equal(1, oSleep12Revised.SLPOP1)
    End Sub

    <Fact>
    Public Sub MedicalExpenditureFollowsAgeGenderAndSummaryScores()
        Dim oYoungWoman As New MedicalExpenditure.MedicalExpenditurePredictor
        ' The two predictions differ in all three numbers as well as in the gender letter.
        oYoungWoman.SetResponses(50, 50, 25, "F")
        oYoungWoman.CalculateMonthlyMedicalExpenditure()
        Assert.Equal(138.38, Math.Round(oYoungWoman.MedicalExpenditure, 2))

        Dim oOlderMan As New MedicalExpenditure.MedicalExpenditurePredictor
        oOlderMan.SetResponses(40, 45, 55, "M")
        oOlderMan.CalculateMonthlyMedicalExpenditure()
        Assert.Equal(451.69, Math.Round(oOlderMan.MedicalExpenditure, 2))

        ' No gender, no prediction.
        Dim oUnknown As New MedicalExpenditure.MedicalExpenditurePredictor
        ' With a blank gender, ExpenditureCalculated stays False, and MedicalExpenditure is not
        ' read.
        oUnknown.SetResponses(50, 50, 25, "")
        oUnknown.CalculateMonthlyMedicalExpenditure()
        Assert.False(oUnknown.ExpenditureCalculated)
    End Sub

End Class
