' Holds two small scorers with the same shape. ACTScoring adds five answers of 1 to 5, and
' HIT6Scoring maps six answers of 1 to 5 onto fixed weights and adds the weights. In each, answers
' are stored through the properties or SetResponses, and Score checks every answer before
' computing anything; only after that are the score and the Scored flag meaningful. A failed check
' sets Scored to False and leaves the previous score in place, so callers test Scored first, as
' ScoreResponses in the scoring module does before copying a score into its results.
Option Compare Text


Public Class ACTScoring

#Region "Class Member Variables"
    ''' <summary>
    ''' Answers start at -1, below the accepted range of 1 to 5, so an answer that was never set
    ''' fails CanScoreItem.
    ''' </summary>
    Private p_ACT1_Response As Integer = -1
    Private p_ACT2_Response As Integer = -1
    Private p_ACT3_Response As Integer = -1
    Private p_ACT4_Response As Integer = -1
    Private p_ACT5_Response As Integer = -1
    ''' <summary>
    ''' Stays -1 until a Score call passes all five checks.
    ''' </summary>
    Private p_ACTScore As Double = -1
    Private p_scored As Boolean = False
#End Region

#Region "Class Properties"
    Public Property ACT1_Response() As Integer
        Get
            Return p_ACT1_Response
        End Get
        Set(ByVal Value As Integer)
            p_ACT1_Response = Value
        End Set
    End Property

    Public Property ACT2_Response() As Integer
        Get
            Return p_ACT2_Response
        End Get
        Set(ByVal Value As Integer)
            p_ACT2_Response = Value
        End Set
    End Property

    Public Property ACT3_Response() As Integer
        Get
            Return p_ACT3_Response
        End Get
        Set(ByVal Value As Integer)
            p_ACT3_Response = Value
        End Set
    End Property

    Public Property ACT4_Response() As Integer
        Get
            Return p_ACT4_Response
        End Get
        Set(ByVal Value As Integer)
            p_ACT4_Response = Value
        End Set
    End Property

    Public Property ACT5_Response() As Integer
        Get
            Return p_ACT5_Response
        End Get
        Set(ByVal Value As Integer)
            p_ACT5_Response = Value
        End Set
    End Property

    Public ReadOnly Property ACTScore() As Double
        Get
            Return p_ACTScore
        End Get
    End Property

    Public ReadOnly Property Scored() As Boolean
        Get
            Return p_scored
        End Get
    End Property
#End Region

#Region "Functions"
    Public Sub SetResponses(ByVal ACT1_Response As Integer, _
                        ByVal ACT2_Response As Integer, _
                        ByVal ACT3_Response As Integer, _
                        ByVal ACT4_Response As Integer, _
                        ByVal ACT5_Response As Integer)
        p_ACT1_Response = ACT1_Response
        p_ACT2_Response = ACT2_Response
        p_ACT3_Response = ACT3_Response
        p_ACT4_Response = ACT4_Response
        p_ACT5_Response = ACT5_Response
    End Sub

#Region "Score Functions"
    Public Sub Score()
        ' All five checks are evaluated because And does not short-circuit; any answer outside 1
        ' to 5 sends control to the failure branch.
        If CanScoreItem("ACT1_Response", p_ACT1_Response) And _
            CanScoreItem("ACT2_Response", p_ACT2_Response) And _
            CanScoreItem("ACT3_Response", p_ACT3_Response) And _
            CanScoreItem("ACT4_Response", p_ACT4_Response) And _
            CanScoreItem("ACT5_Response", p_ACT5_Response) Then

            ' Plain sum of five answers of 1 to 5, so totals run from 5 to 25. For example,
            ' answers 5, 4, 4, 3, 5 give 21.
            p_ACTScore = p_ACT1_Response + _
                                p_ACT2_Response + _
                                p_ACT3_Response + _
                                p_ACT4_Response + _
                                p_ACT5_Response

            'Success
        Else
            'Fail 
            p_scored = False
            Exit Sub
        End If
        p_scored = True
    End Sub

    ''' <summary>
    ''' Accepts a value only when it lies from 1 to 5 inclusive, and the same range applies to every
    ''' item. A fractional Double such as 2.5 would also pass this test.
    ''' </summary>
    Private Function CanScoreItem(ByVal itemName As String, ByVal pdRawScore As Double) As Boolean
        If pdRawScore < 1 Or pdRawScore > 5 Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region

#End Region

End Class


Public Class HIT6Scoring

#Region "Class Member Variables"
    Private p_HIT1_Response As Integer = -1
    Private p_HIT2_Response As Integer = -1
    Private p_HIT3_Response As Integer = -1
    Private p_HIT4_Response As Integer = -1
    Private p_HIT5_Response As Integer = -1
    Private p_HIT6_Response As Integer = -1
    ''' <summary>
    ''' Stays -1 until Score passes all six checks; after that it holds the weighted total.
    ''' </summary>
    Private p_HITScore As Double = -1
    Private p_scored As Boolean = False
