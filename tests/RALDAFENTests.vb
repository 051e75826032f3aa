Imports RALDAFEN

Public Class RALDAFENTests

    ''' <summary>
    ''' The complete set of keys a response dictionary is filled with. There are 36 of them: HT, ten
    ''' PF, four RP, two BP, five GH, four VT, two SF, three RE and five MH.
    ''' </summary>
    Private Shared ReadOnly SF36Keys As String() = {"HT", "PF01", "PF02", "PF03", "PF04", "PF05", "PF06", "PF07", "PF08", "PF09", "PF10", _
        "RP01", "RP02", "RP03", "RP04", "BP01", "BP02", "GH01", "GH02", "GH03", "GH04", "GH05", _
        "VT01", "VT02", "VT03", "VT04", "SF01", "SF02", "RE01", "RE02", "RE03", "MH01", "MH02", "MH03", "MH04", "MH05"}

    ' Every SF-36 key at -1, the nine PF items PF01-PF09 at pfAnswer; PF10 stays missing.
    Private Function PFResponses(ByVal pfAnswer As Double) As Dictionary(Of String, Double)
        Dim r As New Dictionary(Of String, Double)
        For Each k In SF36Keys
            ' PF10 also starts with "PF", so only the second test keeps it at -1. For example,
            ' PF05 gets pfAnswer, while PF10 and HT get -1.
            r(k) = If(k.StartsWith("PF") And k <> "PF10", pfAnswer, -1)
        Next
        Return r
    End Function

    ''' <summary>
    ''' Each scoring helper follows the same order: set norms and estim_rule, call clear(), assign
    ''' the responses, call score(). It then reads only the PF result.
    ''' </summary>
    Private Function SF36PF(ByVal pfAnswer As Double) As Double
        Dim sf As New SF36
        sf.norms = 1
        sf.estim_rule = 1
        sf.clear()
        sf.responses = PFResponses(pfAnswer)
        sf.score()
        Return sf.results("PF")
    End Function

    ''' <summary>
    ''' Clear and clear are the same call, because Visual Basic ignores case in names. The steps and
    ''' their order match SF36PF.
    ''' </summary>
    Private Function SF36v2PF(ByVal pfAnswer As Double) As Double
        Dim sf As New SF36v2
        sf.norms = 1
        sf.estim_rule = 1
        sf.Clear()
        sf.responses = PFResponses(pfAnswer)
        sf.score()
        Return sf.results("PF")
    End Function

    <Fact>
    Public Sub SF36EstimatesPFWithMissingItem()
        ' The precision argument 2 rounds both values to two decimals before comparing them.
        ' Answering 3 on PF01 to PF09, with PF10 missing, must give 100.01; answering 2 must give
        ' 54.71.
        Assert.Equal(100.01, SF36PF(3), 2)
        Assert.Equal(54.71, SF36PF(2), 2)
    End Sub

    <Fact>
    Public Sub SF36v2EstimatesPFWithMissingItem()
        ' The SF-36 and SF-36v2 scorers must give the same PF values for the same answers.
        Assert.Equal(100.01, SF36v2PF(3), 2)
        Assert.Equal(54.71, SF36v2PF(2), 2)
    End Sub

    <Fact>
    Public Sub SF12MissingItemIsNotFilledFromPreviousItem()
        Dim sf As New SF12
        sf.clear()
        Dim r As New Dictionary(Of String, Double)
        For Each k In {"PF02", "PF04", "RP02", "RP03", "BP02", "GH01", "VT02", "SF02", "RE02", "RE03", "MH03", "MH04"}
            r(k) = 1
        Next
        ' RE02 is overwritten after the loop, so it is the only missing answer among the twelve.
        r("RE02") = -1
        sf.responses = r
        sf.score()
        ' SF6D_R2 must stay at -1 (missing) rather than take a value from the other answers.
        Assert.Equal(-1.0, sf.results("SF6D_R2"))
    End Sub

    <Fact>
    Public Sub SF12PF02OutsideItsThreeAnswersIsScoredAsMissing()
        Dim colPCS As New List(Of Double)
        ' Scores the same answers twice, with PF02 as -1 (missing) and then as 4. Equal PCS values
        ' show that 4 is treated exactly as a missing answer.
        For Each dPF02 As Double In {-1, 4}
            Dim sf As New SF12
            sf.clear()
            sf.responses = New Dictionary(Of String, Double) From {{"PF02", dPF02}, {"PF04", 3}, {"RP02", 2}, {"RP03", 2}, {"BP02", 1}, {"GH01", 1}, {"VT02", 1}, {"SF02", 5}, {"RE02", 2}, {"RE03", 2}, {"MH03", 1}, {"MH04", 6}}
            sf.score()
            colPCS.Add(sf.results("PCS"))
        Next
        Assert.Equal(colPCS(0), colPCS(1))
    End Sub

    <Fact>
    Public Sub SF12v2ItemLeftOutIsScoredAsMissing()
        Dim sf As New SF12v2
        sf.norms = 1
        sf.clear()
        ' RE02 is left out of the dictionary entirely, so eleven keys are set.
        sf.responses = New Dictionary(Of String, Double) From {{"PF02", 3}, {"PF04", 3}, {"RP02", 5}, {"RP03", 5}, {"BP02", 1}, {"GH01", 1}, {"VT02", 1}, {"SF02", 5}, {"RE03", 5}, {"MH03", 1}, {"MH04", 5}}
        sf.score()
        Assert.Equal(100.0, sf.results("PF"))
        ' PF still scores 100 from PF02 and PF04 at 3, while SF6D_R2 is -1 because RE02 is absent.
        Assert.Equal(-1.0, sf.results("SF6D_R2"))
    End Sub

End Class
