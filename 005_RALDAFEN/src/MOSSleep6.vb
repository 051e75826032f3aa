Option Explicit On
Option Strict On

''' <summary>
''' Scores the 6-item form (items 4, 5, 7, 8, 9, 12) into SLP_I6_NBS. Answers here run 1 to 6, not 1
''' to 5, so Recode, FlipAndRecode and the 0 to 100 transform use 6-point bounds. It uses the same
''' -1 marker and call order as MOSSleep12Revised2010.
''' </summary>
Public Class MOSSleep6
    Private pSLEEP4Response As Integer
    Private pSLEEP5Response As Integer
    Private pSLEEP7Response As Integer
    Private pSLEEP8Response As Integer
    Private pSLEEP9Response As Integer
    Private pSLEEP12Response As Integer
    Private pSLEEP4Recoded As Double
    Private pSLEEP5Recoded As Double
    Private pSLEEP7Recoded As Double
    Private pSLEEP8Recoded As Double
    Private pSLEEP9Recoded As Double
    Private pSLEEP12Recoded As Double
    Private pRecall As Integer
    Private pMDERule As Integer
    Private pSLP_I6 As Double
    Private pSLP_I6_NBS As Double
    Private pScored As Boolean
    Private pResponsesSet As Boolean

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
    Public ReadOnly Property SLEEP12Response() As Integer
        Get
            Return pSLEEP12Response
        End Get
    End Property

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
            If (value = 0) Or (value = 1) Then
                pRecall = value
            Else
                pRecall = 0
            End If
        End Set
    End Property

    Public ReadOnly Property SLP_I6_NBS() As Double
        Get
            Return Math.Round(pSLP_I6_NBS, 2)
        End Get
    End Property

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

    ''' <summary>
    ''' Parameters follow item order 4, 5, 7, 8, 9, 12. Nothing is checked or recomputed here;
    ''' out-of-range values become -1 in ScoreItems.
    ''' </summary>
    Public Sub SetResponses( _
        ByVal SLEEP4 As Integer, _
        ByVal SLEEP5 As Integer, _
        ByVal SLEEP7 As Integer, _
        ByVal SLEEP8 As Integer, _
        ByVal SLEEP9 As Integer, _
        ByVal SLEEP12 As Integer)

        pSLEEP4Response = SLEEP4
        pSLEEP5Response = SLEEP5
        pSLEEP7Response = SLEEP7
        pSLEEP8Response = SLEEP8
        pSLEEP9Response = SLEEP9
        pSLEEP12Response = SLEEP12

        pResponsesSet = True
    End Sub

    '*************************************************
    'A mean score will be computed for those with all six of the individual
    'scale items, or at least three of them when estim_rule is 2.
    'algorithm in S-Plus which is shown below."
    'SLP_I6.head <- SLP_I6[which(SLP_I6$OPLEEP1.head==0),]
    'SLP_I6.head$SLP_I6[SLP_I6.head$SLP_I6.n>=3] <- apply( SLP_I6.head[,c(
    '       "SLEEP4.head","SLEEP5.head","SLEEP7.head","SLEEP8.head","SLEEP9.head","SLEEP12.head")]
    ', 1,fun_mean_se.head)[SLP_I6.head$SLP_I6.n>=3]
    'SLP_I6[which(SLP_I6$OPLEEP1.head==0),] <- SLP_I6.head
    '*************************************************
    Public Sub ScoreItems()
        ' The transform is (mean - 1) * 100 / 5. For example, a mean of 3.5 gives 50 and 6 gives
        ' 100.
        Dim MinResponse As Integer = 1
        Dim MaxResponse As Integer = 6
        Dim nSLEEP_I6 As Integer
        nSLEEP_I6 = -1
        Dim SLEEP_I6 As Double
        SLEEP_I6 = -1
        pSLP_I6 = -1
        pSLP_I6_NBS = -1
        pScored = False

        'Recode all of the items to the range 1 to 6
        pSLEEP4Recoded = FlipAndRecode(pSLEEP4Response)
        ' Items 4 and 12 are flipped as 7 - r. Recoding has to come before GetSLP6N and
        ' GetSLP6Mean, which read the Recoded fields.
        pSLEEP5Recoded = Recode(pSLEEP5Response)
        pSLEEP7Recoded = Recode(pSLEEP7Response)
        pSLEEP8Recoded = Recode(pSLEEP8Response)
        pSLEEP9Recoded = Recode(pSLEEP9Response)
        pSLEEP12Recoded = FlipAndRecode(pSLEEP12Response)

        '---------------------------
        'Calculate Quantitative SLEEP-6
        '---------------------------
        'Get the number of items used in the scale's computation for the respondent.
        nSLEEP_I6 = GetSLP6N()
        ' Below the minimum (all 6 items for rule 0, 3 for rule 2) the method returns early. The
        ' score and SLP_I6_NBS stay -1, and Scored stays False.
        If pMDERule = 0 Then
            If (nSLEEP_I6 < 6) Then
                Exit Sub
            End If
        ElseIf pMDERule = 2 Then
            If (nSLEEP_I6 < 3) Then
                Exit Sub
            End If
        End If
        'Get the mean of the items used to score the scale for the respondent.
        SLEEP_I6 = GetSLP6Mean()

        'Transform the score from 1 to 6 to 0 to 100 where higher scores indicate better results.
        If (SLEEP_I6 <> -1) Then
            pSLP_I6 = (((SLEEP_I6 - MinResponse) * 100) / (MaxResponse - MinResponse))
        End If
        'Compute neighborhood-based standardized scores,
        'based on recall_period setting.
        If (pSLP_I6 <> -1) Then
            ' Same norms as SLP_I6 in MOSSleep12Revised2010. For example, a score of 50 with the
            ' 4-week norms gives 50 + 10 * (-19.87646) / 19.67126 ≈ 39.90.
            If (recall_period = 0) Then

                pSLP_I6_NBS = ((pSLP_I6 - 69.87646) / 19.67126) * 10 + 50

            ElseIf (recall_period = 1) Then

                pSLP_I6_NBS = ((pSLP_I6 - 70.36632) / 21.48332) * 10 + 50

            End If
        End If
        ' Reached only when the minimum was met, so here Scored means the scale was scored.
        pScored = True
    End Sub

    ''' <summary>
    ''' Everything starts at -1 (missing or unscored), with 4-week norms and the all-items rule.
    ''' </summary>
    Public Sub New()
        Me.pSLEEP4Response = -1
        Me.pSLEEP5Response = -1
        Me.pSLEEP7Response = -1
        Me.pSLEEP8Response = -1
        Me.pSLEEP9Response = -1
        Me.pSLEEP12Response = -1
        Me.pSLEEP4Recoded = -1
        Me.pSLEEP5Recoded = -1
        Me.pSLEEP7Recoded = -1
        Me.pSLEEP8Recoded = -1
        Me.pSLEEP9Recoded = -1
        Me.pSLEEP12Recoded = -1
        Me.pRecall = 0
        Me.pMDERule = 0
        Me.pSLP_I6 = -1
        Me.pSLP_I6_NBS = -1
        Me.pScored = False
        Me.pResponsesSet = False

        pSLEEP4Response = -1
        pSLEEP5Response = -1
        pSLEEP7Response = -1
        pSLEEP8Response = -1
        pSLEEP9Response = -1
        pSLEEP12Response = -1
        pScored = False
        pResponsesSet = False

        pRecall = 0
        pMDERule = 0
    End Sub
    ' Private functions
    Private Function Recode(ByVal responseToRecode As Integer) As Double
        ' Keeps 1 to 6 as answered. Anything else becomes -1.
        Dim recoded As Double = -1
        If ((responseToRecode >= 1) And (responseToRecode <= 6)) Then
            recoded = responseToRecode
        Else
            'Its out of range and is coded as -1 "Missing"
        End If
        Return recoded
    End Function


    ''' <summary>
    ''' Reverses a 1 to 6 answer as 7 - r: 1 becomes 6, 6 becomes 1. Out-of-range answers become -1
    ''' without flipping.
    ''' </summary>
    Private Function FlipAndRecode(ByVal responseToFlip As Integer) As Double
        Dim nScore As Double = -1
        If ((responseToFlip >= 1) And (responseToFlip <= 6)) Then
            nScore = 7 - responseToFlip
        Else
            'Its out of range and is coded as -1
        End If
        Return nScore
    End Function

    ''' <summary>
    ''' Counts the items that are not -1; the list has to match GetSLP6Mean.
    ''' </summary>
    Private Function GetSLP6N() As Integer
        Dim NumAnswered As Integer = 0
        'Count the number of non-negative 1 to 6 responses 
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
    ''' Averages only the present items. For example, 6, 5, -1, 4, 3, 2 gives 20 / 5 = 4, which is
    ''' 60 on 0 to 100. Returns -1 if none is present.
    ''' </summary>
    Private Function GetSLP6Mean() As Double
        Dim nTotalNonNegative As Double = -1
        Dim nTotalAnswered As Integer
        Dim nTotalScore As Double
        nTotalAnswered = 0
        nTotalScore = 0
        'SELECT ONLY VALUES IN THE RANGE OF 1 to 6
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

End Class