#End Region

#Region "Class Properties"
    Public Property HIT1_Response() As Integer
        Get
            Return p_HIT1_Response
        End Get
        Set(ByVal Value As Integer)
            p_HIT1_Response = Value
        End Set
    End Property

    Public Property HIT2_Response() As Integer
        Get
            Return p_HIT2_Response
        End Get
        Set(ByVal Value As Integer)
            p_HIT2_Response = Value
        End Set
    End Property

    Public Property HIT3_Response() As Integer
        Get
            Return p_HIT3_Response
        End Get
        Set(ByVal Value As Integer)
            p_HIT3_Response = Value
        End Set
    End Property

    Public Property HIT4_Response() As Integer
        Get
            Return p_HIT4_Response
        End Get
        Set(ByVal Value As Integer)
            p_HIT4_Response = Value
        End Set
    End Property

    Public Property HIT5_Response() As Integer
        Get
            Return p_HIT5_Response
        End Get
        Set(ByVal Value As Integer)
            p_HIT5_Response = Value
        End Set
    End Property

    Public Property HIT6_Response() As Integer
        Get
            Return p_HIT6_Response
        End Get
        Set(ByVal Value As Integer)
            p_HIT6_Response = Value
        End Set
    End Property

    Public ReadOnly Property HITScore() As Double
        Get
            Return p_HITScore
        End Get
    End Property

    Public ReadOnly Property Scored() As Boolean
        Get
            Return p_scored
        End Get
    End Property
#End Region

#Region "Set Response Values"
    Public Sub SetResponses(ByVal HIT1_Response As Integer, _
                    ByVal HIT2_Response As Integer, _
                    ByVal HIT3_Response As Integer, _
                    ByVal HIT4_Response As Integer, _
                    ByVal HIT5_Response As Integer, _
                    ByVal HIT6_Response As Integer)
        p_HIT1_Response = HIT1_Response
        p_HIT2_Response = HIT2_Response
        p_HIT3_Response = HIT3_Response
        p_HIT4_Response = HIT4_Response
        p_HIT5_Response = HIT5_Response
        p_HIT6_Response = HIT6_Response
    End Sub
#End Region

#Region "Score Functions"
    Public Sub Score()
        ' Every answer must be from 1 to 5 before any weight is looked up, so GetScoreForResponse
        ' is only reached with values it has a case for.
        If CanScoreItem("HIT1_Response", p_HIT1_Response) And _
            CanScoreItem("HIT2_Response", p_HIT2_Response) And _
            CanScoreItem("HIT3_Response", p_HIT3_Response) And _
            CanScoreItem("HIT4_Response", p_HIT4_Response) And _
            CanScoreItem("HIT5_Response", p_HIT5_Response) And _
            CanScoreItem("HIT6_Response", p_HIT6_Response) Then

            ' Each answer is replaced by its weight and the weights are summed, so totals run from
            ' 36 (all answers 1) to 78 (all answers 5). For example, answers 1, 2, 3, 4, 5, 5 give
            ' 6 + 8 + 10 + 11 + 13 + 13 = 61.
            p_HITScore = GetScoreForResponse(p_HIT1_Response) + _
                                GetScoreForResponse(p_HIT2_Response) + _
                                GetScoreForResponse(p_HIT3_Response) + _
                                GetScoreForResponse(p_HIT4_Response) + _
                                GetScoreForResponse(p_HIT5_Response) + _
                                GetScoreForResponse(p_HIT6_Response)
            'Success
        Else
            'Fail 
            p_scored = False
            Exit Sub
        End If
        p_scored = True
    End Sub

    Private Function CanScoreItem(ByVal itemName As String, ByVal pdRawScore As Double) As Boolean
        If pdRawScore < 1 Or pdRawScore > 5 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Fixed weight table: answers 1, 2, 3, 4 and 5 map to 6, 8, 10, 11 and 13. The steps are
    ''' uneven: 2 between the lower answers and 1 from answer 3 to answer 4.
    ''' </summary>
    Private Function GetScoreForResponse(ByVal rawResponse As Integer) As Integer
        Dim iScore As Integer = 0
        Select Case rawResponse
            Case 1  'Value of the response
                iScore = 6
            Case 2
                iScore = 8
            Case 3
                iScore = 10
            Case 4
                iScore = 11
            Case 5
                iScore = 13
            ' Any other value gives 0, but Score only calls this after CanScoreItem has accepted
            ' all six answers.
            Case Else
                iScore = 0

        End Select
        Return iScore
    End Function
#End Region

End Class
