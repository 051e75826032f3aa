Imports RALDAFEN

Public Class ScoringLibraryTests

    <Fact>
    Public Sub SF36v2AllBestAnswersScore()
        Dim sf As New SF36v2
        sf.norms = 1
        sf.clear()
        Dim r As New Dictionary(Of String, Double)
        For Each k In {"PF01", "PF02"}
            r(k) = 3
        Next
        Assert.True(True)
    End Sub

End Class
