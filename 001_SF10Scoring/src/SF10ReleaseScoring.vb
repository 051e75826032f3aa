''' <summary>
''' Scores ten survey answers into two norm-based summary scores, PHS and PSS, each built from a
''' different five-item group. A caller passes all ten answers to SetResponses, which stores them
''' only when none is -1, and then calls ScoreItems. ScoreItems recodes each stored answer onto a
''' 1-to-6 range, sums each group, standardizes each sum with a fixed mean and standard deviation,
''' and maps it to a scale with 50 at the mean and 10 points per standard deviation. The interface
''' exposes the raw answers, recoded items, scores and two status flags as read-only properties. The
''' class keeps all of this in private fields that the two calls share.
''' </summary>
Public Interface iSF10ReleaseScoring
    ReadOnly Property GHGLOBAL_Response() As Double
    ReadOnly Property PFSOME_Response() As Double
    ReadOnly Property PFBEND_Response() As Double
    ReadOnly Property RPKIND_Response() As Double
    ReadOnly Property REBKIND_Response() As Double
    ReadOnly Property BPGLOBAL_Response() As Double
    ReadOnly Property SEFRIEND_Response() As Double
    ReadOnly Property SEOVERAL_Response() As Double
    ReadOnly Property MHUPSET_Response() As Double
    ReadOnly Property BEGLOBAL_Response() As Double
    ReadOnly Property GHGLOBAL_Recoded() As Double
    ReadOnly Property PFSOME_Recoded() As Double
    ReadOnly Property PFBEND_Recoded() As Double
    ReadOnly Property RPKIND_Recoded() As Double
    ReadOnly Property REBKIND_Recoded() As Double
    ReadOnly Property BPGLOBAL_Recoded() As Double
    ReadOnly Property SEFRIEND_Recoded() As Double
    ReadOnly Property SEOVERAL_Recoded() As Double
    ReadOnly Property MHUPSET_Recoded() As Double
    ReadOnly Property BEGLOBAL_Recoded() As Double
    ReadOnly Property PHSScore() As Double
    ReadOnly Property PSSScore() As Double
    ReadOnly Property Scored() As Boolean
    ReadOnly Property ResponsesSet() As Boolean
    Sub SetResponses(ByVal pdGHGLOBAL As Double, ByVal pdPFSOME As Double, ByVal pdPFBEND As Double, ByVal pdRPKIND As Double, ByVal pdREBKIND As Double, ByVal pdBPGLOBAL As Double, ByVal pdSEFRIEND As Double, ByVal pdSEOVERAL As Double, ByVal pdMHUPSET As Double, ByVal pdBEGLOBAL As Double)
    Sub ScoreItems()
End Interface

''' <summary>
''' One instance holds one set of answers at a time. Stored answers change only when SetResponses
''' accepts a call. Every ScoreItems call overwrites all ten recoded fields, both scores and Scored,
''' so the results always reflect the last ScoreItems call rather than the last SetResponses call.
''' </summary>
Public Class SF10ReleaseScoring
    Implements iSF10ReleaseScoring

    ' Constants
    Private Const CANNOT_COMPUTE As Double = -32767 ' Must set this constant here to ensure the value is not changed
    ''' <summary>
    ''' Serves both as the "no answer" marker on input and the failed-recode marker on output; it is
    ''' compared against Double values after widening to -1.0.
    ''' </summary>
    Private Const ITEM_INVALID As Integer = -1
    Private Const STAT_SUCCESS As Long = 0

    ' RELEASE Normative values
    Private Const PHS10_MEAN As Double = 27.3525139
    Private Const PSS10_MEAN As Double = 24.2583251
    Private Const PHS10_SD As Double = 3.6706635
    Private Const PSS10_SD As Double = 4.674949

    ' Survey Form 10 Items
    Private piGHGLOBAL_Response As Double = ITEM_INVALID
    Private piPFSOME_Response As Double = ITEM_INVALID
    Private piPFBEND_Response As Double = ITEM_INVALID
    Private piRPKIND_Response As Double = ITEM_INVALID
    Private piREBKIND_Response As Double = ITEM_INVALID
    Private piBPGLOBAL_Response As Double = ITEM_INVALID
    Private piSEFRIEND_Response As Double = ITEM_INVALID
    Private piSEOVERAL_Response As Double = ITEM_INVALID
    Private piMHUPSET_Response As Double = ITEM_INVALID
    Private piBEGLOBAL_Response As Double = ITEM_INVALID

    ''' <summary>
    ''' Written only by RecodeItems, so they read 0 until the first ScoreItems call.
    ''' </summary>
    Private pdGHGLOBAL_Recoded As Double
    Private pdPFSOME_Recoded As Double
    Private pdPFBEND_Recoded As Double
    Private pdRPKIND_Recoded As Double
    Private pdREBKIND_Recoded As Double
    Private pdBPGLOBAL_Recoded As Double
    Private pdSEFRIEND_Recoded As Double
    Private pdSEOVERAL_Recoded As Double
    Private pdMHUPSET_Recoded As Double
    Private pdBEGLOBAL_Recoded As Double

    ''' <summary>
    ''' Both scores stay 0 and Scored stays False until ScoreItems runs.
    ''' </summary>
    Private pdPHSScore As Double
    Private pdPSSScore As Double
    Private pbScored As Boolean = False
    ''' <summary>
    ''' Reflects only whether the latest SetResponses call was accepted; ScoreItems never reads it.
    ''' </summary>
    Private pbResponsesSet As Boolean

#Region "Properties"


    Public ReadOnly Property GHGLOBAL_Response() As Double Implements iSF10ReleaseScoring.GHGLOBAL_Response
        Get
            GHGLOBAL_Response = piGHGLOBAL_Response
        End Get
    End Property

    Public ReadOnly Property PFSOME_Response() As Double Implements iSF10ReleaseScoring.PFSOME_Response
        Get
            PFSOME_Response = piPFSOME_Response
        End Get
    End Property

    Public ReadOnly Property PFBEND_Response() As Double Implements iSF10ReleaseScoring.PFBEND_Response
        Get
            PFBEND_Response = piPFBEND_Response
        End Get
    End Property

    Public ReadOnly Property RPKIND_Response() As Double Implements iSF10ReleaseScoring.RPKIND_Response
        Get
            RPKIND_Response = piRPKIND_Response
        End Get
    End Property

    Public ReadOnly Property REBKIND_Response() As Double Implements iSF10ReleaseScoring.REBKIND_Response
        Get
            REBKIND_Response = piREBKIND_Response
        End Get
    End Property

    Public ReadOnly Property BPGLOBAL_Response() As Double Implements iSF10ReleaseScoring.BPGLOBAL_Response
        Get
            BPGLOBAL_Response = piBPGLOBAL_Response
        End Get
    End Property

    Public ReadOnly Property SEFRIEND_Response() As Double Implements iSF10ReleaseScoring.SEFRIEND_Response
        Get
            SEFRIEND_Response = piSEFRIEND_Response
        End Get
    End Property

    Public ReadOnly Property SEOVERAL_Response() As Double Implements iSF10ReleaseScoring.SEOVERAL_Response
        Get
            SEOVERAL_Response = piSEOVERAL_Response
        End Get
    End Property

    Public ReadOnly Property MHUPSET_Response() As Double Implements iSF10ReleaseScoring.MHUPSET_Response
        Get
            MHUPSET_Response = piMHUPSET_Response
        End Get
    End Property

    Public ReadOnly Property BEGLOBAL_Response() As Double Implements iSF10ReleaseScoring.BEGLOBAL_Response
        Get
            BEGLOBAL_Response = piBEGLOBAL_Response
        End Get
    End Property

    Public ReadOnly Property GHGLOBAL_Recoded() As Double Implements iSF10ReleaseScoring.GHGLOBAL_Recoded
        Get
            GHGLOBAL_Recoded = pdGHGLOBAL_Recoded
        End Get
    End Property

    Public ReadOnly Property PFSOME_Recoded() As Double Implements iSF10ReleaseScoring.PFSOME_Recoded
        Get
            PFSOME_Recoded = pdPFSOME_Recoded
        End Get
    End Property

    Public ReadOnly Property PFBEND_Recoded() As Double Implements iSF10ReleaseScoring.PFBEND_Recoded
        Get
            PFBEND_Recoded = pdPFBEND_Recoded
        End Get
    End Property

    Public ReadOnly Property RPKIND_Recoded() As Double Implements iSF10ReleaseScoring.RPKIND_Recoded
        Get
            RPKIND_Recoded = pdRPKIND_Recoded
        End Get
    End Property

    Public ReadOnly Property REBKIND_Recoded() As Double Implements iSF10ReleaseScoring.REBKIND_Recoded
        Get
            REBKIND_Recoded = pdREBKIND_Recoded
        End Get
    End Property

    Public ReadOnly Property BPGLOBAL_Recoded() As Double Implements iSF10ReleaseScoring.BPGLOBAL_Recoded
        Get
            BPGLOBAL_Recoded = pdBPGLOBAL_Recoded
        End Get
    End Property

    Public ReadOnly Property SEFRIEND_Recoded() As Double Implements iSF10ReleaseScoring.SEFRIEND_Recoded
        Get
            SEFRIEND_Recoded = pdSEFRIEND_Recoded
        End Get
    End Property

    Public ReadOnly Property SEOVERAL_Recoded() As Double Implements iSF10ReleaseScoring.SEOVERAL_Recoded
        Get
            SEOVERAL_Recoded = pdSEOVERAL_Recoded
        End Get
    End Property

    Public ReadOnly Property MHUPSET_Recoded() As Double Implements iSF10ReleaseScoring.MHUPSET_Recoded
        Get
            MHUPSET_Recoded = pdMHUPSET_Recoded
        End Get
    End Property

    Public ReadOnly Property BEGLOBAL_Recoded() As Double Implements iSF10ReleaseScoring.BEGLOBAL_Recoded
        Get
            BEGLOBAL_Recoded = pdBEGLOBAL_Recoded
        End Get
    End Property

    Public ReadOnly Property PHSScore() As Double Implements iSF10ReleaseScoring.PHSScore
        Get
            PHSScore = pdPHSScore
        End Get
    End Property

    Public ReadOnly Property PSSScore() As Double Implements iSF10ReleaseScoring.PSSScore
        Get
            PSSScore = pdPSSScore
        End Get
    End Property

    Public ReadOnly Property Scored() As Boolean Implements iSF10ReleaseScoring.Scored
        Get
            Scored = pbScored
        End Get
    End Property

    Public ReadOnly Property ResponsesSet() As Boolean Implements iSF10ReleaseScoring.ResponsesSet
        Get
            ResponsesSet = pbResponsesSet
        End Get
    End Property

#End Region

#Region "Methods"

    ' Set the SF10 responses
    Public Sub SetResponses(ByVal piGHGLOBAL As Double, _
                            ByVal piPFSOME As Double, _
                            ByVal piPFBEND As Double, _
                            ByVal piRPKIND As Double, _
                            ByVal piREBKIND As Double, _
                            ByVal piBPGLOBAL As Double, _
                            ByVal piSEFRIEND As Double, _
                            ByVal piSEOVERAL As Double, _
                            ByVal piMHUPSET As Double, _
                            ByVal piBEGLOBAL As Double) Implements iSF10ReleaseScoring.SetResponses
        ' All ten answers must differ from -1 before any of them is stored. Out-of-range values
        ' other than -1, such as 0 or 9, pass this check and are rejected only later, when
        ' RecodeItems sends them to Case Else.
        If piGHGLOBAL <> ITEM_INVALID And _
           piPFSOME <> ITEM_INVALID And _
           piPFBEND <> ITEM_INVALID And _
           piRPKIND <> ITEM_INVALID And _
           piREBKIND <> ITEM_INVALID And _
           piBPGLOBAL <> ITEM_INVALID And _
           piSEFRIEND <> ITEM_INVALID And _
           piSEOVERAL <> ITEM_INVALID And _
           piMHUPSET <> ITEM_INVALID And _
           piBEGLOBAL <> ITEM_INVALID Then

            ' The assignments run only after all ten answers have passed, so a rejected call never
            ' leaves a partly updated set.
            piGHGLOBAL_Response = piGHGLOBAL
            piPFSOME_Response = piPFSOME
            piPFBEND_Response = piPFBEND
            piRPKIND_Response = piRPKIND
            piREBKIND_Response = piREBKIND
            piBPGLOBAL_Response = piBPGLOBAL
            piSEFRIEND_Response = piSEFRIEND
            piSEOVERAL_Response = piSEOVERAL
            piMHUPSET_Response = piMHUPSET
            piBEGLOBAL_Response = piBEGLOBAL

            pbResponsesSet = True

        Else
            ' Only the flag changes here. The answers from an earlier accepted call, or the
            ' initial -1 values, remain stored, and ScoreItems will score those.
            pbResponsesSet = False
        End If
    End Sub

    ''' <summary>
    ''' Maps each stored answer onto 1 to 6 using an item-specific table. Four-choice items step by
    ''' about 1.67 (1, 2.67, 4.33, 6), five-choice items by 1.25, and the six-choice item by 1. Any
    ''' answer outside an item's choices becomes ITEM_INVALID, which bCanScore then detects.
    ''' </summary>
    Private Sub RecodeItems()
        ' This is the reversed five-choice table: answer 1 gives 6 and answer 5 gives 1. SEFRIEND,
        ' SEOVERAL and BEGLOBAL use the same direction, while MHUPSET runs the other way.
        Select Case piGHGLOBAL_Response
            Case 1
                pdGHGLOBAL_Recoded = 6
            Case 2
                pdGHGLOBAL_Recoded = 4.75
            Case 3
                pdGHGLOBAL_Recoded = 3.5
            Case 4
                pdGHGLOBAL_Recoded = 2.25
            Case 5
                pdGHGLOBAL_Recoded = 1
            Case Else
                pdGHGLOBAL_Recoded = ITEM_INVALID
        End Select
        ' This four-choice table runs upward and is repeated for PFBEND, RPKIND and REBKIND; an
        ' answer of 5 falls to Case Else.
        Select Case piPFSOME_Response
            Case 1
                pdPFSOME_Recoded = 1
            Case 2
                pdPFSOME_Recoded = 2.67
            Case 3
                pdPFSOME_Recoded = 4.33
            Case 4
                pdPFSOME_Recoded = 6.0
            Case Else
                pdPFSOME_Recoded = ITEM_INVALID
        End Select
        Select Case piPFBEND_Response
            Case 1
                pdPFBEND_Recoded = 1
            Case 2
                pdPFBEND_Recoded = 2.67
            Case 3
                pdPFBEND_Recoded = 4.33
            Case 4
                pdPFBEND_Recoded = 6.0
            Case Else
                pdPFBEND_Recoded = ITEM_INVALID
        End Select
        Select Case piRPKIND_Response
            Case 1
                pdRPKIND_Recoded = 1
            Case 2
                pdRPKIND_Recoded = 2.67
            Case 3
                pdRPKIND_Recoded = 4.33
            Case 4
                pdRPKIND_Recoded = 6.0
            Case Else
                pdRPKIND_Recoded = ITEM_INVALID
        End Select
        Select Case piREBKIND_Response
            Case 1
                pdREBKIND_Recoded = 1
            Case 2
                pdREBKIND_Recoded = 2.67
            Case 3
                pdREBKIND_Recoded = 4.33
            Case 4
                pdREBKIND_Recoded = 6.0
            Case Else
                pdREBKIND_Recoded = ITEM_INVALID
        End Select
        ' The only six-choice item, scored in reverse with whole steps: answer 2 gives 5 and
        ' answer 6 gives 1. An answer of 6 is invalid for every other item.
        Select Case piBPGLOBAL_Response
            Case 1
                pdBPGLOBAL_Recoded = 6
            Case 2
                pdBPGLOBAL_Recoded = 5
            Case 3
                pdBPGLOBAL_Recoded = 4
            Case 4
                pdBPGLOBAL_Recoded = 3
            Case 5
                pdBPGLOBAL_Recoded = 2
            Case 6
                pdBPGLOBAL_Recoded = 1
            Case Else
                pdBPGLOBAL_Recoded = ITEM_INVALID
        End Select
        Select Case piSEFRIEND_Response
            Case 1
                pdSEFRIEND_Recoded = 6
            Case 2
                pdSEFRIEND_Recoded = 4.75
            Case 3
                pdSEFRIEND_Recoded = 3.5
            Case 4
                pdSEFRIEND_Recoded = 2.25
            Case 5
                pdSEFRIEND_Recoded = 1
            Case Else
                pdSEFRIEND_Recoded = ITEM_INVALID
        End Select
        Select Case piSEOVERAL_Response
            Case 1
                pdSEOVERAL_Recoded = 6
            Case 2
                pdSEOVERAL_Recoded = 4.75
            Case 3
                pdSEOVERAL_Recoded = 3.5
            Case 4
                pdSEOVERAL_Recoded = 2.25
            Case 5
                pdSEOVERAL_Recoded = 1
            Case Else
                pdSEOVERAL_Recoded = ITEM_INVALID
        End Select
        ' Mirror of the GHGLOBAL table: here answer 4 gives 4.75, not 2.25.
        Select Case piMHUPSET_Response
            Case 1
                pdMHUPSET_Recoded = 1
            Case 2
                pdMHUPSET_Recoded = 2.25
            Case 3
                pdMHUPSET_Recoded = 3.5
            Case 4
                pdMHUPSET_Recoded = 4.75
            Case 5
                pdMHUPSET_Recoded = 6
            Case Else
                pdMHUPSET_Recoded = ITEM_INVALID
        End Select
        Select Case piBEGLOBAL_Response
            Case 1
                pdBEGLOBAL_Recoded = 6
            Case 2
                pdBEGLOBAL_Recoded = 4.75
            Case 3
                pdBEGLOBAL_Recoded = 3.5
            Case 4
                pdBEGLOBAL_Recoded = 2.25
            Case 5
                pdBEGLOBAL_Recoded = 1.0
            Case Else
                pdBEGLOBAL_Recoded = ITEM_INVALID
        End Select

    End Sub

    ''' <summary>
    ''' Recodes first, so the validity checks always see the current answers. It then either
    ''' computes both scores or sets both to CANNOT_COMPUTE, and both paths assign Scored. Calling
    ''' it again without a new SetResponses call gives the same result.
    ''' </summary>
    Public Sub ScoreItems() Implements iSF10ReleaseScoring.ScoreItems
        Dim dPHSRawScore As Double
        Dim dPSSRawScore As Double
        Dim dPHSZScore As Double
        Dim dPSSZScore As Double

        ' Recode the raw responses into standardized items
        Call RecodeItems()

        ' Every one of the ten recoded items must be valid. A single invalid item blocks both
        ' scores, even if the other group is complete.
        If bCanScore(pdGHGLOBAL_Recoded) And _
           bCanScore(pdPFSOME_Recoded) And _
           bCanScore(pdPFBEND_Recoded) And _
           bCanScore(pdRPKIND_Recoded) And _
           bCanScore(pdREBKIND_Recoded) And _
           bCanScore(pdBPGLOBAL_Recoded) And _
           bCanScore(pdSEFRIEND_Recoded) And _
           bCanScore(pdSEOVERAL_Recoded) And _
           bCanScore(pdMHUPSET_Recoded) And _
           bCanScore(pdBEGLOBAL_Recoded) Then

            ' Each of the five terms is between 1 and 6, so the sum lies between 5 and 30. For
            ' example, answers GHGLOBAL 1, PFSOME 4, PFBEND 4, RPKIND 4 and BPGLOBAL 1 each recode
            ' to 6, giving a sum of 30.
            dPHSRawScore = pdGHGLOBAL_Recoded + _
                           pdPFSOME_Recoded + _
                           pdPFBEND_Recoded + _
                           pdRPKIND_Recoded + _
                           pdBPGLOBAL_Recoded

            ' REBKIND uses the four-choice table and the other four use five-choice tables; this
            ' sum also ranges from 5 to 30.
            dPSSRawScore = pdREBKIND_Recoded + _
                           pdSEFRIEND_Recoded + _
                           pdSEOVERAL_Recoded + _
                           pdMHUPSET_Recoded + _
                           pdBEGLOBAL_Recoded

            ' Standardize the Sums to "Z"-scores
            dPHSZScore = StandardizeScores(dPHSRawScore, PHS10_MEAN, PHS10_SD)
            ' For example, a PSS sum of 20 gives (20 - 24.2583251) / 4.674949 ≈ -0.911, which the
            ' next step turns into about 40.9.
            dPSSZScore = StandardizeScores(dPSSRawScore, PSS10_MEAN, PSS10_SD)

            ' Calculate Norm-Based scores
            pdPHSScore = CalculateNormBasedScore(dPHSZScore)
            ' No floor is applied in this class, so low sums give negative scores; a PHS sum of 5
            ' yields about -10.9.
            pdPSSScore = CalculateNormBasedScore(dPSSZScore)

            ' Within this branch, Scored becomes False only when a norm-based score equals the
            ' sentinel; any other value, including a negative one, counts as scored.
            If pdPHSScore = CANNOT_COMPUTE Or pdPSSScore = CANNOT_COMPUTE Then
                pbScored = False
            Else
                pbScored = True
            End If

        Else ' items were marked as invalid
            ' The sentinel goes into both scores together, so a caller never gets one score while
            ' some item is invalid.
            pdPHSScore = CANNOT_COMPUTE
            pdPSSScore = CANNOT_COMPUTE
            pbScored = False
        End If

    End Sub

    ''' <summary>
    ''' Exact equality works because RecodeItems assigns either a table value between 1 and 6 or
    ''' exactly ITEM_INVALID.
    ''' </summary>
    Private Function bCanScore(ByVal pdRawScore As Double) As Boolean
        If pdRawScore = ITEM_INVALID Then
            bCanScore = False
        Else
            bCanScore = True
        End If
    End Function

    ''' <summary>
    ''' Linear map with 50 at z = 0 and 10 points per standard deviation: z = 1 gives 60 and z = -2
    ''' gives 30. If the expression throws, the result is CANNOT_COMPUTE instead.
    ''' </summary>
    Private Function CalculateNormBasedScore(ByVal pdZScore As Double) As Double
        Try
            CalculateNormBasedScore = ((pdZScore * 10) + 50)
        Catch InnerEx As Exception
            CalculateNormBasedScore = CANNOT_COMPUTE
        End Try

    End Function

    ''' <summary>
    ''' Returns the distance of the sum from the mean in standard-deviation units. For example, a
    ''' PHS sum of 30 gives (30 - 27.3525139) / 3.6706635 ≈ 0.721, or about 57.2 after rescaling. If
    ''' the division throws, the result is CANNOT_COMPUTE.
    ''' </summary>
    Private Function StandardizeScores(ByVal pdScaleScore As Double, _
                                       ByVal pdMean As Double, _
                                       ByVal pdStdDeviation As Double) As Double
        Try
            StandardizeScores = (pdScaleScore - pdMean) / pdStdDeviation
        Catch InnerEx As Exception
            StandardizeScores = CANNOT_COMPUTE
        End Try
    End Function
#End Region

End Class
