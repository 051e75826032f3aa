' notes regarding coding of MOS questions
'
' SLEEP4 = MOS-I63 = recoded backward with 9 = -1
' SLEEP5 = MOS-I7 = recoded forward except that no value of 4 exists; 9 = -1
' SLEEP7 = MOS-I8 = recoded forward with 9 = -1
' SLEEP8 = MOS-I38 = recoded forward with 9 = -1
' SLEEP9 = MOS-I39 = recoded forward with 9 = -1
' SLEEP12 = MOS-I48 = recoded backward with no value of 4 and 9 = -1
'
' recoded data range from 1 to 5
'
' flipSLEEP12 = 6 - SLEEP12
''' <summary>
''' Scores six sleep items into a 0 to 100 index and a norm-based score. Throughout, -1 marks a
''' response, recoded item or score that is missing or not yet computed.
''' </summary>
Public Class MOSSleep6Revised2010

    Private pSLEEP4Response As Integer = -1
    Private pSLEEP5Response As Integer = -1
    Private pSLEEP7Response As Integer = -1
    Private pSLEEP8Response As Integer = -1
    Private pSLEEP9Response As Integer = -1
    Private pSLEEP12Response As Integer = -1
    Private pSLEEP4Recoded As Double = -1
    Private pSLEEP5Recoded As Double = -1
    Private pSLEEP7Recoded As Double = -1
    Private pSLEEP8Recoded As Double = -1
    Private pSLEEP9Recoded As Double = -1
    Private pSLEEP12Recoded As Double = -1
    ''' <summary>
    ''' Selects which pair of norm constants ScoreItems applies; the setter accepts only 0 or 1.
    ''' </summary>
    Private pRecall As Integer = 0
    ''' <summary>
    ''' Sets how many valid items ScoreItems needs before it scores: 6 when 0, 3 when 2. The setter
    ''' turns any other value into 0.
    ''' </summary>
    Private pMDERule As Integer = 0
    ''' <summary>
    ''' Holds the 0 to 100 index. No property returns it; only the norm-based score derived from it
    ''' can be read.
    ''' </summary>
    Private pSLP_I6 As Double = -1
    Private pSLP_I6_NBS As Double = -1
    ''' <summary>
    ''' Becomes True only when ScoreItems gets past its item-count check.
    ''' </summary>
    Private pScored As Boolean = False
    Private pResponsesSet As Boolean = False


    Public ReadOnly Property SLEEP4Response() As Integer
        Get
            Return (pSLEEP4Response)
        End Get
    End Property

    Public ReadOnly Property SLEEP5Response() As Integer
        Get
            Return (pSLEEP5Response)
        End Get
    End Property

    Public ReadOnly Property SLEEP7Response() As Integer
        Get
            Return (pSLEEP7Response)
        End Get
    End Property

    Public ReadOnly Property SLEEP8Response() As Integer
        Get
            Return (pSLEEP8Response)
        End Get
    End Property

    Public ReadOnly Property SLEEP9Response() As Integer
        Get
            Return (pSLEEP9Response)
        End Get
    End Property

    Public ReadOnly Property SLEEP12Response() As Integer
        Get
            Return (pSLEEP12Response)
        End Get
    End Property


    Public Property estim_rule() As Integer
        Get
            Return (pMDERule)
        End Get
        Set(ByVal Value As Integer)
            'Value = 0 means estimate is computed if case has at least 6 substituent items
            'Value = 2 sets the minimum number of substituent items from 6 to 3
            If (Value = 0 Or Value = 2) Then pMDERule = Value Else pMDERule = 0
        End Set
    End Property

    Public Property recall_period() As Integer
        Get
            Return (pRecall)
        End Get
        Set(ByVal Value As Integer)
            ' Any value other than 0 or 1 silently falls back to 0 instead of raising an error.
            If (Value = 0 Or Value = 1) Then pRecall = Value Else pRecall = 0
        End Set
    End Property

    Public ReadOnly Property SLP_I6_NBS() As Double
        Get
            ' Rounds to two decimals on each read; the -1 marker comes back unchanged.
            Return (System.Math.Round(pSLP_I6_NBS, 2))
        End Get
    End Property

    Public ReadOnly Property Scored() As Boolean
        Get
            Return (pScored)
        End Get
    End Property

    Public ReadOnly Property ResponsesSet() As Boolean
        Get
            Return (pResponsesSet)
        End Get
    End Property

    ''' <summary>
    ''' Stores the raw answers as given, without range checks. ScoreItems must run afterwards before
    ''' any score is available.
    ''' </summary>
    Public Sub SetResponses(ByVal SLEEP4 As Integer, ByVal SLEEP5 As Integer, _
                            ByVal SLEEP7 As Integer, ByVal SLEEP8 As Integer, _
                            ByVal SLEEP9 As Integer, ByVal SLEEP12 As Integer)

        pSLEEP4Response = SLEEP4
        pSLEEP5Response = SLEEP5
        pSLEEP7Response = SLEEP7
        pSLEEP8Response = SLEEP8
        pSLEEP9Response = SLEEP9
        pSLEEP12Response = SLEEP12
        pResponsesSet = True
    End Sub


    Public Sub ScoreItems()
        Dim minval As Integer = 1
        Dim maxval As Integer = 5
        Dim n As Integer = -1
        Dim msum As Double = -1
        ' SLEEP4 and SLEEP12 are reversed, so 1 becomes 5 and 5 becomes 1. Any answer outside 1 to
        ' 5, such as 9, becomes -1 and then counts as missing in both the count and the mean.
        pSLEEP4Recoded = FlipAndRecode(pSLEEP4Response)
        pSLEEP5Recoded = Recode(pSLEEP5Response)
        pSLEEP7Recoded = Recode(pSLEEP7Response)
        pSLEEP8Recoded = Recode(pSLEEP8Response)
        pSLEEP9Recoded = Recode(pSLEEP9Response)
        pSLEEP12Recoded = FlipAndRecode(pSLEEP12Response)
        ' Clears earlier results first, so an early exit never leaves scores from a previous call.
        pSLP_I6 = -1
        pSLP_I6_NBS = -1
        pScored = False
        ' If SetResponses was never called, every item is -1, n is 0, and the method exits with
        ' Scored still False.
        n = GetSLP6N()
        If (pMDERule = 0) Then
            If (n < 6) Then Exit Sub
        ElseIf (pMDERule = 2) Then
            If (n < 3) Then Exit Sub
        End If
        msum = GetSLP6Mean()
        ' Rescales the 1 to 5 mean to 0 to 100. For example, all items recoded to 3 give (3 - 1) *
        ' 100 / 4 = 50.
        If (msum <> -1) Then pSLP_I6 = ((msum - minval) * 100) / (maxval - minval)
        If (pSLP_I6 <> -1) Then
			' Standardises the index to mean 50 and spread 10 with constants chosen by
			' recall_period. With recall 0, an index of 50 gives ((50 - 69.87646) / 19.67126) * 10
			' + 50, about 39.90.
			If (recall_period = 0) Then

				' Distance from for MOS Appendix C, p. 368

				pSLP_I6_NBS = (((pSLP_I6 - 69.87646) / 19.67126) * 10) + 50

			ElseIf (recall_period = 1) Then

				' Distance from for MOS Appendix C, p. 368

				pSLP_I6_NBS = (((pSLP_I6 - 70.36632) / 21.48332) * 10) + 50

			End If
		End If
        ' Reached only when enough items are valid, so True means the index and norm-based score
        ' were computed.
        pScored = True
    End Sub

    Public Sub New()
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

    ''' <summary>
    ''' Passes 1 to 5 through unchanged; everything else maps to -1.
    ''' </summary>
    Private Function Recode(ByVal responseToRecode As Integer) As Double
        Recode = -1
        If (responseToRecode >= 1 And responseToRecode <= 5) Then Recode = responseToRecode
    End Function

    ''' <summary>
    ''' Reverses the 1 to 5 scale with 6 minus the answer; for example, 2 gives 4. Out-of-range
    ''' answers give -1.
    ''' </summary>
    Private Function FlipAndRecode(ByVal responseToFlip As Integer) As Double
        FlipAndRecode = -1
        If (responseToFlip >= 1 And responseToFlip <= 5) Then FlipAndRecode = 6 - responseToFlip
    End Function

    ''' <summary>
    ''' Counts recoded items that are not -1; ScoreItems compares this count with the rule from
    ''' estim_rule.
    ''' </summary>
    Private Function GetSLP6N() As Integer
        GetSLP6N = 0
        If (pSLEEP4Recoded <> -1) Then GetSLP6N = GetSLP6N + 1
        If (pSLEEP5Recoded <> -1) Then GetSLP6N = GetSLP6N + 1
        If (pSLEEP7Recoded <> -1) Then GetSLP6N = GetSLP6N + 1
        If (pSLEEP8Recoded <> -1) Then GetSLP6N = GetSLP6N + 1
        If (pSLEEP9Recoded <> -1) Then GetSLP6N = GetSLP6N + 1
        If (pSLEEP12Recoded <> -1) Then GetSLP6N = GetSLP6N + 1
    End Function

    ''' <summary>
    ''' Averages only the valid recoded items, so missing ones add to neither the sum nor the
    ''' divisor. For example, 5, 4 and 3 with the rest missing give 12 / 3 = 4. Returns -1 when no
    ''' item is valid.
    ''' </summary>
    Private Function GetSLP6Mean() As Double
        Dim outsum As Double = -1
        Dim InN As Integer = 0
        Dim insum As Double = 0
        If (pSLEEP4Recoded <> -1) Then
            InN = InN + 1
            insum = insum + pSLEEP4Recoded
        End If
        If (pSLEEP5Recoded <> -1) Then
            InN = InN + 1
            insum = insum + pSLEEP5Recoded
        End If
        If (pSLEEP7Recoded <> -1) Then
            InN = InN + 1
            insum = insum + pSLEEP7Recoded
        End If
        If (pSLEEP8Recoded <> -1) Then
            InN = InN + 1
            insum = insum + pSLEEP8Recoded
        End If
        If (pSLEEP9Recoded <> -1) Then
            InN = InN + 1
            insum = insum + pSLEEP9Recoded
        End If
        If (pSLEEP12Recoded <> -1) Then
            InN = InN + 1
            insum = insum + pSLEEP12Recoded
        End If
        If (InN > 0) Then
            outsum = insum / InN
            Return (outsum)
        End If
        Return (-1)
    End Function


End Class
