' Scores a six-item RIS set by checking each stored response against a list of allowed values and,
' when all six pass, adding them into one total. Responses arrive through the six properties or
' SetResponses, and Score must then be called before RIS6Score and Scored are read. A failed check
' only clears Scored, so RIS6Score still holds whatever an earlier successful call left, or -1 if
' there was none.
Option Compare Text

''' <summary>
''' This class is used to hold RIS6 Scoring info.
''' </summary>
''' <remarks></remarks>
Public Class RIS6Scoring

#Region "Class Member Variables"
    ''' <summary>
    ''' -1 is outside every allowed list in CanScoreItem, so a response that was never set makes
    ''' Score fail.
    ''' </summary>
    Private p_RIS1_Response As Integer = -1
    Private p_RIS2_Response As Integer = -1
    Private p_RIS3_Response As Integer = -1
    Private p_RIS4_Response As Integer = -1
    Private p_RIS5_Response As Integer = -1
    Private p_RIS6_Response As Integer = -1
    ''' <summary>
    ''' Stays -1 until a Score call passes all six checks.
    ''' </summary>
    Private p_RIS6Score As Double = -1
    Private p_scored As Boolean = False
#End Region

#Region "Class Properties"
    Public Property RIS1_Response() As Integer
        Get
            Return p_RIS1_Response
        End Get
        Set(ByVal Value As Integer)
            p_RIS1_Response = Value
        End Set
    End Property

    Public Property RIS2_Response() As Integer
        Get
            Return p_RIS2_Response
        End Get
        Set(ByVal Value As Integer)
            p_RIS2_Response = Value
        End Set
    End Property

    Public Property RIS3_Response() As Integer
        Get
            Return p_RIS3_Response
        End Get
        Set(ByVal Value As Integer)
            p_RIS3_Response = Value
        End Set
    End Property

    Public Property RIS4_Response() As Integer
        Get
            Return p_RIS4_Response
        End Get
        Set(ByVal Value As Integer)
            p_RIS4_Response = Value
        End Set
    End Property

    Public Property RIS5_Response() As Integer
        Get
            Return p_RIS5_Response
        End Get
        Set(ByVal Value As Integer)
            p_RIS5_Response = Value
        End Set
    End Property

    Public Property RIS6_Response() As Integer
        Get
            Return p_RIS6_Response
        End Get
        Set(ByVal Value As Integer)
            p_RIS6_Response = Value
        End Set
    End Property

    Public ReadOnly Property RIS6Score() As Double
        Get
            Return p_RIS6Score
        End Get
    End Property

    Public ReadOnly Property Scored() As Boolean
        Get
            Return p_scored
        End Get
    End Property
#End Region

#Region "Set Response Values"
    ''' <summary>
    ''' Replaces all six responses in RIS1 to RIS6 order without validating them; validation happens
    ''' only in Score.
    ''' </summary>
    Public Sub SetResponses(ByVal RIS1_Response As Integer, _
                    ByVal RIS2_Response As Integer, _
                    ByVal RIS3_Response As Integer, _
                    ByVal RIS4_Response As Integer, _
                    ByVal RIS5_Response As Integer, _
                    ByVal RIS6_Response As Integer)
        p_RIS1_Response = RIS1_Response
        p_RIS2_Response = RIS2_Response
        p_RIS3_Response = RIS3_Response
        p_RIS4_Response = RIS4_Response
        p_RIS5_Response = RIS5_Response
        p_RIS6_Response = RIS6_Response
    End Sub
#End Region

#Region "Score Functions"

    Public Sub Score()

            ' VB's And does not short-circuit, so all six checks run even after one fails; the
            ' result is the same either way.
            If CanScoreItem("RIS1_Response", p_RIS1_Response) And _
               CanScoreItem("RIS2_Response", p_RIS2_Response) And _
               CanScoreItem("RIS3_Response", p_RIS3_Response) And _
               CanScoreItem("RIS4_Response", p_RIS4_Response) And _
               CanScoreItem("RIS5_Response", p_RIS5_Response) And _
               CanScoreItem("RIS6_Response", p_RIS6_Response) Then

                ' The total is the plain sum of the accepted values, so it runs from 36 when every
                ' answer is 6 up to 78 when every answer is 13. For example, 6, 9, 10, 11, 13, 13
                ' sums to 62.
                p_RIS6Score = p_RIS1_Response + _
                                p_RIS2_Response + _
                                p_RIS3_Response + _
                                p_RIS4_Response + _
                                p_RIS5_Response + _
                                p_RIS6_Response

                'Success
            Else
                'Fail 
                p_scored = False
                ' Leaving here skips the line that sets Scored to True, so the flag is True only
                ' after a full pass.
                Exit Sub
            End If
            p_scored = True

    End Sub

    ''' <summary>
    ''' Checks one response against the value list for its item name. pdRawScore is compared
    ''' exactly, and a name that matches neither case falls out of the Select and returns the
    ''' Boolean default, False.
    ''' </summary>
    Private Function CanScoreItem(ByVal itemName As String, ByVal pdRawScore As Double) As Boolean
        Select Case itemName
            Case "RIS1_Response", "RIS3_Response"
                If pdRawScore = 6 Or pdRawScore = 8 Or pdRawScore = 10 Or pdRawScore = 11 Or pdRawScore = 13 Then
                    Return True
                Else
                    Return False
                End If
            ' Items 2, 4, 5 and 6 accept 9 where items 1 and 3 accept 8; the other four allowed
            ' values (6, 10, 11 and 13) are shared by all six items.
            Case "RIS2_Response", "RIS4_Response", "RIS5_Response", "RIS6_Response"
                If pdRawScore = 6 Or pdRawScore = 9 Or pdRawScore = 10 Or pdRawScore = 11 Or pdRawScore = 13 Then
                    Return True
                Else
                    Return False
                End If
        End Select
    End Function
#End Region

End Class
