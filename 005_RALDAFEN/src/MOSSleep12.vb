''' <summary>
''' Scores a twelve-item sleep questionnaire. SetResponses stores the raw answers. ScoreItems then
''' recodes each answer into a range-checked value, with -1 marking an answer that is missing or out
''' of range. It averages the recoded values into five single-area scores and two summary scores on
''' a 0-100 scale, and rescales the two summary scores. estim_rule sets how many answered items each
''' score needs, and recall_period picks which pair of rescaling constants applies. Callers set both
''' rules and call SetResponses before ScoreItems, then read SLP_I6_NBS, SLP_I9_NBS and Scored.
''' </summary>
Public Class MOSSleep12

#Region "-- Private Fields --"

    ''' <summary>
    ''' Raw answers as passed to SetResponses, and -1 until then. Any integer is accepted here
    ''' because range checks happen only when ScoreItems recodes them.
    ''' </summary>
    Private pSLEEP1Response As Integer = -1
    Private pSLEEP2Response As Integer = -1
    Private pSLEEP3Response As Integer = -1
    Private pSLEEP4Response As Integer = -1
    Private pSLEEP5Response As Integer = -1
    Private pSLEEP6Response As Integer = -1
    Private pSLEEP7Response As Integer = -1
    Private pSLEEP8Response As Integer = -1
    Private pSLEEP9Response As Integer = -1
    Private pSLEEP10Response As Integer = -1
    Private pSLEEP11Response As Integer = -1
    Private pSLEEP12Response As Integer = -1

    ''' <summary>
    ''' Recoded item values filled by ScoreItems. -1 marks an answer that was missing or outside its
    ''' valid range, and every count and mean below skips -1.
    ''' </summary>
    Private pSLEEP1Recoded As Double = -1
    Private pSLEEP2Recoded As Double = -1
    Private pSLEEP3Recoded As Double = -1
    Private pSLEEP4Recoded As Double = -1
    Private pSLEEP5Recoded As Double = -1
    Private pSLEEP6Recoded As Double = -1
    Private pSLEEP7Recoded As Double = -1
    Private pSLEEP8Recoded As Double = -1
    Private pSLEEP9Recoded As Double = -1
    Private pSLEEP10Recoded As Double = -1
    Private pSLEEP11Recoded As Double = -1
    Private pSLEEP12Recoded As Double = -1

    ''' <summary>
    ''' Selects the rescaling constants in ScoreItems. recall_period keeps it at 0 or 1.
    ''' </summary>
    Private pRecall As Integer = 0
    ''' <summary>
    ''' Missing-data rule, kept at 0 or 2 by estim_rule. Rule 0 demands every item of a score, and
    ''' rule 2 accepts a smaller minimum.
    ''' </summary>
    Private pMDERule As Integer = 0
    ''' <summary>
    ''' Scores on a 0-100 scale taken from the mean of recoded items. Each stays -1 when too few of
    ''' its items were answered.
    ''' </summary>
    Private pSLP_DIST As Double = -1
    Private pSLP_SNORE As Double = -1
    Private pSLP_SOB As Double = -1
    Private pSLP_ADQ As Double = -1
    Private pSLP_SM As Double = -1
    Private pSLP_I6 As Double = -1
    Private pSLP_I9 As Double = -1
    Private pSLP_D_NBS As Double = -1
    Private pSLP_SN_NBS As Double = -1
    Private pSLP_SOB_NBS As Double = -1
    Private pSLP_ADQ_NBS As Double = -1
    Private pSLP_SM_NBS As Double = -1
    ''' <summary>
    ''' Rescaled forms of pSLP_I6 and pSLP_I9. They stay -1 whenever the matching raw score is -1.
    ''' </summary>
    Private pSLP_I6_NBS As Double = -1
    Private pSLP_I9_NBS As Double = -1
    ''' <summary>
    ''' ScoreItems sets this even when every score ends -1. ScoreItems never checks pResponsesSet.
    ''' </summary>
    Private pScored As Boolean = False
    Private pResponsesSet As Boolean = False
#End Region

#Region "-- Properties --"
    ''' <summary>
    ''' Returns the raw answer exactly as stored, even one that ScoreItems later treats as missing.
    ''' </summary>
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
    ''' Any value other than 0 or 2 silently becomes 0. For example, setting 1 gives the strict rule
    ''' 0 rather than an error.
    ''' </summary>
    Public Property estim_rule() As Integer
        Get
            Return pMDERule
        End Get
        Set(ByVal value As Integer)
            If value = 0 Or value = 2 Then
                pMDERule = value
            Else
                pMDERule = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Values other than 0 or 1 fall back to 0, so ScoreItems always finds a matching set of
    ''' rescaling constants.
    ''' </summary>
    Public Property recall_period() As Integer
        Get
            Return pRecall
        End Get
        Set(ByVal value As Integer)
            If value = 0 Or value = 1 Then
                pRecall = value
            Else
                pRecall = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rounds to two decimals with Math.Round's default midpoint-to-even behaviour. The -1 sentinel
    ''' passes through unchanged.
    ''' </summary>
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
    ''' True once ScoreItems has run, whether or not any score could be computed.
    ''' </summary>
    Public ReadOnly Property Scored() As Boolean
        Get
            Return pScored
        End Get
    End Property

    Public ReadOnly Property ResponsesSet() As Boolean
        Get
            Return pResponsesSet
        End Get
    End Property
#End Region

#Region "-- Public Methods --"
    ''' <summary>
    ''' Stores the answers without validation. Calling again overwrites every answer, but earlier
    ''' scores remain until ScoreItems runs again.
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
    ''' Recodes all answers, then computes each score on its own: count the valid items, compare the
    ''' count with the minimum for the current estim_rule, average the items and map the mean from
    ''' 1-6 onto 0-100. A score whose count falls short stays -1. The rescaled pair depends only on
    ''' its raw scores.
    ''' </summary>
    Public Sub ScoreItems()
        ' Bounds of the common item range. Every score uses (mean - 1) * 100 / 5, so a mean of 1
        ' gives 0, 6 gives 100 and 3.5 gives 50.
        Dim lowValue As Integer = 1
        Dim hiValue As Integer = 6
        Dim SLEEPDN As Integer = -1
        Dim SLEEPDNEstimable As Boolean = False
        Dim SLEEPDNMean As Double = -1
        Dim SLEEPAN As Integer = -1
        Dim SLEEPANEstimable As Boolean = False
        Dim SLEEPDAMean As Double = -1

        Dim SLEEPSMN As Integer = -1
        Dim SLEEPSMNEstimable As Boolean = False
        Dim SLEEPSMNMean As Double = -1

        Dim SLP6N As Integer = -1
        Dim SLP9N As Integer = -1
        Dim SLP6Estimable As Boolean = False
        Dim SLP9Estimable As Boolean = False
        Dim SLP6Mean As Double = -1
        Dim SLP9Mean As Double = -1

        ' These resets ensure that a rerun with fewer answers or a stricter rule cannot keep
        ' scores from the previous call.
        pSLP_DIST = -1
        pSLP_SNORE = -1
        pSLP_SOB = -1
        pSLP_ADQ = -1
        pSLP_SM = -1
        pSLP_I6 = -1
        pSLP_I9 = -1
        pSLP_I6_NBS = -1
        pSLP_I9_NBS = -1

        ' SLEEP1 is reversed on a 1-5 range, and SLEEP4 and SLEEP12 on 1-6. For example, a SLEEP4
        ' answer of 2 becomes 6 + 1 - 2 = 5.
        pSLEEP1Recoded = FlipAndRecode(pSLEEP1Response, 5)
        ' SLEEP2 is accepted over 0-24 rather than the 1-6 item range.
        pSLEEP2Recoded = RecodeHoursPerNight(pSLEEP2Response)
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

        'SLP1 uses 1-5 no flip or 1-6 flip
        Select Case pSLEEP1Recoded
            ' Stretches the flipped 1-5 value onto 1-6 in steps of 1.25, so it averages on the
            ' same range as the other items. For example, answer 2 flips to 4 and becomes 4.75. An
            ' invalid answer's -1 falls to Case Else and stays -1.
            Case 1
                pSLEEP1Recoded = 1
            Case 2
                pSLEEP1Recoded = 2.25
            Case 3
                pSLEEP1Recoded = 3.5
            Case 4
                pSLEEP1Recoded = 4.75
            Case 5
                pSLEEP1Recoded = 6
            Case Else
                pSLEEP1Recoded = -1
        End Select

        '####################
        'Disturbed Nighttime
        '####################
        SLEEPDN = GetSLEEPDN()
        ' Rule 0 needs all four of SLEEP1, 3, 7 and 8, and rule 2 needs two of them. The setter
        ' allows only 0 or 2, so one branch always applies.
        If pMDERule = 0 Then
            If SLEEPDN >= 4 Then
                SLEEPDNEstimable = True
            End If
        ElseIf pMDERule = 2 Then
            If SLEEPDN >= 2 Then
                SLEEPDNEstimable = True
            End If
        End If
        If SLEEPDNEstimable Then
            SLEEPDNMean = GetSLEEPDNMean()
            ' Example: items 1, 3, 7 and 8 recoded to 6, 4, 5 and 5 give a mean of 5 and a score
            ' of (5 - 1) * 100 / 5 = 80.
            pSLP_DIST = (SLEEPDNMean - lowValue) * 100 / (hiValue - lowValue)
        End If

        '####################
        'Snoring
        '####################
        If pSLEEP10Recoded <> -1 Then
            ' Uses SLEEP10 alone with no rule check, so any valid answer gives a score. For
            ' example, an answer of 2 gives 20.
            pSLP_SNORE = (pSLEEP10Recoded - lowValue) * 100 / (hiValue - lowValue)
        End If

        '####################
        'Shortness of Breath
        '####################
        If pSLEEP5Recoded <> -1 Then
            ' Uses SLEEP5 alone with no rule check. An answer of 6 gives 100.
            pSLP_SOB = (pSLEEP5Recoded - lowValue) * 100 / (hiValue - lowValue)
        End If

        '####################
        'Awakened too Early and Could not Get Back to Sleep
        'Difficulty Getting Back to Sleep or Asleep
        '####################

        SLEEPAN = GetSLEEPAN()
        ' Rule 0 needs both SLEEP4 and SLEEP12, and rule 2 needs either one. Both items enter
        ' already flipped.
        If pMDERule = 0 Then
            If SLEEPAN >= 2 Then
                SLEEPANEstimable = True
            End If
        ElseIf pMDERule = 2 Then
            If SLEEPAN >= 1 Then
                SLEEPANEstimable = True
            End If
        End If
        If SLEEPANEstimable Then
            SLEEPDAMean = GetSLEEPDAMean()
            pSLP_ADQ = (SLEEPDAMean - lowValue) * 100 / (hiValue - lowValue)
        End If

        '####################
        'Sleep Medication
        'Trouble Sleeping w/o Medication
        'Dream or Nightmares
        '####################
        SLEEPSMN = GetSLEEPSMN()
        ' Rule 0 needs all of SLEEP6, 9 and 11, and rule 2 needs two of them.
        If pMDERule = 0 Then
            If SLEEPSMN >= 3 Then
                SLEEPSMNEstimable = True
            End If
        ElseIf pMDERule = 2 Then
            If SLEEPSMN >= 2 Then
                SLEEPSMNEstimable = True
            End If
        End If
        If SLEEPSMNEstimable Then
            SLEEPSMNMean = GetSLEEPSMNMean()
            pSLP_SM = (SLEEPSMNMean - lowValue) * 100 / (hiValue - lowValue)
        End If

        'SLP_I6 - raw 
        SLP6N = GetSLP6N()
        ' SLP_I6 spans SLEEP4, 5, 7, 8, 9 and 12. Rule 0 needs all six, and rule 2 needs at least
        ' three.
        If pMDERule = 0 Then
            If SLP6N >= 6 Then
                SLP6Estimable = True
            End If
        ElseIf pMDERule = 2 Then
            If SLP6N >= 3 Then
                SLP6Estimable = True
            End If
        End If
        If SLP6Estimable Then
            SLP6Mean = GetSLP6Mean()
            If SLP6Mean <> -1 Then
                pSLP_I6 = (SLP6Mean - lowValue) * 100 / (hiValue - lowValue)
            End If
        End If

        'SLP_I9 - raw
        SLP9N = GetSLP9N()
        ' SLP_I9 spans SLEEP1, 3, 4, 5, 6, 7, 8, 9 and 12. Rule 0 needs all nine, and rule 2 needs
        ' at least five.
        If pMDERule = 0 Then
            If SLP9N >= 9 Then
                SLP9Estimable = True
            End If
        ElseIf pMDERule = 2 Then
            If SLP9N >= 5 Then
                SLP9Estimable = True
            End If
        End If
        If SLP9Estimable Then
            SLP9Mean = GetSLP9Mean()
            If SLP9Mean <> -1 Then
                pSLP_I9 = (SLP9Mean - lowValue) * 100 / (hiValue - lowValue)
            End If
        End If

        '##############################
        'Rescale SLP_I6 and SLP_I9
        '##############################
        'NOTE: I changed the values of the SLP_I6_NBS and SLP_I9_NBS
        '      with the values from scale normalization on 10/7/2011
        '##############################
        If recall_period = 0 Then
            If pSLP_I6 <> -1 Then
                ' Maps the raw score linearly, so a raw value equal to the subtracted constant
                ' lands on 50 and one divisor above it lands on 60. For example, a raw SLP_I6 of
                ' 69.87646 + 19.67126 = 89.54772 gives 60 when recall_period is 0.
                pSLP_I6_NBS = (pSLP_I6 - 69.87646) / 19.67126 * 10 + 50
            End If
            If pSLP_I9 <> -1 Then
                pSLP_I9_NBS = (pSLP_I9 - 68.49496) / 19.79226 * 10 + 50
            End If
        End If
        If recall_period = 1 Then
            ' recall_period 1 uses a different constant pair, so the same raw score rescales to a
            ' different value. In both branches the result stays -1 if the raw score is -1.
            If pSLP_I6 <> -1 Then
                pSLP_I6_NBS = (pSLP_I6 - 70.36632) / 21.48332 * 10 + 50
            End If
            If pSLP_I9 <> -1 Then
                pSLP_I9_NBS = (pSLP_I9 - 69.0982) / 21.81064 * 10 + 50
            End If
        End If

        ' Set even when every score is -1, so Scored shows only that scoring ran, not that any
        ' score exists.
        pScored = True

    End Sub

#End Region

    ''' <summary>
    ''' Restores the default answers, flags and rules. Recoded values and scores keep their field
    ''' defaults of -1, so a new object reports nothing until SetResponses and ScoreItems run.
    ''' </summary>
    Public Sub New()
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

#Region "-- Private Methods --"
    ''' <summary>
    ''' Accepts only 1 through 6 and returns it unchanged as a Double. Anything else, including 0 or
    ''' the -1 default, becomes -1.
    ''' </summary>
    Private Function Recode(ByVal responseToRecode As Integer) As Double
        Dim responseRecoded As Double = -1
        If responseToRecode >= 1 And responseToRecode <= 6 Then
            responseRecoded = responseToRecode
        End If
        Return responseRecoded
    End Function

    ''' <summary>
    ''' Accepts 0 through 24, so an answer of 0 is kept here, whereas Recode would turn it into -1.
    ''' </summary>
    Private Function RecodeHoursPerNight(ByVal responseToRecode As Integer) As Double
        Dim responseRecoded As Double = -1
        If responseToRecode >= 0 And responseToRecode <= 24 Then
            responseRecoded = responseToRecode
        End If
        Return responseRecoded
    End Function

    ''' <summary>
    ''' Reverses an answer in 1..maxValue as maxValue + 1 - answer. With the default 6, 1 becomes 6
    ''' and 6 becomes 1, and with maxValue 5, 5 becomes 1. Out-of-range answers return -1.
    ''' </summary>
    Private Function FlipAndRecode(ByVal responseToFlip As Integer, Optional ByVal maxValue As Integer = 6) As Double
        Dim responseFlipped As Double = -1
        If responseToFlip >= 1 And responseToFlip <= maxValue Then
            responseFlipped = maxValue + 1 - responseToFlip
        End If
        Return responseFlipped
    End Function

    ''' <summary>
    ''' Counts the valid items that GetSLEEPDNMean averages. Both must list the same items, or the
    ''' rule check and the mean would cover different sets.
    ''' </summary>
    Private Function GetSLEEPDN() As Integer
        Dim numResponses As Integer = 0
        If pSLEEP1Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP3Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP7Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP8Recoded <> -1 Then
            numResponses += 1
        End If
        Return numResponses
    End Function

    ''' <summary>
    ''' Counts SLEEP4 and SLEEP12, the same pair that GetSLEEPDAMean averages.
    ''' </summary>
    Private Function GetSLEEPAN() As Integer
        Dim numResponses As Integer = 0
        If pSLEEP4Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP12Recoded <> -1 Then
            numResponses += 1
        End If
        Return numResponses
    End Function

    'Sleep Medication
    'Trouble Sleeping w/o Medication
    'Dream or Nightmares
    Private Function GetSLEEPSMN() As Integer
        ' Counts the same three items that GetSLEEPSMNMean averages.
        Dim numResponses As Integer = 0
        If pSLEEP6Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP9Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP11Recoded <> -1 Then
            numResponses += 1
        End If
        Return numResponses
    End Function

    ''' <summary>
    ''' Averages only the valid items among SLEEP1, 3, 7 and 8, so a missing answer lowers the
    ''' divisor rather than the sum. For example, 6, -1, 4 and 5 give 15 / 3 = 5. Returns -1 when no
    ''' item is valid.
    ''' </summary>
    Private Function GetSLEEPDNMean() As Double
        Dim SLEEPDN As Double = -1
        Dim numResponses As Integer = 0
        Dim sumResponsesValues As Double = 0.0
        If pSLEEP1Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP1Recoded
        End If
        If pSLEEP3Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP3Recoded
        End If
        If pSLEEP7Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP7Recoded
        End If
        If pSLEEP8Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP8Recoded
        End If

        If numResponses > 0 Then
            SLEEPDN = sumResponsesValues / numResponses
            Return SLEEPDN
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Uses the same skip-and-average scheme over the flipped SLEEP4 and SLEEP12. For example,
    ''' answers 1 and 3 flip to 6 and 4 and average 5.
    ''' </summary>
    Private Function GetSLEEPDAMean() As Double
        Dim SLEEPAN As Double = -1
        Dim numResponses As Integer = 0
        Dim sumResponsesValues As Double = 0.0
        If pSLEEP4Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP4Recoded
        End If
        If pSLEEP12Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP12Recoded
        End If

        If numResponses > 0 Then
            SLEEPAN = sumResponsesValues / numResponses
            Return SLEEPAN
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Skip-and-average over SLEEP6, 9 and 11. For example, 2, -1 and 4 give 6 / 2 = 3.
    ''' </summary>
    Private Function GetSLEEPSMNMean() As Double
        Dim SLEEPSMN As Double = -1
        Dim numResponses As Integer = 0
        Dim sumResponsesValues As Double = 0.0
        If pSLEEP6Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP6Recoded
        End If
        If pSLEEP9Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP9Recoded
        End If
        If pSLEEP11Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP11Recoded
        End If

        If numResponses > 0 Then
            SLEEPSMN = sumResponsesValues / numResponses
            Return SLEEPSMN
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' The item list must match GetSLP6Mean, or the count would not describe the items averaged.
    ''' </summary>
    Private Function GetSLP6N() As Integer
        Dim numResponses As Integer = 0
        If pSLEEP4Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP5Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP7Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP8Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP9Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP12Recoded <> -1 Then
            numResponses += 1
        End If
        Return numResponses
    End Function

    ''' <summary>
    ''' Counts the nine items that GetSLP9Mean also sums. SLEEP10 and SLEEP11 are not among them.
    ''' </summary>
    Private Function GetSLP9N() As Integer
        Dim numResponses As Integer = 0
        If pSLEEP1Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP3Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP4Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP5Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP6Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP7Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP8Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP9Recoded <> -1 Then
            numResponses += 1
        End If
        If pSLEEP12Recoded <> -1 Then
            numResponses += 1
        End If

        Return numResponses
    End Function

    ''' <summary>
    ''' Mean over the valid SLP_I6 items. With four of six valid, for example 2, 3, 4 and 5, the
    ''' mean is 14 / 4 = 3.5, which ScoreItems turns into 50.
    ''' </summary>
    Private Function GetSLP6Mean() As Double
        Dim SLEEP6Mean As Double = -1
        Dim numResponses As Integer = 0
        Dim sumResponsesValues As Double = 0.0
        If pSLEEP4Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP4Recoded
        End If
        If pSLEEP5Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP5Recoded
        End If
        If pSLEEP7Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP7Recoded
        End If
        If pSLEEP8Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP8Recoded
        End If
        If pSLEEP9Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP9Recoded
        End If
        If pSLEEP12Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP12Recoded
        End If

        If numResponses > 0 Then
            SLEEP6Mean = sumResponsesValues / numResponses
            Return SLEEP6Mean
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Mean over the valid SLP_I9 items. SLEEP1 enters as its stretched value, for example 4.75, so
    ''' this mean can be fractional even when every other item is a whole number.
    ''' </summary>
    Private Function GetSLP9Mean() As Double
        Dim SLEEP9Mean As Double = -1
        Dim numResponses As Integer = 0
        Dim sumResponsesValues As Double = 0.0
        If pSLEEP1Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP1Recoded
        End If
        If pSLEEP3Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP3Recoded
        End If
        If pSLEEP4Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP4Recoded
        End If
        If pSLEEP5Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP5Recoded
        End If
        If pSLEEP6Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP6Recoded
        End If
        If pSLEEP7Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP7Recoded
        End If
        If pSLEEP8Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP8Recoded
        End If
        If pSLEEP9Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP9Recoded
        End If
        If pSLEEP12Recoded <> -1 Then
            numResponses += 1
            sumResponsesValues += pSLEEP12Recoded
        End If

        If numResponses > 0 Then
            SLEEP9Mean = sumResponsesValues / numResponses
            Return SLEEP9Mean
        Else
            Return -1
        End If
    End Function
#End Region

End Class
