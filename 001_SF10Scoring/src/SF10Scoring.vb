''' <summary>
''' Scores ten whole-number survey answers into two norm-based summary scores, PHS and PSS.
''' SetResponses stores all ten answers only when none is -1. ScoreItems then recodes each stored
''' answer onto 1 to 6, sums two five-item groups, standardizes each sum with fixed constants, maps
''' it to 50 plus 10 per standard deviation, and raises any negative result to 0. The interface
''' exposes raw answers, recoded items, the two scores and two status flags as read-only properties,
''' all read from private fields that the two methods share.
''' </summary>
Public Interface iSF10Scoring
    ReadOnly Property PFSOME_Response() As Integer
    ReadOnly Property PFBEND_Response() As Integer
    ReadOnly Property RPKIND_Response() As Integer
    ReadOnly Property REBKIND_Response() As Integer
    ReadOnly Property BPGLOBAL_Response() As Integer
    ReadOnly Property SEFRND2_Response() As Integer
    ReadOnly Property SESELF_Response() As Integer
    ReadOnly Property GHLSHLTH_Response() As Integer
    ReadOnly Property MHUPSET_Response() As Integer
    ReadOnly Property BECLUMSY_Response() As Integer
    ReadOnly Property PFSOME_Recoded() As Double
    ReadOnly Property PFBEND_Recoded() As Double
    ReadOnly Property RPKIND_Recoded() As Double
    ReadOnly Property REBKIND_Recoded() As Double
    ReadOnly Property BPGLOBAL_Recoded() As Double
    ReadOnly Property SEFRND2_Recoded() As Double
    ReadOnly Property SESELF_Recoded() As Double
    ReadOnly Property GHLSHLTH_Recoded() As Double
    ReadOnly Property MHUPSET_Recoded() As Double
    ReadOnly Property BECLUMSY_Recoded() As Double
    ReadOnly Property PHS10Score() As Double
    ReadOnly Property PSS10Score() As Double
    ReadOnly Property Scored() As Boolean
    ReadOnly Property ResponsesSet() As Boolean
    Sub SetResponses(ByVal pdPFSOME As Integer, ByVal pdPFBEND As Integer, ByVal pdRPKIND As Integer, ByVal pdREBKIND As Integer, ByVal pdBPGLOBAL As Integer, ByVal pdSEFRND2 As Integer, ByVal pdSESELF As Integer, ByVal pdGHLSHLTH As Integer, ByVal pdMHUPSET As Integer, ByVal pdBECLUMSY As Integer)
    Sub ScoreItems()
End Interface

