' Holds one respondent's five MH item answers and a recall period, and turns a mental health scale
' score into an enhanced score through a fixed lookup table. Answers can be written one at a time
' through the properties or all at once through SetResponses. Both write the same private fields,
' so the later write wins. The recall period is clamped to 0 or 1 by SetRecallPeriod, but its
' property setter stores any value. The enhanced score and the Scored flag are read-only from
' outside and start at -1 and False.
Option Compare Text

''' <summary>
''' This class is used to hold enhanced scoring info for the MH-5.
''' </summary>
''' <remarks></remarks>
Public Class MHEnhancedScoring

#Region "Class Member Variables"
    Private p_authToken As String = "YOUR-AUTH-TOKEN"
    ''' <summary>
    ''' Each response starts at -1, which is not a valid answer, so an item that was never set can
    ''' be told apart from one that was answered.
    ''' </summary>
    Private p_MH01_Response As Integer = -1 ' HowLongHaveYouFeltFrustrated?
    Private p_MH02_Response As Integer = -1 ' HowLongHaveYouFeltNervous?
    Private p_MH03_Response As Integer = -1 ' HowLongHaveYouFeltCalm/Peaceful?
    Private p_MH04_Response As Integer = -1 ' HowLongHaveYouFeltDown?
    Private p_MH05_Response As Integer = -1 ' HowLongHaveYouFeltHappy?
    ''' <summary>
    ''' Defaults to 0, the same standard period that SetRecallPeriod falls back to; the RecallPeriod
    ''' setter below stores any integer without that check.
    ''' </summary>
    Private p_recallPeriod As Integer = 0
    ''' <summary>
    ''' Stays -1 while no enhanced score is stored, which matches the -1 that GetMHEnhancedScore
    ''' returns for an input it has no entry for.
    ''' </summary>
    Private p_MHEnhancedScore As Double = -1
    Private p_scored As Boolean = False

#End Region

#Region "Class Properties"

    Public Property MH01_Response() As Integer
        Get
            Return p_MH01_Response
        End Get
        Set(ByVal Value As Integer)
            p_MH01_Response = Value
        End Set
    End Property

    Public Property MH02_Response() As Integer
        Get
            Return p_MH02_Response
        End Get
        Set(ByVal Value As Integer)
            p_MH02_Response = Value
        End Set
    End Property

    Public Property MH03_Response() As Integer
        Get
            Return p_MH03_Response
        End Get
        Set(ByVal Value As Integer)
            p_MH03_Response = Value
        End Set
    End Property

    Public Property MH04_Response() As Integer
        Get
            Return p_MH04_Response
        End Get
        Set(ByVal Value As Integer)
            p_MH04_Response = Value
        End Set
    End Property

    Public Property MH05_Response() As Integer
        Get
            Return p_MH05_Response
        End Get
        Set(ByVal Value As Integer)
            p_MH05_Response = Value
        End Set
    End Property

    Public Property RecallPeriod() As Integer
        Get
            Return p_recallPeriod
        End Get
        Set(ByVal Value As Integer)
            p_recallPeriod = Value
        End Set
    End Property

    Public ReadOnly Property MHEnhancedScore() As Double
        Get
            Return p_MHEnhancedScore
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
    ''' Overwrites all five responses in MH01 to MH05 order. Nothing is range-checked here, so
    ''' out-of-range answers are stored as given.
    ''' </summary>
    Public Sub SetResponses(ByVal MH01_Response As Integer, _
                            ByVal MH02_Response As Integer, _
                            ByVal MH03_Response As Integer, _
                            ByVal MH04_Response As Integer, _
                            ByVal MH05_Response As Integer)
        p_MH01_Response = MH01_Response
        p_MH02_Response = MH02_Response
        p_MH03_Response = MH03_Response
        p_MH04_Response = MH04_Response
        p_MH05_Response = MH05_Response
    End Sub

    Public Sub SetRecallPeriod(ByVal RecallPeriod As Integer)
        '1 = Acute (Past 4 Weeks)
        '0 = Standard (Past 30 Days)
        If RecallPeriod >= 0 And RecallPeriod <= 1 Then
            p_recallPeriod = RecallPeriod
        Else
            p_recallPeriod = 0 'Standard recall Period. Since there is not difference in scoring, we use 30 days.
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Maps a scale score to its enhanced score: lower scale scores give higher enhanced scores,
    ''' from 0 at 100 up to 42.049 at 0.
    ''' </summary>
    Private Function GetMHEnhancedScore(ByVal MHScore As Double) As Double

        Dim dMHEnhancedScore As Double = -1

        ' Select Case on a Double matches only exact values, so only the 21 multiples of 5 from 0
        ' to 100 hit a case. For example, 85 gives 3.475, while 87.5 or 101 matches nothing and
        ' returns the -1 set above.
        Select Case MHScore

            Case 100
                dMHEnhancedScore = 0
            Case 95
                dMHEnhancedScore = 0.549
            Case 90
                dMHEnhancedScore = 1.883
            Case 85
                dMHEnhancedScore = 3.475
            Case 80
                dMHEnhancedScore = 5.108
            Case 75
                dMHEnhancedScore = 6.735
            Case 70
                dMHEnhancedScore = 8.349
            Case 65
                dMHEnhancedScore = 9.97
            Case 60
                dMHEnhancedScore = 11.639
            Case 55
                dMHEnhancedScore = 13.351
            Case 50
                dMHEnhancedScore = 15.124
            Case 45
                dMHEnhancedScore = 16.98
            Case 40
                dMHEnhancedScore = 18.938
            Case 35
                dMHEnhancedScore = 21.018
            Case 30
                dMHEnhancedScore = 23.245
            Case 25
                dMHEnhancedScore = 25.643
            Case 20
                dMHEnhancedScore = 28.251
            Case 15
                dMHEnhancedScore = 31.12
            Case 10
                dMHEnhancedScore = 34.309
            Case 5
                dMHEnhancedScore = 37.896
            Case 0
                dMHEnhancedScore = 42.049

        End Select

        Return dMHEnhancedScore
    End Function


End Class
