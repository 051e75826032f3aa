''' <summary>
''' Scores six pain items: SetResponses stores the raw answers, then ScoreItems recodes each one
''' through its own lookup table, sums the recoded values, and gets a weighted maximum likelihood
''' estimate from only the items that recoded validly. That estimate is rescaled to a mean-50,
''' standard-deviation-10 metric. The response, recoded and score fields are shared state filled in
''' that order, so the read-only properties reflect the latest ScoreItems call. Unanswered or
''' out-of-range responses become the ITEM_INVALID sentinel rather than raising errors. The estimate
''' comes from wml_estimate, which receives parallel arrays of zero-based responses, category
''' counts, slopes and one packed threshold array.
''' </summary>
Public Class PainImpactScoring

    Implements iPainImpactScoring


    'Constants
    Const CANNOT_COMPUTE As Double = -32767.0
    ''' <summary>
    ''' Sentinel -1 marks four things: an unset or out-of-range response, an invalid recoded item, a
    ''' sum that could not be formed, and a WML result that could not be formed. Recoded items and
    ''' scores are Double, so comparisons against it rely on -1 widening to -1.0.
    ''' </summary>
    Const ITEM_INVALID As Integer = -1

    'Private variables
    Private piFPain1_Response As Integer = ITEM_INVALID
    Private piFPain2_Response As Integer = ITEM_INVALID
    Private piFPain3_Response As Integer = ITEM_INVALID
    Private piFPain4_Response As Integer = ITEM_INVALID
    Private piFPain5_Response As Integer = ITEM_INVALID
    Private piFPain6_Response As Integer = ITEM_INVALID

    ''' <summary>
    ''' Filled only by RecodeItems. Before the first ScoreItems they hold 0, which is neither a
    ''' valid recoded value (the smallest is 5) nor ITEM_INVALID.
    ''' </summary>
    Private piFPain1_Recoded As Double
    Private piFPain2_Recoded As Double
    Private piFPain3_Recoded As Double
    Private piFPain4_Recoded As Double
    Private piFPain5_Recoded As Double
    Private piFPain6_Recoded As Double

    ''' <summary>
    ''' Stays 0 until ScoreItems runs. Afterwards it holds a value from 40 (every item answered 1)
    ''' to 78 (every item at its top category), or -1 when any item is invalid.
    ''' </summary>
    Private pdPainImpactSumScore As Double = 0
    ''' <summary>
    ''' After ScoreItems this holds the rescaled estimate (raw × 10 + 50), or -1 when no item
    ''' recoded validly.
    ''' </summary>
    Private pdPainImpactWMLScore As Double = 0
    Private pdPainImpactEAPScore As Double

    ''' <summary>
    ''' ScoreItems sets this even when both scores come out invalid, and SetResponses does not clear
    ''' it.
    ''' </summary>
    Private pbScored As Boolean
    Private pbResponsesSet As Boolean

    'Public methods
    Public ReadOnly Property FPain1_Response() As Integer Implements iPainImpactScoring.FPain1_Response
        Get
            Return piFPain1_Response
        End Get
    End Property

    Public ReadOnly Property FPain2_Response() As Integer Implements iPainImpactScoring.FPain2_Response
        Get
            Return piFPain2_Response
        End Get
    End Property

    Public ReadOnly Property FPain3_Response() As Integer Implements iPainImpactScoring.FPain3_Response
        Get
            Return piFPain3_Response
        End Get
    End Property

    Public ReadOnly Property FPain4_Response() As Integer Implements iPainImpactScoring.FPain4_Response
        Get
            Return piFPain4_Response
        End Get
    End Property

    Public ReadOnly Property FPain5_Response() As Integer Implements iPainImpactScoring.FPain5_Response
        Get
            Return piFPain5_Response
        End Get
    End Property

    Public ReadOnly Property FPain6_Response() As Integer Implements iPainImpactScoring.FPain6_Response
        Get
            Return piFPain6_Response
        End Get
    End Property

    Public ReadOnly Property FPain1_Recoded() As Double Implements iPainImpactScoring.FPain1_Recoded
        Get
            Return piFPain1_Recoded
        End Get
    End Property

    Public ReadOnly Property FPain2_Recoded() As Double Implements iPainImpactScoring.FPain2_Recoded
        Get
            Return piFPain2_Recoded
        End Get
    End Property

    Public ReadOnly Property FPain3_Recoded() As Double Implements iPainImpactScoring.FPain3_Recoded
        Get
            Return piFPain3_Recoded
        End Get
    End Property

    Public ReadOnly Property FPain4_Recoded() As Double Implements iPainImpactScoring.FPain4_Recoded
        Get
            Return piFPain4_Recoded
        End Get
    End Property

    Public ReadOnly Property FPain5_Recoded() As Double Implements iPainImpactScoring.FPain5_Recoded
        Get
            Return piFPain5_Recoded
        End Get
    End Property

    Public ReadOnly Property FPain6_Recoded() As Double Implements iPainImpactScoring.FPain6_Recoded
        Get
            Return piFPain6_Recoded
        End Get
    End Property

    Public ReadOnly Property PainImpactSumScore() As Double Implements iPainImpactScoring.PainImpactSumScore
        Get
            Return pdPainImpactSumScore
        End Get
    End Property

    Public ReadOnly Property PainImpactWMLScore() As Double Implements iPainImpactScoring.PainImpactWMLScore
        Get
            Return pdPainImpactWMLScore
        End Get
    End Property

    Public ReadOnly Property Scored() As Boolean Implements iPainImpactScoring.Scored
        Get
            Return pbScored
        End Get
    End Property

    Public ReadOnly Property ResponsesSet() As Boolean Implements iPainImpactScoring.ResponsesSet
        Get
            Return pbResponsesSet
        End Get
    End Property

    Public Sub SetResponses(ByVal FPain1 As Integer, ByVal FPain2 As Integer, ByVal FPain3 As Integer, _
                            ByVal FPain4 As Integer, ByVal FPain5 As Integer, ByVal FPain6 As Integer) _
                            Implements iPainImpactScoring.SetResponses
        ' Values are stored as given, with no range checks. An out-of-range value only shows up
        ' later as an ITEM_INVALID recoded item. Earlier scores and the Scored flag stay unchanged
        ' until ScoreItems runs again.
        piFPain1_Response = FPain1
        piFPain2_Response = FPain2
        piFPain3_Response = FPain3
        piFPain4_Response = FPain4
        piFPain5_Response = FPain5
        piFPain6_Response = FPain6
        pbResponsesSet = True
    End Sub

    ''' <summary>
    ''' Can be called before SetResponses. In that case every response is still -1, every item
    ''' recodes invalid, and both scores become -1.
    ''' </summary>
    Public Sub ScoreItems() Implements iPainImpactScoring.ScoreItems
        Dim dRawScore As Double

        ' Must come first because both score calculations read the recoded fields. Without it they
        ' would see the values from an earlier pass or the initial zeros.
        Call RecodeItems()

        pdPainImpactSumScore = CalculateSummationScore()
        dRawScore = CalculateWMLScore()
        ' The raw estimate is rescaled only when at least one item was usable. Otherwise the
        ' stored WML score is ITEM_INVALID, not CANNOT_COMPUTE.
        If dRawScore <> ITEM_INVALID Then
            pdPainImpactWMLScore = CalculateNormBasedScore(dRawScore)
        Else
            pdPainImpactWMLScore = ITEM_INVALID
        End If
        pbScored = True

    End Sub
    'Private methods
    Private Sub RecodeItems()

        ' Each item has its own table. Item 1 accepts 1 to 6 and items 2 to 6 accept 1 to 5;
        ' anything else, including the initial -1, becomes ITEM_INVALID. For example, item 3
        ' answered 4 recodes to 12, while item 3 answered 6 is invalid.
        Select Case piFPain1_Response
            Case 1
                piFPain1_Recoded = 5
            Case 2
                piFPain1_Recoded = 8
            Case 3
                piFPain1_Recoded = 9
            Case 4
                piFPain1_Recoded = 10
            Case 5
                piFPain1_Recoded = 11
            Case 6
                piFPain1_Recoded = 12
            Case Else
                piFPain1_Recoded = ITEM_INVALID
        End Select

        Select Case piFPain2_Response
            Case 1
                piFPain2_Recoded = 7
            Case 2
                piFPain2_Recoded = 9
            Case 3
                piFPain2_Recoded = 10
            Case 4
                piFPain2_Recoded = 12
            Case 5
                piFPain2_Recoded = 13
            Case Else
                piFPain2_Recoded = ITEM_INVALID
        End Select

        Select Case piFPain3_Response
            Case 1
                piFPain3_Recoded = 6
            Case 2
                piFPain3_Recoded = 8
            Case 3
                piFPain3_Recoded = 10
            Case 4
                piFPain3_Recoded = 12
            Case 5
                piFPain3_Recoded = 14
            Case Else
                piFPain3_Recoded = ITEM_INVALID
        End Select

        Select Case piFPain4_Response
            Case 1
                piFPain4_Recoded = 7
            Case 2
                piFPain4_Recoded = 9
            Case 3
                piFPain4_Recoded = 10
            Case 4
                piFPain4_Recoded = 12
            Case 5
                piFPain4_Recoded = 14
            Case Else
                piFPain4_Recoded = ITEM_INVALID
        End Select

        Select Case piFPain5_Response
            Case 1
                piFPain5_Recoded = 7
            Case 2
                piFPain5_Recoded = 9
            Case 3
                piFPain5_Recoded = 10
            Case 4
                piFPain5_Recoded = 11
            Case 5
                piFPain5_Recoded = 13
            Case Else
                piFPain5_Recoded = ITEM_INVALID
        End Select

        Select Case piFPain6_Response
            Case 1
                piFPain6_Recoded = 8
            Case 2
                piFPain6_Recoded = 9
            Case 3
                piFPain6_Recoded = 10
            Case 4
                piFPain6_Recoded = 11
            Case 5
                piFPain6_Recoded = 12
            Case Else
                piFPain6_Recoded = ITEM_INVALID
        End Select

    End Sub

    Private Function bCanScore(ByVal pdRawScore As Double) As Boolean

        'Requires: pdRawScore:  Raw Score
        'Effects:  Returns true if the pdRawScore does not equal ITEM_INVALID (indicating that the response is valid) 
        '          and can therefore be scored, or false if the item is considered invalid.
        '
        If pdRawScore <> ITEM_INVALID Then
            bCanScore = True
        Else
            bCanScore = False
        End If

    End Function

    Private Function CalculateNormBasedScore(ByVal pdZScore As Double) As Double

        'Effects: Calculates the Norm Based Score (on a IRT Metric with mean of 50 and standard deviation of 10).
        'Returns CANNOT_COMPUTE if the calculation fails.

        Try
            ' For example, a raw value of 0.5 becomes 55 and -1.2 becomes 38.
            CalculateNormBasedScore = (pdZScore * 10) + 50
        Catch
            CalculateNormBasedScore = CANNOT_COMPUTE
        End Try

    End Function

    Private Function CalculateSummationScore() As Double

        'Requires: All items are non-NULL. 
        'Effects: Returns the sum of recoded item responses, or ITEM_INVALID if all responses are not valid.

        CalculateSummationScore = ITEM_INVALID
        ' All six recoded items must be valid, so one missing answer makes the whole sum -1,
        ' unlike CalculateWMLScore, which uses whatever subset is valid. And is used rather than
        ' AndAlso, so every comparison is evaluated.
        If piFPain1_Recoded <> ITEM_INVALID And piFPain2_Recoded <> ITEM_INVALID And piFPain3_Recoded <> ITEM_INVALID _
            And piFPain4_Recoded <> ITEM_INVALID And piFPain5_Recoded <> ITEM_INVALID And piFPain6_Recoded <> ITEM_INVALID Then
            ' Example: responses 1, 2, 3, 4, 5, 5 recode to 5, 9, 10, 12, 13, 12 and sum to 61.
            CalculateSummationScore = piFPain1_Recoded + piFPain2_Recoded + piFPain3_Recoded + piFPain4_Recoded + piFPain5_Recoded + piFPain6_Recoded
        End If

    End Function

    ''' <summary>
    ''' Each valid item is appended in item order to four structures: its zero-based response, its
    ''' category count, its slope in Alpha, and its thresholds at the end of the flat Beta array.
    ''' Each item's category count is one more than the number of consecutive Beta entries that
    ''' belong to it. This lets the groups be told apart when earlier items were skipped.
    ''' </summary>
    Private Function CalculateWMLScore() As Double

        'Returns the Weighted Maximum Likelihood Estimate using only the items that were answered,
        'or ITEM_INVALID if no item was answered.
        Dim iNumRespCats() As Integer
        Dim iScoredResp() As Integer
        Dim Alpha() As Double
        Dim Beta() As Double
        Dim dRawScore As Double
        Dim iNumItems As Integer = 0
        Dim iUpper As Integer = 0

        ' Item 1 has six categories and so five thresholds; every other item has five categories
        ' and four thresholds.
        If piFPain1_Recoded <> ITEM_INVALID Then
            iNumItems = iNumItems + 1
            ' ReDim Preserve grows each array by one slot and keeps earlier entries. The array is
            ' created on the first valid item.
            ReDim Preserve iScoredResp(iNumItems - 1)
            ReDim Preserve iNumRespCats(iNumItems - 1)
            ReDim Preserve Alpha(iNumItems - 1)
            ' The raw response is shifted to zero-based, so answer 1 becomes category 0 and answer
            ' 6 becomes 5.
            iScoredResp(iNumItems - 1) = piFPain1_Response - 1
            iNumRespCats(iNumItems - 1) = 6
            Alpha(iNumItems - 1) = 2.85284
            ' Example: with item 1 valid, iUpper is -1 and Beta becomes indexes 0 to 4; item 2
            ' then sees iUpper 4 and writes 5 to 8. If item 1 is invalid, item 2's thresholds
            ' start at index 0 instead.
            iUpper = GetDoubleArrayLengthZeroBased(Beta)
            ReDim Preserve Beta(iUpper + 5)
            Beta(iUpper + 1) = -0.89313
            Beta(iUpper + 2) = 0.2556
            Beta(iUpper + 3) = 0.58015
            Beta(iUpper + 4) = 1.6998
            Beta(iUpper + 5) = 2.60491
        End If

        If piFPain2_Recoded <> ITEM_INVALID Then
            iNumItems = iNumItems + 1
            ReDim Preserve iScoredResp(iNumItems - 1)
            ReDim Preserve iNumRespCats(iNumItems - 1)
            ReDim Preserve Alpha(iNumItems - 1)
            iScoredResp(iNumItems - 1) = piFPain2_Response - 1
            iNumRespCats(iNumItems - 1) = 5
            Alpha(iNumItems - 1) = 4.07131
            iUpper = GetDoubleArrayLengthZeroBased(Beta)
            ReDim Preserve Beta(iUpper + 4)
            Beta(iUpper + 1) = 0.1535
            Beta(iUpper + 2) = 1.00127
            Beta(iUpper + 3) = 1.50193
            Beta(iUpper + 4) = 2.4297
        End If

        If piFPain3_Recoded <> ITEM_INVALID Then
            iNumItems = iNumItems + 1
            ReDim Preserve iScoredResp(iNumItems - 1)
            ReDim Preserve iNumRespCats(iNumItems - 1)
            ReDim Preserve Alpha(iNumItems - 1)
            iScoredResp(iNumItems - 1) = piFPain3_Response - 1
            iNumRespCats(iNumItems - 1) = 5
            Alpha(iNumItems - 1) = 5.47601
            iUpper = GetDoubleArrayLengthZeroBased(Beta)
            ReDim Preserve Beta(iUpper + 4)
            Beta(iUpper + 1) = -0.22753
            Beta(iUpper + 2) = 0.49921
            Beta(iUpper + 3) = 1.42818
            Beta(iUpper + 4) = 2.29237
        End If

        If piFPain4_Recoded <> ITEM_INVALID Then
            iNumItems = iNumItems + 1
            ReDim Preserve iScoredResp(iNumItems - 1)
            ReDim Preserve iNumRespCats(iNumItems - 1)
            ReDim Preserve Alpha(iNumItems - 1)
            iScoredResp(iNumItems - 1) = piFPain4_Response - 1
            iNumRespCats(iNumItems - 1) = 5
            Alpha(iNumItems - 1) = 4.94885
            iUpper = GetDoubleArrayLengthZeroBased(Beta)
            ReDim Preserve Beta(iUpper + 4)
            Beta(iUpper + 1) = 0.00383
            Beta(iUpper + 2) = 0.57929
            Beta(iUpper + 3) = 1.46308
            Beta(iUpper + 4) = 2.31196
        End If

        If piFPain5_Recoded <> ITEM_INVALID Then
            iNumItems = iNumItems + 1
            ReDim Preserve iScoredResp(iNumItems - 1)
            ReDim Preserve iNumRespCats(iNumItems - 1)
            ReDim Preserve Alpha(iNumItems - 1)
            iScoredResp(iNumItems - 1) = piFPain5_Response - 1
            iNumRespCats(iNumItems - 1) = 5
            Alpha(iNumItems - 1) = 3.71703
            iUpper = GetDoubleArrayLengthZeroBased(Beta)
            ReDim Preserve Beta(iUpper + 4)
            Beta(iUpper + 1) = -0.15406
            Beta(iUpper + 2) = 0.47766
            Beta(iUpper + 3) = 1.3779
            Beta(iUpper + 4) = 2.20186
        End If

        If piFPain6_Recoded <> ITEM_INVALID Then
            iNumItems = iNumItems + 1
            ReDim Preserve iScoredResp(iNumItems - 1)
            ReDim Preserve iNumRespCats(iNumItems - 1)
            ReDim Preserve Alpha(iNumItems - 1)
            iScoredResp(iNumItems - 1) = piFPain6_Response - 1
            iNumRespCats(iNumItems - 1) = 5
            Alpha(iNumItems - 1) = 2.10584
            iUpper = GetDoubleArrayLengthZeroBased(Beta)
            ReDim Preserve Beta(iUpper + 4)
            Beta(iUpper + 1) = 0.155
            Beta(iUpper + 2) = 0.53295
            Beta(iUpper + 3) = 1.48961
            Beta(iUpper + 4) = 2.57328
        End If

        ' With no valid item the arrays are still Nothing, so the native call is skipped.
        If iNumItems > 0 Then
            ' The -10, 10 and 0 arguments are the same on every call. iNumItems equals the length
            ' of iScoredResp, iNumRespCats and Alpha.
            dRawScore = wml_estimate(-10.0, 10.0, 0.0, iScoredResp, iNumRespCats, Alpha, Beta, iNumItems)
        Else
            dRawScore = ITEM_INVALID
        End If
        CalculateWMLScore = dRawScore

    End Function

    Private Function GetIntArrayLengthZeroBased(ByVal arrayToCheck() As Integer) As Integer

        'Returns the upper bound of the array, or -1 if the array is Nothing.
        Dim iLength As Integer = 0
        If arrayToCheck IsNot Nothing Then
            iLength = arrayToCheck.Length
        End If
        iLength = iLength - 1
        GetIntArrayLengthZeroBased = iLength

    End Function

    ''' <summary>
    ''' A Nothing array yields -1, so iUpper + 1 is 0 for the first appended item and the append
    ''' code needs no special first case.
    ''' </summary>
    Private Function GetDoubleArrayLengthZeroBased(ByVal arrayToCheck() As Double) As Integer

        'Returns the upper bound of the array, or -1 if the array is Nothing.
        Dim iLength As Integer = 0
        If arrayToCheck IsNot Nothing Then
            iLength = arrayToCheck.Length
        End If
        iLength = iLength - 1
        GetDoubleArrayLengthZeroBased = iLength

    End Function

    ''' <summary>
    ''' All six items are sent in fixed-size arrays, whether or not they recoded validly. The Beta
    ''' contents match what CalculateWMLScore assembles when all six items are valid.
    ''' </summary>
    Private Function CaluculateWMLScore_OLD() As Double

        'Returns the Weighted Maximum Likelihood Estimate
        ' 
        ' *********** ITEM CALIBRATION PARAMETERS ***********
        '
        '   1 Parameter Logistic Model:
        '       -Number of Response Categories = 2
        '       -Number of Thresholds = 1
        '       -Slopes = 1.0
        '
        '   Graded Response Model:
        '       -Number of Thresholds = # of Response Categories - 1
        '       -Slopes are unrestricted
        '  
        '*******************************************************************************
        'The following are the actual calibrations for the final administration:
        ' # Resp. Cats.
        Dim iPrevRespCat(5) As Integer
        Dim iScoredResp(5) As Integer
        Dim Alpha(5) As Double
        Dim Beta(24) As Double
        Dim dRawScore As Double
        Dim iCounter As Integer
        ' Difficulty and Discrimination Parameters for Logistic Model
        '
        System.Array.Clear(iScoredResp, 0, 6)
        iScoredResp(0) = piFPain1_Response - 1
        iScoredResp(1) = piFPain2_Response - 1
        iScoredResp(2) = piFPain3_Response - 1
        iScoredResp(3) = piFPain4_Response - 1
        iScoredResp(4) = piFPain5_Response - 1
        iScoredResp(5) = piFPain6_Response - 1

        'item discrimination
        System.Array.Clear(Alpha, 0, 6)
        Alpha(0) = 2.85284
        Alpha(1) = 4.07131
        Alpha(2) = 5.47601
        Alpha(3) = 4.94885
        Alpha(4) = 3.71703
        Alpha(5) = 2.10584

        'item threshholds
        System.Array.Clear(Beta, 0, 25)
        Beta(0) = -0.89313
        Beta(1) = 0.2556
        Beta(2) = 0.58015
        Beta(3) = 1.6998
        Beta(4) = 2.60491
        Beta(5) = 0.1535
        Beta(6) = 1.00127
        Beta(7) = 1.50193
        Beta(8) = 2.4297
        Beta(9) = -0.22753
        Beta(10) = 0.49921
        Beta(11) = 1.42818
        Beta(12) = 2.29237
        Beta(13) = 0.00383
        Beta(14) = 0.57929
        Beta(15) = 1.46308
        Beta(16) = 2.31196
        Beta(17) = -0.15406
        Beta(18) = 0.47766
        Beta(19) = 1.3779
        Beta(20) = 2.20186
        Beta(21) = 0.155
        Beta(22) = 0.53295
        Beta(23) = 1.48961
        Beta(24) = 2.57328

        System.Array.Clear(iPrevRespCat, 0, 6)

        ' Category counts: item 1 gets 6 and the rest get 5, matching the threshold groups of five
        ' and then four in Beta.
        For iCounter = 0 To 5
            Select Case iCounter
                Case 0 To 0
                    iPrevRespCat(iCounter) = 6

                Case Else
                    iPrevRespCat(iCounter) = 5

            End Select
        Next

        dRawScore = wml_estimate(-10.0, 10.0, 0.0, iScoredResp, iPrevRespCat, Alpha, Beta, 6)
        CaluculateWMLScore_OLD = dRawScore

    End Function

End Class
