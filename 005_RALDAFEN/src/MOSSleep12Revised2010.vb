Option Explicit On
Option Strict On

''' <summary>
''' Scores the 12-item form. Call SetResponses, optionally set estim_rule and recall_period, then
''' ScoreItems, then read the *_NBS and SLPOP1 properties. -1 marks a missing answer or an unscored
''' result throughout. Answers run 1 to 5, except item 2, which is hours per night from 0 to 24.
''' Only the standardized scores are public; the 0 to 100 scores stay private.
''' </summary>
Public Class MOSSleep12Revised2010
    Private pSLEEP1Response As Integer
    Private pSLEEP2Response As Integer
    Private pSLEEP3Response As Integer
    Private pSLEEP4Response As Integer
    Private pSLEEP5Response As Integer
    Private pSLEEP6Response As Integer
    Private pSLEEP7Response As Integer
    Private pSLEEP8Response As Integer
    Private pSLEEP9Response As Integer
    Private pSLEEP10Response As Integer
    Private pSLEEP11Response As Integer
    Private pSLEEP12Response As Integer
    Private pSLEEP1Recoded As Double
    Private pSLEEP2Recoded As Double
    Private pSLEEP3Recoded As Double
    Private pSLEEP4Recoded As Double
    Private pSLEEP5Recoded As Double
    Private pSLEEP6Recoded As Double
    Private pSLEEP7Recoded As Double
    Private pSLEEP8Recoded As Double
    Private pSLEEP9Recoded As Double
    Private pSLEEP10Recoded As Double
    Private pSLEEP11Recoded As Double
    Private pSLEEP12Recoded As Double
    Private pRecall As Integer
    Private pMDERule As Integer
    Private pSLP_DIST As Double
    Private pSLP_SNORE As Double
    Private pSLP_SOB As Double
    Private pSLP_ADQ As Double
    Private pSLP_SM As Double
    Private pSLP_I6 As Double
    Private pSLP_I9 As Double
    Private pSLP_D_NBS As Double
    Private pSLP_SN_NBS As Double
    Private pSLP_SOB_NBS As Double
    Private pSLP_ADQ_NBS As Double
    Private pSLP_SM_NBS As Double
    Private pSLP_I6_NBS As Double
    Private pSLP_I9_NBS As Double
    Private pSLPOP1 As Integer
    Private pScored As Boolean
    Private pResponsesSet As Boolean

    Public ReadOnly Property SLEEP1Response() As Integer
        Get
            Return pSLEEP1Response
        End Get
    End Property
    Public ReadOnly Property SLEEP2Response() As Integer
        Get
            Return pSLEEP2Response
        End Get
    End Property
    Public ReadOnly Property SLEEP3Response() As Integer
        Get
            Return pSLEEP3Response
        End Get
    End Property
    Public ReadOnly Property SLEEP4Response() As Integer
        Get
            Return pSLEEP4Response
        End Get
    End Property
    Public ReadOnly Property SLEEP5Response() As Integer
        Get
            Return pSLEEP5Response
        End Get
    End Property
    Public ReadOnly Property SLEEP6Response() As Integer
        Get
            Return pSLEEP6Response
        End Get
    End Property
    Public ReadOnly Property SLEEP7Response() As Integer
        Get
            Return pSLEEP7Response
        End Get
    End Property
    Public ReadOnly Property SLEEP8Response() As Integer
        Get
            Return pSLEEP8Response
        End Get
    End Property
    Public ReadOnly Property SLEEP9Response() As Integer
        Get
            Return pSLEEP9Response
        End Get
    End Property
    Public ReadOnly Property SLEEP10Response() As Integer
        Get
            Return pSLEEP10Response
        End Get
    End Property
    Public ReadOnly Property SLEEP11Response() As Integer
        Get
            Return pSLEEP11Response
        End Get
    End Property
    Public ReadOnly Property SLEEP12Response() As Integer
        Get
            Return pSLEEP12Response
        End Get
    End Property

    ''' <summary>
    ''' 0 requires every item of a multi-item scale, and 2 accepts roughly half of them (see
    ''' ScoreItems). Any other value is stored as 0 rather than rejected.
    ''' </summary>
    Public Property estim_rule() As Integer
        Get
            Return pMDERule
        End Get
        Set(ByVal value As Integer)
            If (value = 0) Or (value = 2) Then
                pMDERule = value
            Else
                pMDERule = 0
            End If
        End Set
    End Property

    '0 = 4 week recall; 1 = 2 week recall
    Public Property recall_period() As Integer
        Get
            Return pRecall
        End Get
        Set(ByVal value As Integer)
            ' Any value other than 0 or 1 falls back to 0, which selects the 4-week norms, without
            ' raising an error.
            If (value = 0) Or (value = 1) Then
                pRecall = value
            Else
                pRecall = 0
            End If
        End Set
    End Property
    'Neighborhood-based standardized scores
    Public ReadOnly Property SLP_D_NBS() As Double
        Get
            ' Rounding applies to output only; the stored score keeps full precision. Math.Round
            ' without a mode rounds a half to even. An unscored -1 comes back unchanged.
            Return Math.Round(pSLP_D_NBS, 2)
        End Get
    End Property

    Public ReadOnly Property SLP_SN_NBS() As Double
        Get
            Return Math.Round(pSLP_SN_NBS, 2)
        End Get
    End Property

    Public ReadOnly Property SLP_SOB_NBS() As Double
        Get
            Return Math.Round(pSLP_SOB_NBS, 2)
        End Get
    End Property

    Public ReadOnly Property SLP_ADQ_NBS() As Double
        Get
            Return Math.Round(pSLP_ADQ_NBS, 2)
        End Get
    End Property

    Public ReadOnly Property SLP_SM_NBS() As Double
        Get
            Return Math.Round(pSLP_SM_NBS, 2)
        End Get
    End Property

    Public ReadOnly Property SLP_I6_NBS() As Double
        Get
            Return Math.Round(pSLP_I6_NBS, 2)
        End Get
    End Property

    Public ReadOnly Property SLP_I9_NBS() As Double
        Get
            Return Math.Round(pSLP_I9_NBS, 2)
        End Get
    End Property
    ''' <summary>
    ''' 1 when item 2 reports 7 or 8 hours, 0 for any other valid hours, and -1 when item 2 is
    ''' missing or ScoreItems has not run.
    ''' </summary>
    Public ReadOnly Property SLPOP1() As Integer
        Get
            Return pSLPOP1
        End Get
    End Property
    Public ReadOnly Property Scored() As Boolean
        Get
            Return pScored
        End Get
    End Property

    ''' <summary>
    ''' True once SetResponses has been called. ScoreItems does not read it.
    ''' </summary>
    Public ReadOnly Property ResponsesSet() As Boolean
        Get
            Return pResponsesSet
        End Get
    End Property

    ''' <summary>
    ''' Stores the raw answers without checking them. Out-of-range values become -1 only when
    ''' ScoreItems recodes them. Nothing is recomputed here, so new answers show in the scores only
    ''' after the next ScoreItems call.
    ''' </summary>
    Public Sub SetResponses( _
        ByVal SLEEP1 As Integer, _
        ByVal SLEEP2 As Integer, _
        ByVal SLEEP3 As Integer, _
        ByVal SLEEP4 As Integer, _
        ByVal SLEEP5 As Integer, _
        ByVal SLEEP6 As Integer, _
        ByVal SLEEP7 As Integer, _
        ByVal SLEEP8 As Integer, _
        ByVal SLEEP9 As Integer, _
        ByVal SLEEP10 As Integer, _
        ByVal SLEEP11 As Integer, _
        ByVal SLEEP12 As Integer)

        pSLEEP1Response = SLEEP1
        pSLEEP2Response = SLEEP2
        pSLEEP3Response = SLEEP3
        pSLEEP4Response = SLEEP4
        pSLEEP5Response = SLEEP5
        pSLEEP6Response = SLEEP6
        pSLEEP7Response = SLEEP7
        pSLEEP8Response = SLEEP8
        pSLEEP9Response = SLEEP9
        pSLEEP10Response = SLEEP10
        pSLEEP11Response = SLEEP11
        pSLEEP12Response = SLEEP12

        pResponsesSet = True
    End Sub
    ''' <summary>
    ''' Recodes the items, scores each subscale whose answered-item count meets the estim_rule
    ''' minimum, sets SLPOP1, then standardizes with the recall_period norms. All results are reset
    ''' to -1 first, so scales that are not scored read -1. Without SetResponses every item is
    ''' missing and every score stays -1.
    ''' </summary>
    Public Sub ScoreItems()
        Dim BelowMinsboolconsid_DIST, BelowMinsboolconsid_ADQ, BelowMinsboolconsid_SM, _
            BelowMinsboolconsid_I6, BelowMinsboolconsid_I9 As Boolean
        ' The 0 to 100 transform is (mean - 1) * 100 / 4. For example, a mean of 3.5 gives 62.5, 1
        ' gives 0 and 5 gives 100. VB's / always yields a Double, so nothing is truncated. The
        ' result is never below 0, so -1 can only mean "not scored".
        Dim MinResponse As Integer = 1
        Dim MaxResponse As Integer = 5
        Dim nSLEEP_DIST, nSLEEP_ADQ, nSLEEP_SM, nSLEEP_I6, nSLEEP_I9 As Integer

        nSLEEP_DIST = -1
        nSLEEP_ADQ = -1
        nSLEEP_SM = -1
        nSLEEP_I6 = -1
        nSLEEP_I9 = -1

        Dim SLEEP_DIST, SLEEP_ADQ, SLEEP_SM, SLEEP_I6, SLEEP_I9 As Double

        SLEEP_DIST = -1
        SLEEP_ADQ = -1
        SLEEP_SM = -1
        SLEEP_I6 = -1
        SLEEP_I9 = -1

        pSLP_DIST = -1
        pSLP_SNORE = -1
        pSLP_SOB = -1
        pSLP_ADQ = -1
        pSLP_SM = -1
        pSLP_I6 = -1
        pSLP_I9 = -1
        pSLP_D_NBS = -1
        pSLP_SN_NBS = -1
        pSLP_SOB_NBS = -1
        pSLP_ADQ_NBS = -1
        pSLP_SM_NBS = -1
        pSLP_I6_NBS = -1
        pSLP_I9_NBS = -1
        pSLPOP1 = -1

        ' Each flag turns True only when its scale's count reaches the minimum for the current
        ' estim_rule, and only a True flag lets the scale be scored.
        BelowMinsboolconsid_DIST = False
        BelowMinsboolconsid_ADQ = False
        BelowMinsboolconsid_SM = False
        BelowMinsboolconsid_I6 = False
        BelowMinsboolconsid_I9 = False

        'Recode all of the items to the range 1 to 5
        pSLEEP1Recoded = FlipAndRecode(pSLEEP1Response)
        ' Item 2 stays on its 0 to 24 hours scale, unlike the 1 to 5 items. It enters no scale
        ' mean and only sets SLPOP1.
        pSLEEP2Recoded = RecodeHoursPerNight(pSLEEP2Response) 'OPLEEP1
        ' Items 1, 4 and 12 go through FlipAndRecode and the rest through Recode. Both turn
        ' anything outside 1 to 5 into -1, so afterwards each item is either 1 to 5 or -1. The
        ' count and mean helpers read these Recoded fields, so this step has to come first.
        pSLEEP3Recoded = Recode(pSLEEP3Response)
        pSLEEP4Recoded = FlipAndRecode(pSLEEP4Response)
        pSLEEP5Recoded = Recode(pSLEEP5Response)
        pSLEEP6Recoded = Recode(pSLEEP6Response)
        pSLEEP7Recoded = Recode(pSLEEP7Response)
        pSLEEP8Recoded = Recode(pSLEEP8Response)
        pSLEEP9Recoded = Recode(pSLEEP9Response)
        pSLEEP10Recoded = Recode(pSLEEP10Response)
        pSLEEP11Recoded = Recode(pSLEEP11Response)
        pSLEEP12Recoded = FlipAndRecode(pSLEEP12Response)

        'Get the number of items used in the scale's computation
        'for the respondent.
        nSLEEP_DIST = GetSLEEPDN()

        'Check to see if we should score the scale according to the estimation rule
        If pMDERule = 0 Then
            ' Rule 0 needs all 4 DIST items (1, 3, 7, 8); rule 2 needs at least 2.
            If (nSLEEP_DIST >= 4) Then
                BelowMinsboolconsid_DIST = True
            End If
        ElseIf pMDERule = 2 Then
            If (nSLEEP_DIST >= 2) Then
                BelowMinsboolconsid_DIST = True
            End If
        End If
        ' Example: items 1, 3, 7 and 8 recoded as 4, 3, 5 and 2 give a mean of 3.5, which becomes
        ' 62.5. Below the minimum pSLP_DIST is left untouched, which later skips its standardized
        ' score.
        If BelowMinsboolconsid_DIST = True Then
            'The scale is scored if we get here
            'Get the mean of the items used to score the scale for the respondent.
            SLEEP_DIST = GetSLEEPDNMean()

            'Transform the score from a  1 to 5 score  to a 0 to 100 score
            pSLP_DIST = (((SLEEP_DIST - MinResponse) * 100) / (MaxResponse - MinResponse))

        End If

        '---------------------------
        'Calculate SNORE
        '---------------------------
        'SNORE
        If (pSLEEP10Recoded <> -1) Then
            ' SNORE is the single item 10, so no estim_rule minimum applies. It is scored whenever
            ' item 10 is in 1 to 5, and it is not flipped.
            pSLP_SNORE = (((pSLEEP10Recoded - MinResponse) * 100) / (MaxResponse - MinResponse))
        End If
        '---------------------------
        'Calculate SHORT OF BREATH
        '---------------------------
        'SHORT OF BREATH
        If (pSLEEP5Recoded <> -1) Then
            ' SOB is item 5 alone and is not flipped. Item 5 also counts toward I6 and I9.
            pSLP_SOB = (((pSLEEP5Recoded - MinResponse) * 100) / (MaxResponse - MinResponse))
        End If

        '---------------------------
        'Calculate ADEQUACY
        '---------------------------
        'Get the number of items used in the scale's computation for the respondent.
        nSLEEP_ADQ = GetSLEEPAN()
        ' Rule 0 needs both item 4 and item 12; rule 2 needs one of them.
        If pMDERule = 0 Then
            If (nSLEEP_ADQ >= 2) Then
                BelowMinsboolconsid_ADQ = True
            End If
        ElseIf pMDERule = 2 Then
            If (nSLEEP_ADQ >= 1) Then
                BelowMinsboolconsid_ADQ = True
            End If
        End If
        If BelowMinsboolconsid_ADQ = True Then
            'Get the mean of the items used to score the scale for the respondent.
            SLEEP_ADQ = GetSLEEPDAMean()

            'Transform the score from 1 to 5 to 0 to 100 where higher scores indicate better results.
            pSLP_ADQ = (((SLEEP_ADQ - MinResponse) * 100) / (MaxResponse - MinResponse))

        End If

        '---------------------------
        'Calculate SLEEP MEDICATIONS
        '---------------------------
        'Get the number of items used in the scale's computation for the respondent.
        nSLEEP_SM = GetSLEEPSMN()
        ' Rule 0 needs all of items 6, 9 and 11; rule 2 needs two.
        If pMDERule = 0 Then
            If (nSLEEP_SM >= 3) Then
                BelowMinsboolconsid_SM = True
            End If
        ElseIf pMDERule = 2 Then
            If (nSLEEP_SM >= 2) Then
                BelowMinsboolconsid_SM = True
            End If
        End If
        If BelowMinsboolconsid_SM = True Then
            'Get the mean of the items used to score the scale for the respondent.
            SLEEP_SM = GetSLEEPSMNMean()

            'Transform the score from 1 to 5 to 0 to 100 where higher scores indicate better results.
            pSLP_SM = (((SLEEP_SM - MinResponse) * 100) / (MaxResponse - MinResponse))

        End If

        '---------------------------
        'Calculate Quantitative SLEEP-6
        '---------------------------
        'Get the number of items used in the scale's computation for the respondent.
        nSLEEP_I6 = GetSLP6N()
        ' Rule 0 needs all 6 items (4, 5, 7, 8, 9, 12); rule 2 needs 3.
        If pMDERule = 0 Then
            If (nSLEEP_I6 >= 6) Then
                BelowMinsboolconsid_I6 = True
            End If
        ElseIf pMDERule = 2 Then
            If (nSLEEP_I6 >= 3) Then
                BelowMinsboolconsid_I6 = True
            End If
        End If
        If BelowMinsboolconsid_I6 = True Then
            'Get the mean of the items used to score the scale for the respondent.
            SLEEP_I6 = GetSLP6Mean()

            'Transform the score from 1 to 5 to 0 to 100 where higher scores indicate better results.
            If (SLEEP_I6 <> -1) Then
                pSLP_I6 = (((SLEEP_I6 - MinResponse) * 100) / (MaxResponse - MinResponse))
            End If
        End If

        '---------------------------
        'Calculate Quantitative SLEEP-9
        '---------------------------
        'Get the number of items used in the scale's computation for the respondent.
        nSLEEP_I9 = GetSLP9N()
        ' Rule 0 needs all 9 items (1, 3, 4, 5, 6, 7, 8, 9, 12); rule 2 needs 5.
        If pMDERule = 0 Then
            If (nSLEEP_I9 >= 9) Then
                BelowMinsboolconsid_I9 = True
            End If
        ElseIf pMDERule = 2 Then
            If (nSLEEP_I9 >= 5) Then
                BelowMinsboolconsid_I9 = True
            End If
        End If
        If BelowMinsboolconsid_I9 = True Then
            'Get the mean of the items used to score the scale for the respondent.
            SLEEP_I9 = GetSLP9Mean()
            'Transform the score from 1 to 5 to 0 to 100 where higher scores indicate better results.
            If (SLEEP_I9 <> -1) Then
                pSLP_I9 = (((SLEEP_I9 - MinResponse) * 100) / (MaxResponse - MinResponse))
            End If
        End If
        '-----------------------------------------
        'Capture the POPULATION identifier SLPOP1
        '-----------------------------------------

        'Note that the responses to the age item are not recoded for only six people with "1" and five people with "2" 
        'responses so that 1 = 7-8 and 2 = 9-11 hrs/night
        'The responses to the age item were not recoded for the two remaining individuals.  
        'Both responded that they slept 0-4 or 5-6 hours per night.  
        'The recall period for these individuals was 4 weeks.
        If (pSLEEP2Recoded <> -1) Then
            ' Item 2 holds whole hours, so only 7 or 8 gives 1. Every other valid answer,
            ' including 0, gives 0. A missing item 2 leaves SLPOP1 at -1.
            If (pSLEEP2Recoded >= 7) And (pSLEEP2Recoded <= 8) Then
                pSLPOP1 = 1
            Else
                pSLPOP1 = 0
            End If
        End If

        'Compute neighborhood-based standardized scores,
        'based on recall_period setting.
        If recall_period = 0 Then
            '4-week sample norms
            If pSLP_DIST <> -1 Then pSLP_D_NBS = ((pSLP_DIST - 69.4763) / 25.02385) * 10 + 50
            ' Every standardized score here is 50 + 10 * (score - norm mean) / norm SD. For
            ' example, a DIST score of 100 gives 50 + 10 * 30.5237 / 25.02385 ≈ 62.20, and a score
            ' equal to the norm mean gives 50. The -1 guard keeps an unscored scale at -1 instead
            ' of turning the marker into a number.
            If pSLP_SNORE <> -1 Then pSLP_SN_NBS = ((pSLP_SNORE - 66.97783) / 32.89695) * 10 + 50
            If pSLP_SOB <> -1 Then pSLP_SOB_NBS = ((pSLP_SOB - 88.8686) / 21.22229) * 10 + 50
            If pSLP_ADQ <> -1 Then pSLP_ADQ_NBS = ((pSLP_ADQ - 55.42947) / 25.80554) * 10 + 50
            If pSLP_SM <> -1 Then pSLP_SM_NBS = ((pSLP_SM - 70.49016) / 21.6119) * 10 + 50
            If pSLP_I6 <> -1 Then pSLP_I6_NBS = ((pSLP_I6 - 69.87646) / 19.67126) * 10 + 50
            If pSLP_I9 <> -1 Then pSLP_I9_NBS = ((pSLP_I9 - 68.49496) / 19.79226) * 10 + 50
        End If

        ' This is a separate If rather than an ElseIf, but the setter limits pRecall to 0 or 1, so
        ' exactly one norm set is applied. The I6 constants in both sets also appear in MOSSleep6
        ' and have to change together.
        If recall_period = 1 Then
            '2-week sample norms
            If pSLP_DIST <> -1 Then pSLP_D_NBS = ((pSLP_DIST - 70.83425) / 26.31996) * 10 + 50
            If pSLP_SNORE <> -1 Then pSLP_SN_NBS = ((pSLP_SNORE - 69.556) / 31.43767) * 10 + 50
            If pSLP_SOB <> -1 Then pSLP_SOB_NBS = ((pSLP_SOB - 88.84008) / 22.13009) * 10 + 50
            If pSLP_ADQ <> -1 Then pSLP_ADQ_NBS = ((pSLP_ADQ - 55.0149) / 28.2282) * 10 + 50
            If pSLP_SM <> -1 Then pSLP_SM_NBS = ((pSLP_SM - 71.38317) / 23.02811) * 10 + 50
            If pSLP_I6 <> -1 Then pSLP_I6_NBS = ((pSLP_I6 - 70.36632) / 21.48332) * 10 + 50
            If pSLP_I9 <> -1 Then pSLP_I9_NBS = ((pSLP_I9 - 69.0982) / 21.81064) * 10 + 50

        End If
        ' Set even when no scale met its minimum, so Scored only says that ScoreItems has run.
        ' Check each score for -1.
        pScored = True
    End Sub

    ''' <summary>
    ''' Every response, recoded item and score starts at -1, the marker that all counts, means and
    ''' norm steps test for. Defaults are the 4-week norms and the all-items rule.
    ''' </summary>
    Public Sub New()
        Me.pSLEEP1Response = -1
        Me.pSLEEP2Response = -1
        Me.pSLEEP3Response = -1
        Me.pSLEEP4Response = -1
        Me.pSLEEP5Response = -1
        Me.pSLEEP6Response = -1
        Me.pSLEEP7Response = -1
        Me.pSLEEP8Response = -1
        Me.pSLEEP9Response = -1
        Me.pSLEEP10Response = -1
        Me.pSLEEP11Response = -1
        Me.pSLEEP12Response = -1
        Me.pSLEEP1Recoded = -1
        Me.pSLEEP2Recoded = -1
        Me.pSLEEP3Recoded = -1
        Me.pSLEEP4Recoded = -1
        Me.pSLEEP5Recoded = -1
        Me.pSLEEP6Recoded = -1
        Me.pSLEEP7Recoded = -1
        Me.pSLEEP8Recoded = -1
        Me.pSLEEP9Recoded = -1
        Me.pSLEEP10Recoded = -1
        Me.pSLEEP11Recoded = -1
        Me.pSLEEP12Recoded = -1
        Me.pRecall = 0
        Me.pMDERule = 0
        Me.pSLP_DIST = -1
        Me.pSLP_SNORE = -1
        Me.pSLP_SOB = -1
        Me.pSLP_ADQ = -1
        Me.pSLP_SM = -1
        Me.pSLP_I6 = -1
        Me.pSLP_I9 = -1
        Me.pSLP_D_NBS = -1
        Me.pSLP_SN_NBS = -1
        Me.pSLP_SOB_NBS = -1
        Me.pSLP_ADQ_NBS = -1
        Me.pSLP_SM_NBS = -1
        Me.pSLP_I6_NBS = -1
        Me.pSLP_I9_NBS = -1
        Me.pSLPOP1 = -1
        Me.pScored = False
        Me.pResponsesSet = False

        pSLEEP1Response = -1
        pSLEEP2Response = -1
        pSLEEP3Response = -1
        pSLEEP4Response = -1
        pSLEEP5Response = -1
        pSLEEP6Response = -1
        pSLEEP7Response = -1
        pSLEEP8Response = -1
        pSLEEP9Response = -1
        pSLEEP10Response = -1
        pSLEEP11Response = -1
        pSLEEP12Response = -1
        pScored = False
        pResponsesSet = False

        pRecall = 0
        pMDERule = 0
    End Sub
    ' Private functions
    Private Function Recode(ByVal responseToRecode As Integer) As Double
        ' Keeps 1 to 5 as answered. Anything else, including 0 and negatives, becomes -1.
        Dim recoded As Double = -1
        If ((responseToRecode >= 1) And (responseToRecode <= 5)) Then
            recoded = responseToRecode
        Else
            'Its out of range and is coded as -1 "Missing"
        End If
        Return recoded
    End Function
    ''' <summary>
    ''' Here 0 is a valid answer, unlike in the 1 to 5 items. Values are kept as hours, not
    ''' rescaled.
    ''' </summary>
    Private Function RecodeHoursPerNight(ByVal responseToRecode As Integer) As Double
        Dim recoded As Double = -1
        'Range of 0 to 24
        If ((responseToRecode >= 0) And (responseToRecode <= 24)) Then
            recoded = responseToRecode
        Else
            'Its out of range and is coded as -1 "Missing"
        End If
        Return recoded
    End Function

    ''' <summary>
    ''' Reverses a 1 to 5 answer as 6 - r: 1 becomes 5, 2 becomes 4, 3 stays 3. Out-of-range answers
    ''' become -1 before any subtraction, so the marker is never flipped.
    ''' </summary>
    Private Function FlipAndRecode(ByVal responseToFlip As Integer) As Double
        Dim nScore As Double = -1
        If ((responseToFlip >= 1) And (responseToFlip <= 5)) Then
            nScore = 6 - responseToFlip
        Else
            'Its out of range and is coded as -1
        End If
        Return nScore
    End Function

    ''' <summary>
    ''' Counts the DIST items 1, 3, 7 and 8 that are not -1. The item list has to match
    ''' GetSLEEPDNMean, or the minimum check and the mean would cover different items.
    ''' </summary>
    Private Function GetSLEEPDN() As Integer
        Dim NumAnswered As Integer = 0
        'Count the number of non-negative responses
        If pSLEEP1Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP3Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP7Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP8Recoded <> -1 Then
            NumAnswered += 1
        End If

        Return NumAnswered
    End Function

    ''' <summary>
    ''' Counts the ADQ items 4 and 12; same list as GetSLEEPDAMean.
    ''' </summary>
    Private Function GetSLEEPAN() As Integer
        Dim NumAnswered As Integer = 0
        'Count the number of non-negative responses
        If pSLEEP4Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP12Recoded <> -1 Then
            NumAnswered += 1
        End If
        Return NumAnswered
    End Function

    ''' <summary>
    ''' Counts the SM items 6, 9 and 11; same list as GetSLEEPSMNMean.
    ''' </summary>
    Private Function GetSLEEPSMN() As Integer
        Dim NumAnswered As Integer = 0
        'Count the number of non-negative responses 
        If pSLEEP6Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP9Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP11Recoded <> -1 Then
            NumAnswered += 1
        End If
        Return NumAnswered
    End Function

    ''' <summary>
    ''' Averages only the DIST items that are present; missing ones are left out of both the sum and
    ''' the count. For example, 4, 3, -1, 2 gives 9 / 3 = 3. Returns -1 when none is present;
    ''' ScoreItems calls it only after the count check.
    ''' </summary>
    Private Function GetSLEEPDNMean() As Double
        Dim nTotalNonNegative As Double = -1
        Dim nTotalAnswered As Integer
        Dim nTotalScore As Double
        nTotalAnswered = 0
        nTotalScore = 0
        'SELECT ONLY VALUES IN THE RANGE OF 1 to 5
        If pSLEEP1Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP1Recoded
        End If
        If pSLEEP3Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP3Recoded
        End If
        If pSLEEP7Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP7Recoded
        End If
        If pSLEEP8Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP8Recoded
        End If

        'Calculate the mean for those with at least one answer
        If nTotalAnswered > 0 Then
            nTotalNonNegative = nTotalScore / nTotalAnswered
            Return nTotalNonNegative
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Mean of the present ADQ items 4 and 12, both already flipped. Returns -1 if neither is
    ''' present.
    ''' </summary>
    Private Function GetSLEEPDAMean() As Double
        Dim nTotalNonNegative As Double = -1
        Dim nTotalAnswered As Integer
        Dim nTotalScore As Double
        nTotalAnswered = 0
        nTotalScore = 0
        'SELECT ONLY VALUES IN THE RANGE OF 1 to 5
        If pSLEEP4Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP4Recoded
        End If

        If pSLEEP12Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP12Recoded
        End If


        'Calculate the mean for those with at least one answer
        If (nTotalAnswered > 0) Then
            nTotalNonNegative = nTotalScore / nTotalAnswered
            Return nTotalNonNegative
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Mean of the present SM items 6, 9 and 11. Returns -1 if none is present.
    ''' </summary>
    Private Function GetSLEEPSMNMean() As Double
        Dim nTotalNonNegative As Double = -1
        Dim nTotalAnswered As Integer
        Dim nTotalScore As Double
        nTotalAnswered = 0
        nTotalScore = 0
        'SELECT ONLY VALUES IN THE RANGE OF 1 to 5
        If pSLEEP6Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP6Recoded
        End If
        If pSLEEP9Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP9Recoded
        End If
        If pSLEEP11Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP11Recoded
        End If
        'Calculate the mean for those with at least one answer
        If (nTotalAnswered > 0) Then
            nTotalNonNegative = nTotalScore / nTotalAnswered
            Return nTotalNonNegative
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Counts the I6 items 4, 5, 7, 8, 9 and 12; same list as GetSLP6Mean.
    ''' </summary>
    Private Function GetSLP6N() As Integer
        Dim NumAnswered As Integer = 0
        'Count the number of non-negative 1 to 5 responses 
        If pSLEEP4Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP5Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP7Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP8Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP9Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP12Recoded <> -1 Then
            NumAnswered += 1
        End If

        Return NumAnswered
    End Function

    ''' <summary>
    ''' Counts the nine I9 items; items 2, 10 and 11 are not included. Same list as GetSLP9Mean.
    ''' </summary>
    Private Function GetSLP9N() As Integer
        Dim NumAnswered As Integer = 0
        'Count the number of non-negative 1 to 5 responses 
        If pSLEEP1Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP3Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP4Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP5Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP6Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP7Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP8Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP9Recoded <> -1 Then
            NumAnswered += 1
        End If
        If pSLEEP12Recoded <> -1 Then
            NumAnswered += 1
        End If
        Return NumAnswered
    End Function

    ''' <summary>
    ''' Mean of the present I6 items. For example, 5, 4, -1, 3, 2, 4 gives 18 / 5 = 3.6, which is 65
    ''' on 0 to 100. Returns -1 if none is present.
    ''' </summary>
    Private Function GetSLP6Mean() As Double
        Dim nTotalNonNegative As Double = -1
        Dim nTotalAnswered As Integer
        Dim nTotalScore As Double
        nTotalAnswered = 0
        nTotalScore = 0
        'SELECT ONLY VALUES IN THE RANGE OF 1 to 5
        If pSLEEP4Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP4Recoded
        End If

        If pSLEEP5Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP5Recoded
        End If

        If pSLEEP7Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP7Recoded
        End If

        If pSLEEP8Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP8Recoded
        End If

        If pSLEEP9Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP9Recoded
        End If

        If pSLEEP12Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP12Recoded
        End If


        'Calculate the mean for those with at least one answer
        If (nTotalAnswered > 0) Then
            nTotalNonNegative = nTotalScore / nTotalAnswered
            Return nTotalNonNegative
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Mean of the present I9 items. Returns -1 if none is present.
    ''' </summary>
    Private Function GetSLP9Mean() As Double
        Dim nTotalNonNegative As Double = -1
        Dim nTotalAnswered As Integer
        Dim nTotalScore As Double
        nTotalAnswered = 0
        nTotalScore = 0
        'SELECT ONLY VALUES IN THE RANGE OF 1 to 5
        If pSLEEP1Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP1Recoded
        End If

        If pSLEEP3Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP3Recoded
        End If

        If pSLEEP4Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP4Recoded
        End If

        If pSLEEP5Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP5Recoded
        End If

        If pSLEEP6Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP6Recoded
        End If

        If pSLEEP7Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP7Recoded
        End If

        If pSLEEP8Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP8Recoded
        End If

        If pSLEEP9Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP9Recoded
        End If

        If pSLEEP12Recoded <> -1 Then
            nTotalAnswered += 1
            nTotalScore += pSLEEP12Recoded
        End If

        'Calculate the mean for those with at least one answer
        If (nTotalAnswered > 0) Then
            nTotalNonNegative = nTotalScore / nTotalAnswered
            Return nTotalNonNegative
        Else
            Return -1
        End If
    End Function

End Class