''' <summary>
''' One instance holds one set of answers. Because recoded items and scores change only inside
''' ScoreItems, each accepted SetResponses call must be followed by ScoreItems before the scores
''' describe the new answers.
''' </summary>
Public Class SF10Scoring
    Implements iSF10Scoring

    ' Constants
    Private Const CANNOT_COMPUTE As Double = -32767 ' Must set this constant here to ensure the value is not changed
    ''' <summary>
    ''' Serves both as the "no answer" marker on input and the failed-recode marker after recoding.
    ''' </summary>
    Private Const ITEM_INVALID As Integer = -1
    Private Const STAT_SUCCESS As Long = 0

    ' Normative values
    Private Const PHS10_MEAN As Double = 27.60193
    Private Const PSS10_MEAN As Double = 26.07829
    Private Const PHS10_SD As Double = 3.573831
    Private Const PSS10_SD As Double = 3.646317

    ' Survey Form 10 Items
    Private piPFSOME_Response As Integer = ITEM_INVALID
    Private piPFBEND_Response As Integer = ITEM_INVALID
    Private piRPKIND_Response As Integer = ITEM_INVALID
    Private piREBKIND_Response As Integer = ITEM_INVALID
    Private piBPGLOBAL_Response As Integer = ITEM_INVALID
    Private piSEFRND2_Response As Integer = ITEM_INVALID
    Private piSESELF_Response As Integer = ITEM_INVALID
    Private piGHLSHLTH_Response As Integer = ITEM_INVALID
    Private piMHUPSET_Response As Integer = ITEM_INVALID
    Private piBECLUMSY_Response As Integer = ITEM_INVALID

    ''' <summary>
    ''' Written only by RecodeItems; they read 0 before the first ScoreItems call.
    ''' </summary>
    Private pdPFSOME_Recoded As Double
    Private pdPFBEND_Recoded As Double
    Private pdRPKIND_Recoded As Double
    Private pdREBKIND_Recoded As Double
    Private pdBPGLOBAL_Recoded As Double
    Private pdSEFRND2_Recoded As Double
    Private pdSESELF_Recoded As Double
    Private pdGHLSHLTH_Recoded As Double
    Private pdMHUPSET_Recoded As Double
    Private pdBECLUMSY_Recoded As Double

    ''' <summary>
    ''' Both scores stay 0 until ScoreItems runs; afterwards each holds either a value of at least 0
    ''' or CANNOT_COMPUTE.
    ''' </summary>
    Private pdPHS10Score As Double
    Private pdPSS10Score As Double
    Private pbScored As Boolean = False
    ''' <summary>
    ''' True only when the latest SetResponses call accepted all ten answers; ScoreItems does not
    ''' consult it.
    ''' </summary>
    Private pbResponsesSet As Boolean

#Region "Properties"

    Public ReadOnly Property PFSOME_Response() As Integer Implements iSF10Scoring.PFSOME_Response
        Get
            PFSOME_Response = piPFSOME_Response
        End Get
    End Property

    Public ReadOnly Property PFBEND_Response() As Integer Implements iSF10Scoring.PFBEND_Response
        Get
            PFBEND_Response = piPFBEND_Response
        End Get
    End Property

    Public ReadOnly Property RPKIND_Response() As Integer Implements iSF10Scoring.RPKIND_Response
        Get
            RPKIND_Response = piRPKIND_Response
        End Get
    End Property

    Public ReadOnly Property REBKIND_Response() As Integer Implements iSF10Scoring.REBKIND_Response
        Get
            REBKIND_Response = piREBKIND_Response
        End Get
    End Property

    Public ReadOnly Property BPGLOBAL_Response() As Integer Implements iSF10Scoring.BPGLOBAL_Response
        Get
            BPGLOBAL_Response = piBPGLOBAL_Response
        End Get
    End Property

    Public ReadOnly Property SEFRND2_Response() As Integer Implements iSF10Scoring.SEFRND2_Response
        Get
            SEFRND2_Response = piSEFRND2_Response
        End Get
    End Property

    Public ReadOnly Property SESELF_Response() As Integer Implements iSF10Scoring.SESELF_Response
        Get
            SESELF_Response = piSESELF_Response
        End Get
    End Property

    Public ReadOnly Property GHLSHLTH_Response() As Integer Implements iSF10Scoring.GHLSHLTH_Response
        Get
            GHLSHLTH_Response = piGHLSHLTH_Response
        End Get
    End Property

    Public ReadOnly Property MHUPSET_Response() As Integer Implements iSF10Scoring.MHUPSET_Response
        Get
            MHUPSET_Response = piMHUPSET_Response
        End Get
    End Property

    Public ReadOnly Property BECLUMSY_Response() As Integer Implements iSF10Scoring.BECLUMSY_Response
        Get
            BECLUMSY_Response = piBECLUMSY_Response
        End Get
    End Property

    Public ReadOnly Property PFSOME_Recoded() As Double Implements iSF10Scoring.PFSOME_Recoded
        Get
            PFSOME_Recoded = pdPFSOME_Recoded
        End Get
    End Property

    Public ReadOnly Property PFBEND_Recoded() As Double Implements iSF10Scoring.PFBEND_Recoded
        Get
            PFBEND_Recoded = pdPFBEND_Recoded
        End Get
    End Property

    Public ReadOnly Property RPKIND_Recoded() As Double Implements iSF10Scoring.RPKIND_Recoded
        Get
            RPKIND_Recoded = pdRPKIND_Recoded
        End Get
    End Property

    Public ReadOnly Property REBKIND_Recoded() As Double Implements iSF10Scoring.REBKIND_Recoded
        Get
            REBKIND_Recoded = pdREBKIND_Recoded
        End Get
    End Property

    Public ReadOnly Property BPGLOBAL_Recoded() As Double Implements iSF10Scoring.BPGLOBAL_Recoded
        Get
            BPGLOBAL_Recoded = pdBPGLOBAL_Recoded
        End Get
    End Property

    Public ReadOnly Property SEFRND2_Recoded() As Double Implements iSF10Scoring.SEFRND2_Recoded
        Get
            SEFRND2_Recoded = pdSEFRND2_Recoded
        End Get
    End Property

    Public ReadOnly Property SESELF_Recoded() As Double Implements iSF10Scoring.SESELF_Recoded
        Get
            SESELF_Recoded = pdSESELF_Recoded
        End Get
    End Property

    Public ReadOnly Property GHLSHLTH_Recoded() As Double Implements iSF10Scoring.GHLSHLTH_Recoded
        Get
            GHLSHLTH_Recoded = pdGHLSHLTH_Recoded
        End Get
    End Property

    Public ReadOnly Property MHUPSET_Recoded() As Double Implements iSF10Scoring.MHUPSET_Recoded
        Get
            MHUPSET_Recoded = pdMHUPSET_Recoded
        End Get
    End Property

    Public ReadOnly Property BECLUMSY_Recoded() As Double Implements iSF10Scoring.BECLUMSY_Recoded
        Get
            BECLUMSY_Recoded = pdBECLUMSY_Recoded
        End Get
    End Property

    Public ReadOnly Property PHS10Score() As Double Implements iSF10Scoring.PHS10Score
        Get
            PHS10Score = pdPHS10Score
        End Get
    End Property

    Public ReadOnly Property PSS10Score() As Double Implements iSF10Scoring.PSS10Score
        Get
            PSS10Score = pdPSS10Score
        End Get
    End Property

    Public ReadOnly Property Scored() As Boolean Implements iSF10Scoring.Scored
        Get
            Scored = pbScored
        End Get
    End Property

    Public ReadOnly Property ResponsesSet() As Boolean Implements iSF10Scoring.ResponsesSet
        Get
            ResponsesSet = pbResponsesSet
        End Get
    End Property
#End Region

#Region "Methods"

    ' Set the SF10 responses
    Public Sub SetResponses(ByVal piPFSOME As Integer, ByVal piPFBEND As Integer, _
                            ByVal piRPKIND As Integer, ByVal piREBKIND As Integer, _
                            ByVal piBPGLOBAL As Integer, ByVal piSEFRND2 As Integer, _
                            ByVal piSESELF As Integer, ByVal piGHLSHLTH As Integer, _
                            ByVal piMHUPSET As Integer, ByVal piBECLUMSY As Integer) Implements iSF10Scoring.SetResponses

        ' Any single -1 rejects the whole set. The previously stored answers, or the initial -1
        ' values, then remain in place, and those are what ScoreItems will score.
        If piPFSOME <> ITEM_INVALID And _
           piPFBEND <> ITEM_INVALID And _
           piRPKIND <> ITEM_INVALID And _
           piREBKIND <> ITEM_INVALID And _
           piBPGLOBAL <> ITEM_INVALID And _
           piSEFRND2 <> ITEM_INVALID And _
           piSESELF <> ITEM_INVALID And _
           piGHLSHLTH <> ITEM_INVALID And _
           piMHUPSET <> ITEM_INVALID And _
           piBECLUMSY <> ITEM_INVALID Then

            ' Assigned only after every answer has passed, so the stored set is never a mix of old
            ' and new answers.
            piPFSOME_Response = piPFSOME
            piPFBEND_Response = piPFBEND
            piRPKIND_Response = piRPKIND
            piREBKIND_Response = piREBKIND
            piBPGLOBAL_Response = piBPGLOBAL
            piSEFRND2_Response = piSEFRND2
            piSESELF_Response = piSESELF
            piGHLSHLTH_Response = piGHLSHLTH
            piMHUPSET_Response = piMHUPSET
            piBECLUMSY_Response = piBECLUMSY

            pbResponsesSet = True
        Else
            pbResponsesSet = False

        End If
    End Sub

    ''' <summary>
    ''' Maps each answer onto 1 to 6 in equal steps: four choices give 1, 2.67, 4.33 and 6; five
    ''' choices give 1, 2.25, 3.5, 4.75 and 6; six choices give whole numbers. Any answer not listed
    ''' for an item becomes ITEM_INVALID, which bCanScore checks.
    ''' </summary>
    Private Sub RecodeItems()
        ' This upward four-choice table is repeated for PFBEND, RPKIND and REBKIND; any answer
        ' outside 1 to 4 is invalid.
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

        ' The only six-choice item, scored in reverse: answer 1 gives 6, answer 6 gives 1, and 0
        ' or 7 is invalid.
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

        ' SEFRND2 and SESELF are the reversed five-choice items (1 gives 6). GHLSHLTH, MHUPSET and
        ' BECLUMSY below run upward (1 gives 1).
        Select Case piSEFRND2_Response
            Case 1
                pdSEFRND2_Recoded = 6
            Case 2
                pdSEFRND2_Recoded = 4.75
            Case 3
                pdSEFRND2_Recoded = 3.5
            Case 4
                pdSEFRND2_Recoded = 2.25
            Case 5
                pdSEFRND2_Recoded = 1
            Case Else
                pdSEFRND2_Recoded = ITEM_INVALID
        End Select

        Select Case piSESELF_Response
            Case 1
                pdSESELF_Recoded = 6
            Case 2
                pdSESELF_Recoded = 4.75
            Case 3
                pdSESELF_Recoded = 3.5
            Case 4
                pdSESELF_Recoded = 2.25
            Case 5
                pdSESELF_Recoded = 1
            Case Else
                pdSESELF_Recoded = ITEM_INVALID
        End Select

        Select Case piGHLSHLTH_Response
            Case 1
                pdGHLSHLTH_Recoded = 1
            Case 2
                pdGHLSHLTH_Recoded = 2.25
            Case 3
                pdGHLSHLTH_Recoded = 3.5
            Case 4
                pdGHLSHLTH_Recoded = 4.75
            Case 5
                pdGHLSHLTH_Recoded = 6
            Case Else
                pdGHLSHLTH_Recoded = ITEM_INVALID
        End Select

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

        Select Case piBECLUMSY_Response
            Case 1
                pdBECLUMSY_Recoded = 1
            Case 2
                pdBECLUMSY_Recoded = 2.25
            Case 3
                pdBECLUMSY_Recoded = 3.5
            Case 4
                pdBECLUMSY_Recoded = 4.75
            Case 5
                pdBECLUMSY_Recoded = 6
            Case Else
                pdBECLUMSY_Recoded = ITEM_INVALID
        End Select


    End Sub

    ''' <summary>
    ''' Recodes the stored answers first. In the valid case it then sums, standardizes and rescales
    ''' each group and floors the result at 0. Every path assigns both scores and Scored.
    ''' </summary>
    Public Sub ScoreItems() Implements iSF10Scoring.ScoreItems
        Dim dPHS10RawScore As Double
        Dim dPSS10RawScore As Double
        Dim dPHS10ZScore As Double
        Dim dPSS10ZScore As Double

        ' Recode the raw responses into standardized items
        Call RecodeItems()

        ' One invalid item out of ten blocks both scores, not just the group it belongs to.
        If bCanScore(pdPFSOME_Recoded) And _
           bCanScore(pdPFBEND_Recoded) And _
           bCanScore(pdRPKIND_Recoded) And _
           bCanScore(pdREBKIND_Recoded) And _
           bCanScore(pdBPGLOBAL_Recoded) And _
           bCanScore(pdSEFRND2_Recoded) And _
           bCanScore(pdSESELF_Recoded) And _
           bCanScore(pdGHLSHLTH_Recoded) And _
           bCanScore(pdMHUPSET_Recoded) And _
           bCanScore(pdBECLUMSY_Recoded) Then

            ' For example, answers PFSOME 4, PFBEND 4, RPKIND 4, BPGLOBAL 1 and GHLSHLTH 5 each
            ' recode to 6, giving the maximum sum of 30; the minimum is 5.
            dPHS10RawScore = pdPFSOME_Recoded + _
                                  pdPFBEND_Recoded + _
                                  pdRPKIND_Recoded + _
                                  pdBPGLOBAL_Recoded + _
                                  pdGHLSHLTH_Recoded


            ' REBKIND uses the four-choice table and the other four use five-choice tables, so
            ' this sum also lies between 5 and 30.
            dPSS10RawScore = pdREBKIND_Recoded + _
                                       pdSEFRND2_Recoded + _
                                       pdSESELF_Recoded + _
                                       pdMHUPSET_Recoded + _
                                       pdBECLUMSY_Recoded

            ' Standardize the Sums to "Z"-scores
            dPHS10ZScore = CalculateZScores(dPHS10RawScore, PHS10_MEAN, PHS10_SD)
            ' For example, a PSS sum of 30 gives (30 - 26.07829) / 3.646317 ≈ 1.076, which becomes
            ' about 60.8.
            dPSS10ZScore = CalculateZScores(dPSS10RawScore, PSS10_MEAN, PSS10_SD)

            ' Calculate Norm-Based scores
            pdPHS10Score = CalculateNormBasedScore(dPHS10ZScore)
            pdPSS10Score = CalculateNormBasedScore(dPSS10ZScore)

            ' A score is negative when z is below -5, which for PHS means a sum below about 9.73
            ' (27.60193 - 5 × 3.573831). The minimum sum of 5 would give about -13.2 and is set to
            ' 0.
            If pdPHS10Score < 0 Then
                pdPHS10Score = 0
            End If

            ' Same floor for PSS: sums below about 7.85 (26.07829 - 5 × 3.646317) are clamped, and
            ' a sum of 5 would otherwise give about -7.8.
            If pdPSS10Score < 0 Then
                pdPSS10Score = 0
            End If


            ' A score clamped to 0 differs from the sentinel, so it still leaves Scored True.
            If pdPHS10Score = CANNOT_COMPUTE Or _
               pdPSS10Score = CANNOT_COMPUTE Then
                pbScored = False
            Else
                pbScored = True
            End If

        Else ' items were marked as invalid
            pdPHS10Score = CANNOT_COMPUTE
            pdPSS10Score = CANNOT_COMPUTE
            pbScored = False
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Exact equality is enough because RecodeItems assigns either a table value between 1 and 6 or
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
    ''' Maps z to 50 plus 10 per standard deviation; for example, z = 0.671 gives about 56.7. If the
    ''' arithmetic throws, the result is CANNOT_COMPUTE.
    ''' </summary>
    Private Function CalculateNormBasedScore(ByVal pdZScore As Double) As Double
        Try
            CalculateNormBasedScore = ((pdZScore * 10) + 50)
        Catch InnerEx As Exception
            CalculateNormBasedScore = CANNOT_COMPUTE
        End Try

    End Function

    ''' <summary>
    ''' Expresses the sum as its distance from the mean in standard-deviation units. For example, a
    ''' PHS sum of 20 gives (20 - 27.60193) / 3.573831 ≈ -2.127, which later becomes about 28.7. If
    ''' the division throws, the result is CANNOT_COMPUTE.
    ''' </summary>
    Private Function CalculateZScores(ByVal pdScaleScore As Double, ByVal pdMean As Double, ByVal pdStdDeviation As Double) As Double
        Try
            CalculateZScores = (pdScaleScore - pdMean) / pdStdDeviation
        Catch InnerEx As Exception
            CalculateZScores = CANNOT_COMPUTE
        End Try
    End Function

#End Region
End Class
