''' <summary>
''' Scores a twelve-item health questionnaire. Raw answers in the responses dictionary are grouped
''' into eight scales, and each scale is rescaled to 0–100. Each scale score is standardized against
''' a selectable table of means and standard deviations, and the results are combined with fixed
''' weights into physical (PCS) and mental (MCS) summary scores. A six-dimension utility index and
''' an enhanced mental health score are computed alongside. Callers set norms, recall_period and
''' estim_rule, fill responses and call score, which writes everything into results, where -1 marks
''' a value that was not computed. transform2 scores one scale and, for a missing item of a two-item
''' scale, calls that scale's *_mde routine to impute it from its partner item.
''' </summary>
Public Class SF12v2

   Private myDict As New Dictionary(Of String, Double)
   ''' <summary>
   ''' Maps each item code to the score of each answer, indexed by answer minus one; for example,
   ''' BP02 answer 1 scores 5 and GH01 answer 2 scores 4.4. The same array is passed to
   ''' common.in_range and common.min_and_max as the item's range.
   ''' </summary>
   Private ITEMS As New Dictionary(Of String, Double())
   Private DUMMIES As New Dictionary(Of String, Double)
   ''' <summary>
   ''' Holds one decrement table per utility dimension, indexed by dimension level minus one; level
   ''' 1 carries 0 in every table.
   ''' </summary>
   Private UTILITY_R2 As New Dictionary(Of String, Double())
   ''' <summary>
   ''' Maps each scale code to {mean, standard deviation}, used to turn a 0–100 scale score into a
   ''' z-score; SetSF12v2Norms replaces every entry.
   ''' </summary>
   Private SF12V2NORMS As New Dictionary(Of String, Double())
   ''' <summary>
   ''' Maps each scale code to its item codes. It is declared without a type, so lookups through it
   ''' are late-bound. BP, GH, VT and SF have one item each; PF, RP, RE and MH have two.
   ''' </summary>
   Private SCALES = New Dictionary(Of String, String())
   ''' <summary>
   ''' Maps each scale code to {PCS weight, MCS weight}, read through the Common.QM_WEIGHT_ELEMENTS
   ''' indices.
   ''' </summary>
   Private WEIGHTS = New Dictionary(Of String, Double())
   ''' <summary>
   ''' Holds raw answers keyed by item code, for example "PF02" -&gt; 2. score and the utility index
   ''' read it; the imputation in transform2 writes into a per-scale copy, never into this
   ''' dictionary.
   ''' </summary>
   Private mResponses As New Dictionary(Of String, Double)
   ''' <summary>
   ''' Holds outputs keyed by scale, scale + "_NBS", PCS, MCS, SF6D_R2 and MHEnhancedScore; -1 means
   ''' not computed.
   ''' </summary>
   Private mResults As New Dictionary(Of String, Double)

   ''' <summary>
   ''' Selects the recall period; SetSF12v2Norms has tables only for 0 and 1.
   ''' </summary>
   Private mRecall As Integer
   ''' <summary>
   ''' Selects the norm set; only 1 and 2 change SF12V2NORMS and pick a regression set for summary
   ''' imputation in score.
   ''' </summary>
   Private mNorms As Integer
   ''' <summary>
   ''' Sets how many items transform2 requires per scale: rule 0 needs every item, rule 1 needs one,
   ''' and rule 2 needs half. score imputes summary scores only under rule 1.
   ''' </summary>
   Private mMdeRule As Integer

   ' Default MDE (0)  
   ' Less restrictive MDE (1)
   ' Most restrictive MDE (2)

   Private common As New Common()

   ''' <summary>
   ''' Overwrites all eight mean/SD pairs for the current mNorms and mRecall; any other combination
   ''' leaves the table as it was. Both property setters call it, so norms and recall_period can be
   ''' set in either order and the final pair decides.
   ''' </summary>
   Private Sub SetSF12v2Norms()
      If (mNorms = 1) Then
         If (mRecall = 1) Then
            SF12V2NORMS("PF") = {80.64733, 29.71224}
            SF12V2NORMS("RP") = {80.61635, 27.84366}
            SF12V2NORMS("BP") = {83.42495, 24.34172}
            SF12V2NORMS("GH") = {71.96134, 23.53406}
            SF12V2NORMS("VT") = {55.11847, 25.63085}
            SF12V2NORMS("SF") = {84.58234, 25.21668}
            SF12V2NORMS("RE") = {86.79996, 22.64927}
            SF12V2NORMS("MH") = {71.38235, 20.54864}
            'the order is important MCS/PCS.  it was 71.38235 in the spreadsheet.
         ElseIf (mRecall = 0) Then
            SF12V2NORMS("PF") = {81.18122, 29.10558}
            SF12V2NORMS("RP") = {80.52856, 27.13526}
            SF12V2NORMS("BP") = {81.74015, 24.53019}
            SF12V2NORMS("GH") = {72.19795, 23.19041}
            SF12V2NORMS("VT") = {55.5909, 24.8438}
            SF12V2NORMS("SF") = {83.73973, 24.75775}
            SF12V2NORMS("RE") = {86.41051, 22.35543}
            SF12V2NORMS("MH") = {70.18217, 20.50597}
         End If
      ElseIf (mNorms = 2) Then
         If (mRecall = 1) Then
            SF12V2NORMS("PF") = {77.0439316, 31.6571182}
            SF12V2NORMS("RP") = {79.0190089, 29.6341373}
            SF12V2NORMS("BP") = {81.7108097, 26.3238824}
            SF12V2NORMS("GH") = {64.9837971, 25.7152205}
            SF12V2NORMS("VT") = {51.3854827, 27.1762025}
            SF12V2NORMS("SF") = {83.3266322, 26.9999064}
            SF12V2NORMS("RE") = {88.050825, 21.8064327}
            SF12V2NORMS("MH") = {70.5449985, 22.674738}
         ElseIf (mRecall = 0) Then
            SF12V2NORMS("PF") = {77.5662465, 31.7619781}
            SF12V2NORMS("RP") = {77.9584415, 29.5409741}
            SF12V2NORMS("BP") = {78.5755553, 27.7215072}
            SF12V2NORMS("GH") = {65.6520654, 25.1537569}
            SF12V2NORMS("VT") = {52.3754483, 25.4133229}
            SF12V2NORMS("SF") = {80.6003059, 28.106336}
            SF12V2NORMS("RE") = {84.8936143, 24.0458223}
            SF12V2NORMS("MH") = {69.0352352, 21.7918859}
            'note: in the spreadsheet, the order was reverse for 77.5662465, 31.7619781. the mean,sd for the physical health score.
            'Agent confirmed that the order is correct for the physical health score.
         End If
      End If
   End Sub

   ''' <summary>
   ''' Setting this reloads the norm table through SetSF12v2Norms.
   ''' </summary>
   Public Property norms() As Integer
      Get
         Return mNorms
      End Get
      Set(value As Integer)
         mNorms = value
         SetSF12v2Norms()
      End Set
   End Property

   ''' <summary>
   ''' Setting this also reloads the norm table, using the current norms value.
   ''' </summary>
   Public Property recall_period() As Integer
      Get
         Return mRecall
      End Get
      Set(value As Integer)
         mRecall = value
         SetSF12v2Norms()
      End Set
   End Property

   ''' <summary>
   ''' Takes effect on the next score call, since transform2 reads it for each scale.
   ''' </summary>
   Public Property estim_rule() As Integer
      Get
         Return mMdeRule
      End Get
      Set(value As Integer)
         mMdeRule = value
      End Set
   End Property

   ''' <summary>
   ''' Returns the live dictionary, not a copy; score writes into whichever dictionary is assigned
   ''' here.
   ''' </summary>
   Public Property results() As Dictionary(Of String, Double)
      Get
         Return mResults
      End Get
      Set(value As Dictionary(Of String, Double))
         mResults = value
      End Set
   End Property

   ''' <summary>
   ''' The assigned dictionary is used directly, so score reads it and clear empties the caller's
   ''' own instance.
   ''' </summary>
   Public Property responses() As Dictionary(Of String, Double)
      Get
         Return mResponses
      End Get
      Set(value As Dictionary(Of String, Double))
         mResponses = value
      End Set
   End Property

   ''' <summary>
   ''' Resets results to -1 for 19 fixed keys. score writes only the values it computes, so this
   ''' keeps a scale that fails to score from showing an earlier value. Clear runs first because Add
   ''' throws on an existing key.
   ''' </summary>
   Public Sub clear()
      mResponses.Clear()
      mResults.Clear()
      mResults.Add("PF", -1)
      mResults.Add("RP", -1)
      mResults.Add("BP", -1)
      mResults.Add("GH", -1)
      mResults.Add("VT", -1)
      mResults.Add("SF", -1)
      mResults.Add("RE", -1)
      mResults.Add("MH", -1)
      mResults.Add("PF_NBS", -1)
      mResults.Add("RP_NBS", -1)
      mResults.Add("BP_NBS", -1)
      mResults.Add("GH_NBS", -1)
      mResults.Add("VT_NBS", -1)
      mResults.Add("SF_NBS", -1)
      mResults.Add("RE_NBS", -1)
      mResults.Add("MH_NBS", -1)
      mResults.Add("PCS", -1)
      mResults.Add("MCS", -1)
      mResults.Add("SF6D_R2", -1)
   End Sub

   ''' <summary>
   ''' Returns a count. It is the number of scales scored (0–7), or 10 when all eight scored. When
   ''' seven scored under rule 1, it is 8 or 9, counting one per imputed summary score.
   ''' </summary>
   Public Function score()
      Dim scale, item
      Dim scaleScore As Double
      Dim answeredItems As Integer
      ' These flags are cleared when PF or MH fails to score. The PCS regressions have no PF case
      ' and the MCS regressions have no MH case, so the matching summary cannot be imputed.
      Dim pcsFlag As Boolean = True
      Dim mcsFlag As Boolean = True
      ' Holds the last scale that failed; it matters only when exactly seven scales scored.
      Dim scaleNoResp As String = ""

      Dim pcs_sum As Double = 0.0
      Dim mcs_sum As Double = 0.0
      answeredItems = 0

      Dim mdeDict = New Dictionary(Of String, Integer)

      For Each scale In SCALES.Keys
         ' Per-scale copy holding only present, in-range answers. transform2 imputes into this
         ' copy, so mResponses keeps only the respondent's own answers.
         Dim responseDict As Dictionary(Of String, Double) = New Dictionary(Of String, Double)()
         responseDict.Clear()
         For Each item In SCALES.item(scale)
            Dim val As Double = 0
            mResponses.TryGetValue(item, val)
            ' Or evaluates both sides, so in_range also runs for a missing item, with val 0. A
            ' missing or out-of-range item is left out of responseDict whether or not val is zero.
            If (mResponses.ContainsKey(item) = False Or _
                common.in_range(ITEMS(item), val) = False) Then
               If val Then
                  Continue For
               End If
            Else
               responseDict.Add(item, val)
            End If
         Next
         ' Returns -1 when fewer items are present than estim_rule requires; otherwise it returns
         ' the 0–100 score.
         scaleScore = transform2(responseDict, scale)
         If scaleScore = -1 Then
            scaleNoResp = scale
            If scale = "PF" Then
               pcsFlag = False
            End If
            If scale = "MH" Then
               mcsFlag = False
            End If
         Else
            ' Example: PF at 100 with norms 1 and recall 0 gives (100 - 81.18122) / 29.10558 ≈
            ' 0.6466, so PF_NBS ≈ 56.47.
            Dim zscore As Double = (scaleScore - SF12V2NORMS(scale)(0)) / _
                (SF12V2NORMS(scale)(1))

            ' Every scored scale adds its z-score times its weight to both sums; the sums become
            ' PCS and MCS only when all eight scales scored.
            pcs_sum += zscore * WEIGHTS.item(scale)(Common.QM_WEIGHT_ELEMENTS.PCS)
            mcs_sum += zscore * WEIGHTS.item(scale)(Common.QM_WEIGHT_ELEMENTS.MCS)
            mResults(scale) = scaleScore
            mResults(scale + "_NBS") = zscore * 10 + 50

            answeredItems += 1
         End If
      Next

      'If All 8 are answered, then score the physical component and
      'the mental component
      If answeredItems = 8 Then
         ' Adds the two summary scores to the count, so a full result returns 10.
         answeredItems += 2
         ' Applies the same 10x + 50 rescaling as the NBS values, here to the weighted sums.
         mResults("PCS") = pcs_sum * 10 + 50
         mResults("MCS") = mcs_sum * 10 + 50

         mdeDict.Add("MDE", 0)

         'If only one of the 8 is unanswered, then impute value using least
         'restrictive approach
      ElseIf (answeredItems = 7 And (mMdeRule = 1)) Then
         Dim physicalComponent As Double
         Dim mentalComponent As Double
         'if RP, BP, GH, VT, SF, RE, or MH was unanswered, then use the following equation to fill in value
         If pcsFlag = True Then
            ' Each case regresses PCS on the 0–100 scores in mResults (not the NBS values) of the
            ' seven scales that did score; the missing scale's own entry is never read.
            If mNorms = 1 Then
               Select Case scaleNoResp
                  Case "RP"
                     physicalComponent = 21.24071 + mResults("PF") * 0.2238869 + mResults("BP") * 0.1741955 + mResults("GH") * 0.1215874 + mResults("VT") * 0.0315655 + mResults("SF") * 0.0362153 + mResults("RE") * -0.0485392 + mResults("MH") * -0.1510907
                  Case "BP"
                     physicalComponent = 25.2435 + mResults("PF") * 0.1960337 + mResults("RP") * 0.1274813 + mResults("GH") * 0.1420916 + mResults("VT") * 0.0338593 + mResults("SF") * 0.0179807 + mResults("RE") * -0.0624756 + mResults("MH") * -0.1282145
                  Case "GH"
                     physicalComponent = 24.22246 + mResults("PF") * 0.2052201 + mResults("RP") * 0.1018052 + mResults("BP") * 0.1536889 + mResults("VT") * 0.0459264 + mResults("SF") * 0.0018739 + mResults("RE") * -0.0612133 + mResults("MH") * -0.101886
                  Case "VT"
                     physicalComponent = 23.54025 + mResults("PF") * 0.177931 + mResults("RP") * 0.1003347 + mResults("BP") * 0.1374818 + mResults("GH") * 0.1202643 + mResults("SF") * -0.0019236 + mResults("RE") * -0.0609998 + mResults("MH") * -0.1193562
                  Case "SF"
                     physicalComponent = 23.70041 + mResults("PF") * 0.1775676 + mResults("RP") * 0.0988142 + mResults("BP") * 0.1355813 + mResults("GH") * 0.116696 + mResults("VT") * 0.0132844 + mResults("RE") * -0.0611848 + mResults("MH") * -0.1264084
                  Case "RE"
                     physicalComponent = 23.85786 + mResults("PF") * 0.1759833 + mResults("RP") * 0.0899585 + mResults("BP") * 0.1378381 + mResults("GH") * 0.1176012 + mResults("VT") * 0.0178572 + mResults("SF") * -0.0309172 + mResults("MH") * -0.1572451
                  Case "MH"
                     physicalComponent = 19.72265 + mResults("PF") * 0.1909316 + mResults("RP") * 0.1091331 + mResults("BP") * 0.137456 + mResults("GH") * 0.0995656 + mResults("VT") * -0.0278507 + mResults("SF") * -0.0330992 + mResults("RE") * -0.0763918
               End Select
            ElseIf mNorms = 2 Then
               ' Same regression form, with a separate coefficient set for norms 2.
               Select Case scaleNoResp
                  Case "RP"
                     physicalComponent = 27.80791743 + mResults("PF") * 0.18289535 + mResults("BP") * 0.14897048 + mResults("GH") * 0.10704703 + mResults("VT") * 0.01877507 + mResults("SF") * 0.01281528 + mResults("RE") * -0.05532083 + mResults("MH") * -0.11658356
                  Case "BP"
                     physicalComponent = 29.64905761 + mResults("PF") * 0.15156431 + mResults("RP") * 0.16549732 + mResults("GH") * 0.10825579 + mResults("VT") * 0.01816423 + mResults("SF") * 0.01051448 + mResults("RE") * -0.08070429 + mResults("MH") * -0.09213536
                  Case "GH"
                     physicalComponent = 29.4752556 + mResults("PF") * 0.15274832 + mResults("RP") * 0.12943446 + mResults("BP") * 0.12354018 + mResults("VT") * 0.0292502 + mResults("SF") * 0.0048501 + mResults("RE") * -0.07626019 + mResults("MH") * -0.09521572
                  Case "VT"
                     physicalComponent = 28.17419215 + mResults("PF") * 0.13430352 + mResults("RP") * 0.11998459 + mResults("BP") * 0.11529373 + mResults("GH") * 0.10117594 + mResults("SF") * -0.00219918 + mResults("RE") * -0.08158852 + mResults("MH") * -0.09478148
                  Case "SF"
                     physicalComponent = 28.25677876 + mResults("PF") * 0.13349865 + mResults("RP") * 0.11834232 + mResults("BP") * 0.11420687 + mResults("GH") * 0.09901086 + mResults("VT") * 0.01120771 + mResults("RE") * -0.08068499 + mResults("MH") * -0.10210645
                  Case "RE"
                     physicalComponent = 26.6925072 + mResults("PF") * 0.13189022 + mResults("RP") * 0.10106901 + mResults("BP") * 0.11499211 + mResults("GH") * 0.0972583 + mResults("VT") * 0.01974076 + mResults("SF") * -0.0195932 + mResults("MH") * -0.14025503
                  Case "MH"
                     physicalComponent = 26.94659055 + mResults("PF") * 0.14143782 + mResults("RP") * 0.13032097 + mResults("BP") * 0.10950621 + mResults("GH") * 0.09584411 + mResults("VT") * -0.02146763 + mResults("SF") * -0.02057285 + mResults("RE") * -0.12001088
               End Select


            End If

            ' Counts the imputed PCS, so seven scales plus PCS alone returns 8.
            answeredItems += 1
            mResults("PCS") = physicalComponent
         End If

         'if any of the mental component scores were unanswered, then use the following equation to fill in scores
         If mcsFlag = True Then
            ' Mirrors the PCS block: one MCS regression per missing scale other than MH, with
            ' separate coefficients for norms 1 and 2.
            If (mNorms = 1) Then
               Select Case scaleNoResp
                  Case "PF"
                     mentalComponent = 12.61717 + mResults("RP") * -0.0600824 + mResults("BP") * -0.0551836 + mResults("GH") * -0.0363746 + mResults("VT") * 0.1108449 + mResults("SF") * 0.1042703 + mResults("RE") * 0.1358415 + mResults("MH") * 0.2947423
                  Case "RP"
                     mentalComponent = 16.78153 + mResults("PF") * -0.1126334 + mResults("BP") * -0.0550874 + mResults("GH") * -0.0090249 + mResults("VT") * 0.1050934 + mResults("SF") * 0.1028504 + mResults("RE") * 0.132915 + mResults("MH") * 0.2849583
                  Case "BP"
                     mentalComponent = 15.44384 + mResults("PF") * -0.102045 + mResults("RP") * -0.043499 + mResults("GH") * -0.0150962 + mResults("VT") * 0.1051912 + mResults("SF") * 0.1102 + mResults("RE") * 0.1377283 + mResults("MH") * 0.2767991
                  Case "GH"
                     mentalComponent = 15.87672 + mResults("PF") * -0.0982021 + mResults("RP") * -0.0350328 + mResults("BP") * -0.0427843 + mResults("VT") * 0.1093602 + mResults("SF") * 0.1163884 + mResults("RE") * 0.1372162 + mResults("MH") * 0.2744423
                  Case "VT"
                     mentalComponent = 14.35819 + mResults("PF") * -0.0960307 + mResults("RP") * -0.0268262 + mResults("BP") * -0.0293302 + mResults("GH") * 0.0207269 + mResults("SF") * 0.1277259 + mResults("RE") * 0.1347213 + mResults("MH") * 0.3248862
                  Case "SF"
                     mentalComponent = 16.95263 + mResults("PF") * -0.0854724 + mResults("RP") * -0.0157411 + mResults("BP") * -0.0276749 + mResults("GH") * -0.0025252 + mResults("VT") * 0.1232922 + mResults("RE") * 0.1545322 + mResults("MH") * 0.3139706
                  Case "RE"
                     mentalComponent = 15.61804 + mResults("PF") * -0.092203 + mResults("RP") * -0.013652 + mResults("BP") * -0.0458833 + mResults("GH") * -0.0090952 + mResults("VT") * 0.1018128 + mResults("SF") * 0.1791969 + mResults("MH") * 0.3480217
               End Select
            ElseIf (mNorms = 2) Then
               Select Case scaleNoResp
                  Case "PF"
                     mentalComponent = 18.35111762 + mResults("RP") * -0.08784044 + mResults("BP") * -0.04755453 + mResults("GH") * -0.01959641 + mResults("VT") * 0.08752825 + mResults("SF") * 0.09560679 + mResults("RE") * 0.17844792 + mResults("MH") * 0.23285032
                  Case "RP"
                     mentalComponent = 18.92425551 + mResults("PF") * -0.08975165 + mResults("BP") * -0.04718773 + mResults("GH") * -0.00899834 + mResults("VT") * 0.08998806 + mResults("SF") * 0.09018305 + mResults("RE") * 0.17189865 + mResults("MH") * 0.22830706
                  Case "BP"
                     mentalComponent = 18.3399391 + mResults("PF") * -0.07794651 + mResults("RP") * -0.05602039 + mResults("GH") * -0.00901893 + mResults("VT") * 0.09050781 + mResults("SF") * 0.0915794 + mResults("RE") * 0.18077275 + mResults("MH") * 0.22013179
                  Case "GH"
                     mentalComponent = 18.68948669 + mResults("PF") * -0.07362232 + mResults("RP") * -0.04239957 + mResults("BP") * -0.03566892 + mResults("VT") * 0.09147621 + mResults("SF") * 0.09514856 + mResults("RE") * 0.18029043 + mResults("MH") * 0.22255035
                  Case "VT"
                     mentalComponent = 18.07690846 + mResults("PF") * -0.06583147 + mResults("RP") * -0.03271875 + mResults("BP") * -0.02898988 + mResults("GH") * 0.00986979 + mResults("SF") * 0.09954846 + mResults("RE") * 0.16648071 + mResults("MH") * 0.27602142
                  Case "SF"
                     mentalComponent = 18.8255248 + mResults("PF") * -0.07238946 + mResults("RP") * -0.02246113 + mResults("BP") * -0.0229828 + mResults("GH") * 0.00071412 + mResults("VT") * 0.09664239 + mResults("RE") * 0.20951695 + mResults("MH") * 0.25272752
                  Case "RE"
                     mentalComponent = 22.30522649 + mResults("PF") * -0.06877397 + mResults("RP") * -0.00147579 + mResults("BP") * -0.03610996 + mResults("GH") * -0.00184396 + mResults("VT") * 0.07357531 + mResults("SF") * 0.13384969 + mResults("MH") * 0.31103698
               End Select
            End If
            ' Seven scales plus both imputed summaries returns 9; with PF or MH missing, only one
            ' summary is filled, giving 8.
            answeredItems += 1
            mResults("MCS") = mentalComponent
         End If

         mdeDict.Add("MDE", 1)
      End If

      'Utility score
      mResults("SF6D_R2") = utility_index_r2(mResponses)

      'Mental Health Enhanced Algorithm Score 
      mResults("MHEnhancedScore") = common.CalculateMHEnhancedScore(mResponses)

      Return answeredItems
   End Function

   ''' <summary>
   ''' Fills whichever of PF02/PF04 is missing, using a fractional estimate looked up from the other
   ''' item's answer of 1–3. Nothing is written if both or neither are present, or if the answer is
   ''' another value. The parameter shadows the field, so it writes into the dictionary passed in.
   ''' </summary>
   Public Sub pf_mde(ByRef mResponses As Dictionary(Of String, Double))
      'The following items are highly correlated (r ≥ 0.7), therefore
      'if one item is missing, equate the score to the item that was completed.
      '1. PF02 - Vigorous activities / PF04 - Moderate activities
      If mResponses.ContainsKey("PF04") And Not mResponses.ContainsKey("PF02") Then
         If mResponses("PF04") = 1 Then
            mResponses("PF02") = 1.480875
         ElseIf mResponses("PF04") = 2 Then
            mResponses("PF02") = 2.253162
         ElseIf mResponses("PF04") = 3 Then
            mResponses("PF02") = 2.847677
         End If
      End If

      ' If the first block filled PF02, both items are now present and this test fails, so at most
      ' one value is written per call.
      If mResponses.ContainsKey("PF02") And Not mResponses.ContainsKey("PF04") Then
         If mResponses("PF02") = 1 Then
            mResponses("PF04") = 1.222585
         ElseIf mResponses("PF02") = 2 Then
            mResponses("PF04") = 1.800554
         ElseIf mResponses("PF02") = 3 Then
            mResponses("PF04") = 2.642166
         End If
      End If

   End Sub

   ''' <summary>
   ''' Same pattern for RP02/RP03, for answers 1–5, writing into the passed dictionary.
   ''' </summary>
   Public Sub rp_mde(ByRef mResponses As Dictionary(Of String, Double))
      'The following items are highly correlated (r ≥ 0.7), therefore 
      'if one item is missing, equate the score to the item that was completed.
      '1. RP02 - accomplished less because of physical health / RP03 - limited kind of work because of physical health
      If mResponses.ContainsKey("RP03") And Not mResponses.ContainsKey("RP02") Then
         If mResponses("RP03") = 1 Then
            mResponses("RP02") = 1.479107
         ElseIf mResponses("RP03") = 2 Then
            mResponses("RP02") = 2.105586
         ElseIf mResponses("RP03") = 3 Then
            mResponses("RP02") = 2.780952
         ElseIf mResponses("RP03") = 4 Then
            mResponses("RP02") = 3.439537
         ElseIf mResponses("RP03") = 5 Then
            mResponses("RP02") = 4.403459
         End If
      End If

      If mResponses.ContainsKey("RP02") And Not mResponses.ContainsKey("RP03") Then
         If mResponses("RP02") = 1 Then
            mResponses("RP03") = 1.432672
         ElseIf mResponses("RP02") = 2 Then
            mResponses("RP03") = 2.209926
         ElseIf mResponses("RP02") = 3 Then
            mResponses("RP03") = 3.288691
         ElseIf mResponses("RP02") = 4 Then
            mResponses("RP03") = 4.307876
         ElseIf mResponses("RP02") = 5 Then
            mResponses("RP03") = 4.905948
         End If
      End If

   End Sub

   ''' <summary>
   ''' Same pattern for RE02/RE03, for answers 1–5.
   ''' </summary>
   Public Sub re_mde(ByRef mResponses As Dictionary(Of String, Double))
      'The following items are highly correlated (r ≥ 0.7), therefore 
      'if one item is missing, equate the score to the item that was completed.
      '1. RE02 - Accomplished less because of emotional problems / RE03 - one did work less carefully because of emotional problems
      If mResponses.ContainsKey("RE03") And Not mResponses.ContainsKey("RE02") Then
         If mResponses("RE03") = 1 Then
            mResponses("RE02") = 1.320025
         ElseIf mResponses("RE03") = 2 Then
            mResponses("RE02") = 1.760461
         ElseIf mResponses("RE03") = 3 Then
            mResponses("RE02") = 2.468041
         ElseIf mResponses("RE03") = 4 Then
            mResponses("RE02") = 3.408342
         ElseIf mResponses("RE03") = 5 Then
            mResponses("RE02") = 4.448183
         End If
      End If

      If mResponses.ContainsKey("RE02") And Not mResponses.ContainsKey("RE03") Then
         If mResponses("RE02") = 1 Then
            mResponses("RE03") = 2.002475
         ElseIf mResponses("RE02") = 2 Then
            mResponses("RE03") = 2.916981
         ElseIf mResponses("RE02") = 3 Then
            mResponses("RE03") = 3.710716
         ElseIf mResponses("RE02") = 4 Then
            mResponses("RE03") = 4.367078
         ElseIf mResponses("RE02") = 5 Then
            mResponses("RE03") = 4.835696
         End If
      End If

   End Sub

   ''' <summary>
   ''' Same pattern for MH03/MH04, except that the MH03-to-MH04 table runs in reverse: MH03 of 5
   ''' gives the lowest estimate, 1.633632, and 1 gives the highest, 4.906445.
   ''' </summary>
   Public Sub mh_mde(ByRef mResponses As Dictionary(Of String, Double))
      'The following items are highly correlated (r ≥ 0.7), therefore
      'if one item is missing, equate the score to the item that was completed.
      '1. MH04 - Never calm and peaceful / MH03 - did you feel calm and peaceful?
      If mResponses.ContainsKey("MH04") And Not mResponses.ContainsKey("MH03") Then
         If mResponses("MH04") = 1 Then
            mResponses("MH03") = 1.402848
         ElseIf mResponses("MH04") = 2 Then
            mResponses("MH03") = 1.944909
         ElseIf mResponses("MH04") = 3 Then
            mResponses("MH03") = 2.59749
         ElseIf mResponses("MH04") = 4 Then
            mResponses("MH03") = 3.321809
         ElseIf mResponses("MH04") = 5 Then
            mResponses("MH03") = 4.086694
         End If
      End If

      If mResponses.ContainsKey("MH03") And Not mResponses.ContainsKey("MH04") Then
         If mResponses("MH03") = 5 Then
            mResponses("MH04") = 1.633632
         ElseIf mResponses("MH03") = 4 Then
            mResponses("MH04") = 2.463063
         ElseIf mResponses("MH03") = 3 Then
            mResponses("MH04") = 3.471421
         ElseIf mResponses("MH03") = 2 Then
            mResponses("MH04") = 4.391102
         ElseIf mResponses("MH03") = 1 Then
            mResponses("MH04") = 4.906445
         End If
      End If

   End Sub

   ''' <summary>
   ''' Builds the utility index from one raw item per dimension: PF02, RP03, BP02, VT02, SF02, RE02
   ''' and MH04. Values imputed by transform2 never reach it. A missing or out-of-range item makes
   ''' its dimension -1.
   ''' </summary>
   Private Function utility_index_r2(ByRef mResponses As Dictionary(Of String, Double)) As Double
      ''sf6d response to os sf12v2 

      Dim newPFResp, newRPResp, newBPResp, newVTResp, newSFResp, newREResp, newMHResp As Integer

      If mResponses.ContainsKey("PF02") AndAlso common.in_range(ITEMS("PF02"), mResponses("PF02")) Then
         ' CInt rounds the stored Double to a whole answer.
         newPFResp = CInt(mResponses("PF02"))
      Else
         newPFResp = -1
      End If
      If mResponses.ContainsKey("RP03") AndAlso common.in_range(ITEMS("RP03"), mResponses("RP03")) Then
         newRPResp = CInt(mResponses("RP03"))
      Else
         newRPResp = -1
      End If
      If mResponses.ContainsKey("BP02") AndAlso common.in_range(ITEMS("BP02"), mResponses("BP02")) Then
         newBPResp = CInt(mResponses("BP02"))
      Else
         newBPResp = -1
      End If
      If mResponses.ContainsKey("VT02") AndAlso common.in_range(ITEMS("VT02"), mResponses("VT02")) Then
         newVTResp = CInt(mResponses("VT02"))
      Else
         newVTResp = -1
      End If
      If mResponses.ContainsKey("SF02") AndAlso common.in_range(ITEMS("SF02"), mResponses("SF02")) Then
         newSFResp = CInt(mResponses("SF02"))
      Else
         newSFResp = -1
      End If
      If mResponses.ContainsKey("RE02") AndAlso common.in_range(ITEMS("RE02"), mResponses("RE02")) Then
         newREResp = CInt(mResponses("RE02"))
      Else
         newREResp = -1
      End If
      If mResponses.ContainsKey("MH04") AndAlso common.in_range(ITEMS("MH04"), mResponses("MH04")) Then
         newMHResp = CInt(mResponses("MH04"))
      Else
         newMHResp = -1
      End If


      Dim sfphysR2 As Integer

      ' The physical level runs opposite to the answer: PF02 of 3 is level 1 (no decrement), and 1
      ' is level 3.
      If (newPFResp = 1) Then
         sfphysR2 = 3
      ElseIf (newPFResp = 2) Then
         sfphysR2 = 2
      ElseIf (newPFResp = 3) Then
         sfphysR2 = 1
      Else
         sfphysR2 = -1
      End If

      Dim sfroleR2 As Integer
      ' The role level combines RP03 and RE02: level 1 when both are 5, 2 when only RE02 is 5, 3
      ' when only RP03 is 5, and 4 when neither is.
      If ((newRPResp = -1) Or (newREResp = -1)) Then
         sfroleR2 = -1
      ElseIf ((newRPResp = 5) And (newREResp = 5)) Then
         sfroleR2 = 1
      ElseIf (((newRPResp >= 1) And (newRPResp <= 4)) And (newREResp = 5)) Then
         sfroleR2 = 2
      ElseIf ((newRPResp = 5) And ((newREResp >= 1) And (newREResp <= 4))) Then
         sfroleR2 = 3
      ElseIf (((newRPResp >= 1) And (newRPResp <= 4)) And _
                  ((newREResp >= 1) And (newREResp <= 4))) Then
         sfroleR2 = 4
      End If

      Dim sfsocialR2, sfvitalR2, sfpainR2 As Integer

      ' The pain and vitality levels are the raw answers themselves.
      sfpainR2 = newBPResp
      sfvitalR2 = newVTResp

      Dim mentalR2 As Integer

      ' The social and mental levels reverse the answer, so 5 becomes level 1 and 1 becomes level
      ' 5.
      Select Case newSFResp
         Case 5
            sfsocialR2 = 1
         Case 4
            sfsocialR2 = 2
         Case 3
            sfsocialR2 = 3
         Case 2
            sfsocialR2 = 4
         Case 1
            sfsocialR2 = 5
         Case Else
            sfsocialR2 = -1
      End Select

      Select Case newMHResp
         Case 5
            mentalR2 = 1
         Case 4
            mentalR2 = 2
         Case 3
            mentalR2 = 3
         Case 2
            mentalR2 = 4
         Case 1
            mentalR2 = 5
         Case Else
            mentalR2 = -1
      End Select


      Dim mentalSF6D As Integer
      ' Flags a dimension at any of the listed levels, which subtracts a further 0.077 below. The
      ' flag is computed even when a level is -1, but it is used only when every level is valid.
      If (sfphysR2 = 3) Or (sfroleR2 >= 3) Or (sfpainR2 >= 4) Or (sfvitalR2 >= 4) Or (sfsocialR2 >= 4) Or (mentalR2 >= 4) Then
         mentalSF6D = 1
      Else
         mentalSF6D = 0
      End If
      Dim sf6d_r2 As Double

      ' One unusable dimension makes the whole index -1, the same value clear puts in SF6D_R2.
      If sfphysR2 = -1 Or sfroleR2 = -1 Or sfpainR2 = -1 Or sfvitalR2 = -1 Or sfsocialR2 = -1 Or mentalR2 = -1 Then
         sf6d_r2 = -1
      Else
         Dim mentalAdjR2 As Double

         If (mentalSF6D = 0) Then
            mentalAdjR2 = 0
         ElseIf (mentalSF6D = 1) Then
            mentalAdjR2 = -0.077
         End If

         ' Worked values: the best answers on every dimension give 1.0. The worst give 1 - (0.045
         ' + 0.063 + 0.137 + 0.106 + 0.093 + 0.134) - 0.077 = 0.345.
         sf6d_r2 = 1.0 + _
            UTILITY_R2("SFPhys")(sfphysR2 - 1) + _
            UTILITY_R2("SFRole")(sfroleR2 - 1) + _
            UTILITY_R2("SFPain")(sfpainR2 - 1) + _
            UTILITY_R2("SFVital")(sfvitalR2 - 1) + _
            UTILITY_R2("SFSocial")(sfsocialR2 - 1) + _
            UTILITY_R2("SFMental")(mentalR2 - 1) + _
            mentalAdjR2
      End If

      Return sf6d_r2

   End Function

   ''' <summary>
   ''' Sums the item scores of one scale and rescales them against the bounds summed from
   ''' common.min_and_max. Because the dictionary is passed ByRef and the *_mde routines write into
   ''' it, the caller's dictionary gains any imputed items.
   ''' </summary>
   Public Function transform2(ByRef mResponses As Dictionary(Of String, Double), _
                             ByVal scalename As Object) As Object

      Dim answeredItems As Double
      Dim origItems, util1 As Integer
      Dim util2 As Double
      Dim item
      Dim minval, maxval As Double
      Dim minmin, maxmax As Double
      Dim scaleValue As Double
      ' Counts every entry in the dictionary, so it assumes the dictionary holds only this scale's
      ' items, as the one built in score does.
      util1 = mResponses.Count

      ' Gives the scale's item count: 2 for PF, RP, RE and MH, and 1 for the rest.
      origItems = UBound(SCALES.item(scalename)) + 1

      scaleValue = 0.0

      ' Sets the minimum number of present items: all of them under rule 0, one under rule 1, and
      ' half under rule 2 (1 or 0.5). Any other rule leaves the threshold at 0. A one-item scale
      ' with no answer therefore returns -1 under rules 0 to 2.
      If mMdeRule = 0 Then
         util2 = origItems
      ElseIf mMdeRule = 1 Then
         util2 = 1
      ElseIf mMdeRule = 2 Then
         util2 = origItems / 2
      End If

      If util1 < util2 Then
         transform2 = -1
      Else

         answeredItems = 0
         minmin = 0.0
         maxmax = 0.0
         For Each item In SCALES.item(scalename)

            ' Bounds are summed over every item, answered or not, so the denominator is the
            ' scale's full range.
            common.min_and_max(ITEMS(item), minval, maxval)
            minmin = minmin + minval
            maxmax = maxmax + maxval

            'handle mde logic


            If mResponses.ContainsKey(item) Then
               ' For an answered item, adds its looked-up score; for example, GH01 answer 2 adds
               ' 4.4.
               answeredItems = answeredItems + ITEMS(item)(mResponses(item) - 1)
            Else
               ' For a missing item, the scale's routine tries to fill it from the partner item;
               ' BP, GH, VT and SF have no routine.
               If scalename = "PF" Then
                  pf_mde(mResponses)
               ElseIf scalename = "RP" Then
                  rp_mde(mResponses)
               ElseIf scalename = "RE" Then
                  re_mde(mResponses)
               ElseIf scalename = "MH" Then
                  mh_mde(mResponses)
               End If

               If mResponses.ContainsKey(item) Then
                  ' Adds the imputed value as stored, without the ITEMS lookup; if nothing was
                  ' filled, the item adds 0.
                  answeredItems = answeredItems + mResponses(item)
               End If

            End If


         Next
         ' Example: GH01 answer 2, if common.min_and_max reports 1 and 5, gives (4.4 - 1) / 4 x
         ' 100 = 85. PF with PF04 = 2, PF02 imputed as 2.253162 and bounds summing to 2 and 6
         ' gives (4.253162 - 2) / 4 x 100 ≈ 56.33.
         scaleValue = ((answeredItems - minmin) / (maxmax - minmin)) * 100
         transform2 = scaleValue
      End If

   End Function

   ''' <summary>
   ''' Loads the fixed item, norm, weight and utility tables, then sets estim_rule to 1 and seeds
   ''' results through clear.
   ''' </summary>
   Public Sub New()
      SCALES.Add("PF", New String() {"PF02", "PF04"})
      SCALES.Add("RP", New String() {"RP02", "RP03"})
      SCALES.Add("BP", New String() {"BP02"})
      SCALES.Add("GH", New String() {"GH01"})
      SCALES.Add("VT", New String() {"VT02"})
      SCALES.Add("SF", New String() {"SF02"})
      SCALES.Add("RE", New String() {"RE02", "RE03"})
      SCALES.Add("MH", New String() {"MH03", "MH04"})

      ITEMS.Add("PF02", {1, 2, 3})
      ITEMS.Add("PF04", {1, 2, 3})
      ITEMS.Add("RP02", {1, 2, 3, 4, 5})
      ITEMS.Add("RP03", {1, 2, 3, 4, 5})
      ITEMS.Add("BP02", {5, 4, 3, 2, 1})
      ITEMS.Add("GH01", {5, 4.4, 3.4, 2, 1})
      ITEMS.Add("VT02", {5, 4, 3, 2, 1})
      ITEMS.Add("SF02", {1, 2, 3, 4, 5})
      ITEMS.Add("RE02", {1, 2, 3, 4, 5})
      ITEMS.Add("RE03", {1, 2, 3, 4, 5})
      ITEMS.Add("MH03", {5, 4, 3, 2, 1})
      ITEMS.Add("MH04", {1, 2, 3, 4, 5})

      ' These starting norms match the norms 1 / recall 0 set, though the norms and recall_period
      ' properties read 0 until they are set.
      SF12V2NORMS.Add("PF", {81.18122, 29.10558})
      SF12V2NORMS.Add("RP", {80.52856, 27.13526})
      SF12V2NORMS.Add("BP", {81.74015, 24.53019})
      SF12V2NORMS.Add("GH", {72.19795, 23.19041})
      SF12V2NORMS.Add("VT", {55.5909, 24.8438})
      SF12V2NORMS.Add("SF", {83.73973, 24.75775})
      SF12V2NORMS.Add("RE", {86.41051, 22.35543})
      SF12V2NORMS.Add("MH", {70.18217, 20.50597})

      ' The first entry is the PCS weight and the second the MCS weight. PF, RP, BP and GH carry
      ' most of their weight on PCS; VT, SF, RE and MH carry most of theirs on MCS.
      WEIGHTS.Add("PF", New Double() {0.42402, -0.22999})
      WEIGHTS.Add("RP", New Double() {0.35119, -0.12329})
      WEIGHTS.Add("BP", New Double() {0.31754, -0.09731})
      WEIGHTS.Add("GH", New Double() {0.24954, -0.01571})
      WEIGHTS.Add("VT", New Double() {0.02877, 0.23534})
      WEIGHTS.Add("SF", New Double() {-0.00753, 0.26876})
      WEIGHTS.Add("RE", New Double() {-0.19206, 0.43407})
      WEIGHTS.Add("MH", New Double() {-0.22069, 0.48581})

      ' SFPhys has 3 levels, SFRole 4 and the others 5, matching the level ranges utility_index_r2
      ' produces.
      UTILITY_R2.Add("SFPhys", {0, 0, -0.045})
      UTILITY_R2.Add("SFRole", {0, -0.063, -0.063, -0.063})
      UTILITY_R2.Add("SFSocial", {0, -0.063, -0.066, -0.081, -0.093})
      UTILITY_R2.Add("SFPain", {0, 0, -0.042, -0.077, -0.137})
      UTILITY_R2.Add("SFVital", {0, -0.078, -0.078, -0.078, -0.106})
      UTILITY_R2.Add("SFMental", {0, -0.059, -0.059, -0.113, -0.134})

      ' With this default, score can impute summary scores when only seven scales score.
      mMdeRule = 1
      clear()
   End Sub

End Class
