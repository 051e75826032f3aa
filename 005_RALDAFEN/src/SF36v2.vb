''' <summary>
''' Scores one respondent's item answers, held in a string-keyed dictionary, into eight 0-100 scale
''' scores, their T scores, two weighted component summaries, a count of inconsistent answer pairs
''' and two utility indexes. Everything is written into a results dictionary keyed by name, with -1
''' marking values that could not be computed. The constructor builds the lookup tables, the norms
''' and recall_period setters reload the norm means and SDs, and estim_rule, v1_compat and
''' alt_component_rule steer how score works. score passes each scale through transform (or the PF
''' estimator) and then derives the components; only after it has filled absent items with -1 does
''' it call calc_rci and the utility functions, which look items up directly.
''' </summary>
Public Class SF36v2
    ''' <summary>
    ''' Recode table per item: a response code k is scored as entry k-1, so codes are 1-based and
    ''' each row has one entry per code. Rows such as BP01 and GH01 hold non-linear or reversed
    ''' values, so a raw code and its scored value can differ.
    ''' </summary>
    Private ITEMS As Dictionary(Of String, Double()) = New Dictionary(Of String, Double())
    ''' <summary>
    ''' Oblique component weights per scale, element 0 feeding PCS_OBL and element 1 feeding
    ''' MCS_OBL; these are only reported when alt_component_rule is 1.
    ''' </summary>
    Private WEIGHTS_OBLIQUE As Dictionary(Of String, Double()) = New Dictionary(Of String, Double())
    ''' <summary>
    ''' Orthogonal component weights per scale. The field is declared without a type, so it is used
    ''' late-bound and indexed by the Common.QM_WEIGHT_ELEMENTS values for PCS and MCS rather than
    ''' by literal positions.
    ''' </summary>
    Private WEIGHTS = New Dictionary(Of String, Double())
    ''' <summary>
    ''' Decrement tables for utility_index, keyed by dimension; level n picks entry n-1, and the
    ''' first entry of every row is 0, so level 1 costs nothing.
    ''' </summary>
    Private UTILITY As Dictionary(Of String, Double()) = New Dictionary(Of String, Double())
    ''' <summary>
    ''' Decrement tables for utility_index_r2, laid out and indexed the same way as UTILITY but
    ''' holding different values.
    ''' </summary>
    Private UTILITY_R2 As Dictionary(Of String, Double()) = New Dictionary(Of String, Double())
    ''' <summary>
    ''' Mean (element 0) and standard deviation (element 1) per scale, used to turn a 0-100 score
    ''' into a z score and, in nbs_to_v1, to turn a T score back.
    ''' </summary>
    Private SF36V2NORMS As Dictionary(Of String, Double()) = New Dictionary(Of String, Double())
    ''' <summary>
    ''' Scale name to its item keys. score loops over these to gather answers, and transform uses
    ''' the array length as the full item count when it fills in unanswered items.
    ''' </summary>
    Private SCALES As Dictionary(Of String, String()) = New Dictionary(Of String, String())
    ''' <summary>
    ''' Two threshold values per PF item, copied pairwise into the estimator input when estim_rule
    ''' is 1.
    ''' </summary>
    Private PFTHOLDS As Dictionary(Of String, Double()) = New Dictionary(Of String, Double())
    ''' <summary>
    ''' Item key to numeric response. score adds -1 for every scale item that is absent; because the
    ''' responses setter stores the caller's dictionary reference, those additions also show up in
    ''' the caller's dictionary.
    ''' </summary>
    Private mResponses As Dictionary(Of String, Double) = New Dictionary(Of String, Double)
    Private mResults As Dictionary(Of String, Double) = New Dictionary(Of String, Double)
    ''' <summary>
    ''' Recall-period selector, 0 or 1, combined with mNorms to choose a norm table.
    ''' </summary>
    Private mRecall As Integer
    ''' <summary>
    ''' Selects norm set 1 or 2 and the matching regression set for component estimation; any other
    ''' value leaves the constructor's norms in place and matches no regression branch.
    ''' </summary>
    Private mNorms As Integer
    ''' <summary>
    ''' Missing-data rule: 0 needs every item of a scale, 1 needs one item (and also routes PF
    ''' through the estimator and allows component estimation with one scale missing), 2 needs at
    ''' least half.
    ''' </summary>
    Private mMdeRule As Integer
    ''' <summary>
    ''' When 1, score also writes PCS_OBL and MCS_OBL alongside PCS and MCS.
    ''' </summary>
    Private mAltComponentRule As Integer
    ''' <summary>
    ''' When True, score snaps RP and RE scale scores to fixed bands after their T scores have been
    ''' taken.
    ''' </summary>
    Private mv1_compat As Boolean
    Private mCommon As Common = New Common
    ''' <summary>
    ''' True by default, so score writes MHEnhancedScore unless calc_mhenhanced is set to False.
    ''' </summary>
    Private bcalc_mhenhanced As Boolean = True

    ''' <summary>
    ''' Overwrites all eight norm pairs for the current mNorms and mRecall. Any other combination,
    ''' including mNorms still at its initial 0, changes nothing, so the previous values stay. The
    ''' norms and recall_period setters both call this, so once both have been set the table
    ''' reflects both, whatever order they were set in.
    ''' </summary>
    Private Sub SetSF36v2Norms()
        If mNorms = 1 Then
            If mRecall = 1 Then
                SF36V2NORMS("PF") = New Double() {82.62455, 24.43176}
                SF36V2NORMS("RP") = New Double() {82.65109, 26.19282}
                SF36V2NORMS("BP") = New Double() {73.86999, 24.00884}
                SF36V2NORMS("GH") = New Double() {70.78372, 21.28902}
                SF36V2NORMS("VT") = New Double() {58.41968, 20.87823}
                SF36V2NORMS("SF") = New Double() {85.11568, 23.24464}
                SF36V2NORMS("RE") = New Double() {87.50009, 22.01216}
                SF36V2NORMS("MH") = New Double() {75.76034, 18.04746}
            ElseIf mRecall = 0 Then
                SF36V2NORMS("PF") = New Double() {83.29094, 23.75883}
                SF36V2NORMS("RP") = New Double() {82.50964, 25.52028}
                SF36V2NORMS("BP") = New Double() {71.32527, 23.66224}
                SF36V2NORMS("GH") = New Double() {70.8457, 20.97821}
                SF36V2NORMS("VT") = New Double() {58.31411, 20.01923}
                SF36V2NORMS("SF") = New Double() {84.3025, 22.91921}
                SF36V2NORMS("RE") = New Double() {87.39733, 21.43778}
                SF36V2NORMS("MH") = New Double() {74.98685, 17.75604}
            End If
        ElseIf mNorms = 2 Then
            If mRecall = 1 Then
                SF36V2NORMS("PF") = New Double() {80.307897, 25.9273003}
                SF36V2NORMS("RP") = New Double() {79.7866715, 28.3853229}
                SF36V2NORMS("BP") = New Double() {72.4655479, 25.3287575}
                SF36V2NORMS("GH") = New Double() {65.0835509, 22.6701355}
                SF36V2NORMS("VT") = New Double() {56.0252349, 22.963859}
                SF36V2NORMS("SF") = New Double() {82.9626709, 25.2921695}
                SF36V2NORMS("RE") = New Double() {87.6905813, 21.8336447}
                SF36V2NORMS("MH") = New Double() {74.4216605, 20.1818348}
            ElseIf mRecall = 0 Then
                SF36V2NORMS("PF") = New Double() {80.29541, 26.12419}
                SF36V2NORMS("RP") = New Double() {80.08394, 27.8343}
                SF36V2NORMS("BP") = New Double() {70.2437, 24.80105}
                SF36V2NORMS("GH") = New Double() {65.29969, 21.03075}
                SF36V2NORMS("VT") = New Double() {57.03551, 21.04015}
                SF36V2NORMS("SF") = New Double() {81.69977, 24.93394}
                SF36V2NORMS("RE") = New Double() {85.23697, 23.93446}
                SF36V2NORMS("MH") = New Double() {73.34161, 19.11298}
            End If
        End If
    End Sub
    ''' <summary>
    ''' Empties the responses and reseeds every result key with -1. score never resets results
    ''' itself, so without Clear between respondents a missing scale's T score or an unwritten
    ''' component would keep the previous respondent's value. MHEnhancedScore is not reseeded here.
    ''' </summary>
    Public Sub Clear()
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
        mResults.Add("RCI", -1)
        mResults.Add("SF6D", -1)
        mResults.Add("SF6D_R2", -1)
        mResults.Add("PCS_OBL", -1)
        mResults.Add("MCS_OBL", -1)
    End Sub

    ''' <summary>
    ''' Returns a count of one per scale scored plus one per component written, so a complete form
    ''' gives 10 and a form with one scale missing under rule 1 gives 8 or 9. It changes mResponses
    ''' by adding -1 for absent items before the response-based indexes read it.
    ''' </summary>
    Function score()
        Dim est As New QMEstimator
        Dim org_scale, search_item, req_item
        Dim tot As Integer
        Dim has_mh, has_pf As Boolean
        Dim result, zscore As Double
        Dim dim_missing As String
        Dim tmpResults As Dictionary(Of String, Double), mdn_total, pcs, mcs, pcs_obl, mcs_obl As Double
        Dim nir As Long
        Dim iter As Integer
        Dim hr(), ir() As Integer
        Dim dx(), itmseq() As Double
        Dim wml As Double

        has_pf = True
        has_mh = True
        dim_missing = ""

        pcs = 0
        mcs = 0
        pcs_obl = 0
        mcs_obl = 0
        tot = 0

        ' For each scale, only answers that pass in_range against the item's ITEMS row go into
        ' tmpResults, which is what transform counts and sums. Items not supplied at all are added
        ' to mResponses as -1 so later direct lookups find a key; supplied but out-of-range
        ' answers are left as they are.
        For Each org_scale In SCALES.Keys
            tmpResults = New Dictionary(Of String, Double)
            tmpResults.Clear()

            For Each search_item In SCALES(org_scale)

                If mResponses.ContainsKey(search_item) Then
                    req_item = mResponses(search_item)
                    If mCommon.in_range(ITEMS(search_item), req_item) = True Then
                        tmpResults.Add(search_item, req_item)
                    End If
                Else
                    mResponses.Add(search_item, -1)
                End If

            Next

            ' Under rule 1, PF is scored by the estimator over whatever PF items were answered,
            ' instead of by the summed and rescaled path the other scales use.
            If mMdeRule = 1 And org_scale = "PF" Then

                nir = tmpResults.Count
                If nir = 0 Then
                    dim_missing = "PF"
                    mResults("PF") = -1
                    has_pf = False
                Else
                    iter = 0
                    ' Arrays are sized to the number of answered PF items, with itmseq twice as
                    ' long because each item supplies two thresholds.
                    ReDim hr(CInt(nir - 1))
                    ReDim ir(CInt(nir - 1))
                    ReDim dx(CInt(nir - 1))
                    ReDim itmseq(CInt((nir * 2) - 1))

                    For Each search_item In tmpResults.Keys
                        ' Each answered item gives its code minus one in hr, a fixed 3 in ir, 1 in
                        ' dx and its two PFTHOLDS values at positions 2i and 2i+1 of itmseq; for
                        ' example PF01 answered 2 gives hr 1 and the pair -1.565, 1.539.
                        hr(iter) = CInt(tmpResults(search_item) - 1)
                        ir(iter) = 3
                        dx(iter) = 1
                        itmseq(2 * iter) = PFTHOLDS(search_item)(0)
                        itmseq((2 * iter) + 1) = PFTHOLDS(search_item)(1)
                        iter = iter + 1
                    Next

                    If nir = 0 Then
                        has_pf = False
                        dim_missing = org_scale
                        mResults(org_scale) = -1
                    Else
                        ' The estimator result is mapped onto the 0-100 PF range by wml2pf, and
                        ' from there it is handled like any other scale: T score, component sums
                        ' and the count.
                        wml = est.pf_wml(hr, ir, dx, itmseq, CInt(nir))
                        result = mCommon.wml2pf(wml) 'from wml to pf
                        zscore = (result - SF36V2NORMS(org_scale)(0)) / SF36V2NORMS(org_scale)(1)
                        results.Item("PF_NBS") = (zscore * 10) + 50
                        results.Item("PF") = result

                        pcs = pcs + (zscore * WEIGHTS.item(org_scale)(Common.QM_WEIGHT_ELEMENTS.PCS))
                        mcs = mcs + (zscore * WEIGHTS.item(org_scale)(Common.QM_WEIGHT_ELEMENTS.MCS))

                        pcs_obl = pcs_obl + (zscore * WEIGHTS_OBLIQUE(org_scale)(0))
                        mcs_obl = mcs_obl + (zscore * WEIGHTS_OBLIQUE(org_scale)(1))

                        tot = tot + 1
                    End If
                End If

            Else

                ' All other scales, and PF under rules 0 and 2, are scored by transform from the
                ' valid answers gathered above.
                result = transform(tmpResults, org_scale)

                ' transform returns -1 when too few items were answered; dim_missing keeps the
                ' last missing scale, which names the only one when exactly seven scales scored.
                If result = -1 Then ' missing
                    dim_missing = org_scale
                    mResults(org_scale) = -1
                    If org_scale = "PF" Then has_pf = False
                    If org_scale = "MH" Then has_mh = False
                Else

                    ' The z score is taken from the unbanded score, so v1_compat changes the
                    ' reported scale score but not its T score or the components. With the default
                    ' PF norms a score of 100 gives (100-83.29094)/23.75883, about 0.703, and a T
                    ' score of about 57.03.
                    zscore = (result - SF36V2NORMS(org_scale)(0)) / SF36V2NORMS(org_scale)(1)


                    ' Banding examples: an RP score of 65 lies in [59.375, 71.875) and becomes 50;
                    ' an RE score of 50 lies in [45.8333, 70.8333) and becomes 33.3333.
                    If mv1_compat = True Then
                        Select Case org_scale
                            Case "RP"
                                If result < 40.625 Then
                                    result = 0
                                ElseIf result < 59.375 Then
                                    result = 25
                                ElseIf result < 71.875 Then
                                    result = 50
                                ElseIf result < 90.625 Then
                                    result = 75
                                Else
                                    result = 100
                                End If
                            Case "RE"
                                If result < 45.8333 Then
                                    result = 0
                                ElseIf result < 70.8333 Then
                                    result = 33.3333
                                ElseIf result < 95.8333 Then
                                    result = 66.6667
                                Else
                                    result = 100
                                End If
                        End Select
                    End If


                    mResults(org_scale) = result
                    ' T score is z*10+50, so a score exactly at the norm mean reports 50 and one
                    ' SD above reports 60.
                    mResults(org_scale + "_NBS") = (zscore * 10) + 50

                    ' Each scored scale adds z times its weight to both component sums; if every z
                    ' is 0, both components come out at exactly 50.
                    pcs = pcs + (zscore * WEIGHTS.item(org_scale)(Common.QM_WEIGHT_ELEMENTS.PCS))
                    mcs = mcs + (zscore * WEIGHTS.item(org_scale)(Common.QM_WEIGHT_ELEMENTS.MCS))

                    pcs_obl = pcs_obl + (zscore * WEIGHTS_OBLIQUE(org_scale)(0))
                    mcs_obl = mcs_obl + (zscore * WEIGHTS_OBLIQUE(org_scale)(1))

                    tot = tot + 1
                End If
            End If
        Next


        ' Full components need all eight scales; tot then counts the two components as well,
        ' giving 10.
        If tot = 8 Then
            tot = tot + 2
            mResults("PCS") = pcs * 10 + 50
            mResults("MCS") = mcs * 10 + 50

            If mAltComponentRule = 1 Then
                mResults("PCS_OBL") = pcs_obl * 10 + 50
                mResults("MCS_OBL") = mcs_obl * 10 + 50
            End If

        ElseIf tot = 7 And mMdeRule = 1 Then
            If has_pf = True Then
                If mNorms = 1 Then
                    ' The regressions read mResults scale scores, which already include any
                    ' v1_compat banding of RP and RE; there is no PF case because has_pf is False
                    ' whenever PF is the missing scale.
                    Select Case dim_missing
                        Case "RP"
                            mdn_total = (21.24071) + (mResults("PF") * 0.2238869) + (mResults("BP") * 0.1741955) + (mResults("GH") * 0.1215874) + (mResults("VT") * 0.0315655) + (mResults("SF") * 0.0362153) + (mResults("RE") * -0.0485392) + (mResults("MH") * -0.1510907)
                        Case "BP"
                            mdn_total = (25.2435) + (mResults("PF") * 0.1960337) + (mResults("RP") * 0.1274813) + (mResults("GH") * 0.1420916) + (mResults("VT") * 0.0338593) + (mResults("SF") * 0.0179807) + (mResults("RE") * -0.0624756) + (mResults("MH") * -0.1282145)
                        Case "GH"
                            mdn_total = (24.22246) + (mResults("PF") * 0.2052201) + (mResults("RP") * 0.1018052) + (mResults("BP") * 0.1536889) + (mResults("VT") * 0.0459264) + (mResults("SF") * 0.0018739) + (mResults("RE") * -0.0612133) + (mResults("MH") * -0.101886)
                        Case "VT"
                            mdn_total = (23.54025) + (mResults("PF") * 0.177931) + (mResults("RP") * 0.1003347) + (mResults("BP") * 0.1374818) + (mResults("GH") * 0.1202643) + (mResults("SF") * -0.0019236) + (mResults("RE") * -0.0609998) + (mResults("MH") * -0.1193562)
                        Case "SF"
                            mdn_total = (23.70041) + (mResults("PF") * 0.1775676) + (mResults("RP") * 0.0988142) + (mResults("BP") * 0.1355813) + (mResults("GH") * 0.116696) + (mResults("VT") * 0.0132844) + (mResults("RE") * -0.0611848) + (mResults("MH") * -0.1264084)
                        Case "RE"
                            mdn_total = (23.85786) + (mResults("PF") * 0.1759833) + (mResults("RP") * 0.0899585) + (mResults("BP") * 0.1378381) + (mResults("GH") * 0.1176012) + (mResults("VT") * 0.0178572) + (mResults("SF") * -0.0309172) + (mResults("MH") * -0.1572451)
                        Case "MH"
                            mdn_total = 19.72265 + (mResults("PF") * 0.1909316) + (mResults("RP") * 0.1091331) + (mResults("BP") * 0.137456) + (mResults("GH") * 0.0995656) + (mResults("VT") * -0.0278507) + (mResults("SF") * -0.0330992) + (mResults("RE") * -0.0763918)
                    End Select
                ElseIf mNorms = 2 Then
                    Select Case dim_missing
                        Case "RP"
                            mdn_total = (24.12183831) + (mResults("PF") * 0.23211881) + (mResults("BP") * 0.15056408) + (mResults("GH") * 0.12633852) + (mResults("VT") * 0.02221092) + (mResults("SF") * 0.0190454) + (mResults("RE") * -0.05044887) + (mResults("MH") * -0.13785971)
                        Case "BP"
                            mdn_total = (25.85552956) + (mResults("PF") * 0.18387471) + (mResults("RP") * 0.16208357) + (mResults("GH") * 0.139275) + (mResults("VT") * 0.03908126) + (mResults("SF") * 0.0206908) + (mResults("RE") * -0.09264127) + (mResults("MH") * -0.11881555)
                        Case "GH"
                            mdn_total = (25.94448101) + (mResults("PF") * 0.1815535) + (mResults("RP") * 0.13487764) + (mResults("BP") * 0.14269195) + (mResults("VT") * 0.04908366) + (mResults("SF") * 0.00192734) + (mResults("RE") * -0.08512451) + (mResults("MH") * -0.09601923)
                        Case "VT"
                            mdn_total = (24.76177175) + (mResults("PF") * 0.16228304) + (mResults("RP") * 0.12711409) + (mResults("BP") * 0.12979446) + (mResults("GH") * 0.12210477) + (mResults("SF") * -0.0023683) + (mResults("RE") * -0.08098563) + (mResults("MH") * -0.10862185)
                        Case "SF"
                            mdn_total = (24.90067273) + (mResults("PF") * 0.16231204) + (mResults("RP") * 0.12553721) + (mResults("BP") * 0.1276072) + (mResults("GH") * 0.11852928) + (mResults("VT") * 0.01350412) + (mResults("RE") * -0.08111736) + (mResults("MH") * -0.11653076)
                        Case "RE"
                            mdn_total = 24.1152535 + (mResults("PF") * 0.15800286) + (mResults("RP") * 0.10342589) + (mResults("BP") * 0.13397211) + (mResults("GH") * 0.12194304) + (mResults("VT") * 0.0188016) + (mResults("SF") * -0.02620416) + (mResults("MH") * -0.1553133)
                        Case "MH"
                            mdn_total = (22.58912295) + (mResults("PF") * 0.17147705) + (mResults("RP") * 0.14132939) + (mResults("BP") * 0.12945722) + (mResults("GH") * 0.10703741) + (mResults("VT") * -0.02829182) + (mResults("SF") * -0.02808436) + (mResults("RE") * -0.11557495)
                    End Select
                End If
                ' The regression output is stored as PCS directly, without the *10+50 step used on
                ' the full path.
                tot = tot + 1
                mResults("PCS") = mdn_total
            End If

            ' Mirror of the PCS block for MCS; there is no MH case because has_mh is False
            ' whenever MH is the missing scale.
            If has_mh = True Then
                If mNorms = 1 Then
                    Select Case dim_missing
                        Case "PF"
                            mdn_total = (12.61717) + (mResults("RP") * -0.0600824) + (mResults("BP") * -0.0551836) + (mResults("GH") * -0.0363746) + (mResults("VT") * 0.1108449) + (mResults("SF") * 0.1042703) + (mResults("RE") * 0.1358415) + (mResults("MH") * 0.2947423)
                        Case "RP"
                            mdn_total = (16.78153) + (mResults("PF") * -0.1126334) + (mResults("BP") * -0.0550874) + (mResults("GH") * -0.0090249) + (mResults("VT") * 0.1050934) + (mResults("SF") * 0.1028504) + (mResults("RE") * 0.132915) + (mResults("MH") * 0.2849583)
                        Case "BP"
                            mdn_total = (15.44384) + (mResults("PF") * -0.102045) + (mResults("RP") * -0.043499) + (mResults("GH") * -0.0150962) + (mResults("VT") * 0.1051912) + (mResults("SF") * 0.1102) + (mResults("RE") * 0.1377283) + (mResults("MH") * 0.2767991)
                        Case "GH"
                            mdn_total = (15.87672) + (mResults("PF") * -0.0982021) + (mResults("RP") * -0.0350328) + (mResults("BP") * -0.0427843) + (mResults("VT") * 0.1093602) + (mResults("SF") * 0.1163884) + (mResults("RE") * 0.1372162) + (mResults("MH") * 0.2744423)
                        Case "VT"
                            mdn_total = (14.35819) + (mResults("PF") * -0.0960307) + (mResults("RP") * -0.0268262) + (mResults("BP") * -0.0293302) + (mResults("GH") * 0.0207269) + (mResults("SF") * 0.1277259) + (mResults("RE") * 0.1347213) + (mResults("MH") * 0.3248862)
                        Case "SF"
                            mdn_total = (16.95263) + (mResults("PF") * -0.0854724) + (mResults("RP") * -0.0157411) + (mResults("BP") * -0.0276749) + (mResults("GH") * -0.0025252) + (mResults("VT") * 0.1232922) + (mResults("RE") * 0.1545322) + (mResults("MH") * 0.3139706)
                        Case "RE"
                            mdn_total = (15.61804) + (mResults("PF") * -0.092203) + (mResults("RP") * -0.013652) + (mResults("BP") * -0.0458833) + (mResults("GH") * -0.0090952) + (mResults("VT") * 0.1018128) + (mResults("SF") * 0.1791969) + (mResults("MH") * 0.3480217)
                    End Select
                ElseIf mNorms = 2 Then
                    Select Case dim_missing
                        Case "PF"
                            mdn_total = (13.26167613) + (mResults("RP") * -0.10076402) + (mResults("BP") * -0.05017997) + (mResults("GH") * -0.02120896) + (mResults("VT") * 0.1120455) + (mResults("SF") * 0.10786496) + (mResults("RE") * 0.17679455) + (mResults("MH") * 0.2651341)
                        Case "RP"
                            mdn_total = (14.84589035) + (mResults("PF") * -0.11254474) + (mResults("BP") * -0.04714542) + (mResults("GH") * -0.01016748) + (mResults("VT") * 0.10885576) + (mResults("SF") * 0.10004247) + (mResults("RE") * 0.17089773) + (mResults("MH") * 0.26203965)
                        Case "BP"
                            mdn_total = (14.28005048) + (mResults("PF") * -0.09464588) + (mResults("RP") * -0.05529946) + (mResults("GH") * -0.01378906) + (mResults("VT") * 0.10406673) + (mResults("SF") * 0.10052266) + (mResults("RE") * 0.18515686) + (mResults("MH") * 0.25520451)
                        Case "GH"
                            mdn_total = (14.50802167) + (mResults("PF") * -0.08924871) + (mResults("RP") * -0.04484236) + (mResults("BP") * -0.04015899) + (mResults("VT") * 0.10962356) + (mResults("SF") * 0.10747736) + (mResults("RE") * 0.18166501) + (mResults("MH") * 0.25295376)
                        Case "VT"
                            mdn_total = (13.47372597) + (mResults("PF") * -0.08825228) + (mResults("RP") * -0.03658523) + (mResults("BP") * -0.02484298) + (mResults("GH") * 0.02075072) + (mResults("SF") * 0.11311962) + (mResults("RE") * 0.17529228) + (mResults("MH") * 0.31016381)
                        Case "SF"
                            mdn_total = (14.41723606) + (mResults("PF") * -0.08813377) + (mResults("RP") * -0.02164947) + (mResults("BP") * -0.02397078) + (mResults("GH") * -0.00298896) + (mResults("VT") * 0.1179112) + (mResults("RE") * 0.21252479) + (mResults("MH") * 0.29217996)
                        Case "RE"
                            mdn_total = (16.33919105) + (mResults("PF") * -0.07830422) + (mResults("RP") * 0.00711289) + (mResults("BP") * -0.05265477) + (mResults("GH") * -0.01490162) + (mResults("VT") * 0.10026373) + (mResults("SF") * 0.16018681) + (mResults("MH") * 0.34423586)
                    End Select
                End If
                tot = tot + 1
                mResults("MCS") = mdn_total
            End If
        End If

        ' These run after the scale loop because they look up items such as PF09 and MH04
        ' directly; the loop's -1 fill gives every scale item a key, so those lookups do not throw
        ' on absent answers.
        mResults("RCI") = calc_rci(mResponses)
        mResults("SF6D") = utility_index(mResponses)
        mResults("SF6D_R2") = utility_index_r2(mResponses)
        If bcalc_mhenhanced = True Then
            ' Writing through the indexer adds the MHEnhancedScore key if Clear had not created
            ' it.
            mResults("MHEnhancedScore") = mCommon.CalculateMHEnhancedScore(mResponses)
        End If
        score = tot
    End Function


    ''' <summary>
    ''' Scores a fresh instance with estim_rule 1 and recall 0 on the same responses, takes its MH T
    ''' score rounded to two decimals and passes it to mCommon.MHEnhancedScore. Returns -1 when
    ''' IsMHAllItemsMissingFlag reports MH as all missing, when the nested score throws, or when
    ''' MHEnhancedScore throws.
    ''' </summary>
    Private Function calculateMHEnhancedScore_old(ByRef dicResponses As Dictionary(Of String, Double),
                        ByRef dicResults As Dictionary(Of String, Double)) As Double

        Dim bscore As Double = -1
        Dim flag_nbs As Boolean = False
        Dim bctestmh_score As Double
        Dim bisMHMissing As Boolean = False
        Dim bctestmh_responses As Dictionary(Of String, Double) = New Dictionary(Of String, Double)
        Dim bctestmh_results As Dictionary(Of String, Double) = New Dictionary(Of String, Double)
        Dim tmpdbMHNBS As Double
        Dim tmpdbMH As Double
        Dim bctestmh As New SF36v2

        bisMHMissing = mCommon.IsMHAllItemsMissingFlag(dicResponses)
        If bisMHMissing = True Then
            Return -1

        End If

        ' The dictionary is passed by reference, so the nested score's -1 fill also lands in the
        ' caller's responses. Setting recall_period re-runs SetSF36v2Norms, but the nested
        ' instance's mNorms is still 0, so its constructor norm values are the ones used.
        bctestmh_responses = dicResponses
        With bctestmh
            .Clear()
            .estim_rule = 1
            .recall_period = 0
            .responses = bctestmh_responses
        End With
        Try
            bctestmh.score()
        Catch ex As Exception
            bctestmh_score = -1
            Return bctestmh_score
        End Try

        bctestmh_results = bctestmh.results
        ' MH_NBS and MH are each read from the nested results only when dicResults has that key,
        ' and are rounded to two decimals.
        If dicResults.ContainsKey("MH_NBS") Then
            tmpdbMHNBS = Math.Round(Double.Parse(bctestmh_results("MH_NBS").ToString), 2)
        End If

        If dicResults.ContainsKey("MH") Then
            tmpdbMH = Math.Round(Double.Parse(bctestmh_results("MH").ToString), 2)
        End If
        bctestmh_results = Nothing

        ' A -1 in either value means the nested run could not score MH, and bscore then stays -1.
        If (tmpdbMHNBS <> -1) And (tmpdbMH <> -1) Then
            If (flag_nbs) Then
                tmpdbMHNBS = Math.Round(((Math.Round((tmpdbMH / 5), 0) * 5) - 74.98685) / 17.75604 * 10 + 50, 2)
            End If
            Try
                bscore = mCommon.MHEnhancedScore(tmpdbMHNBS)
            Catch ex As Exception
            End Try
        End If
        Return bscore
    End Function


    ''' <summary>
    ''' Counts internally inconsistent answer pairs. Returns -1 when no listed pair has both items
    ''' in range; otherwise returns the count, from 0 up to 15 (eight PF pairs plus seven others).
    ''' Comparisons use raw response codes, not the ITEMS recodes. VB's And and Or evaluate both
    ''' sides, so every key in the condition is looked up and must exist, which score's -1 fill
    ''' provides.
    ''' </summary>
    Private Function calc_rci(ByRef mResponses As Dictionary(Of String, Double)) As Integer
        Dim matchCount As Integer = 0
        Dim cnt As Integer
        If (mCommon.in_range(ITEMS("PF09"), mResponses("PF09")) And mCommon.in_range(ITEMS("PF01"), mResponses("PF01"))) Or _
             (mCommon.in_range(ITEMS("PF09"), mResponses("PF09")) And mCommon.in_range(ITEMS("PF02"), mResponses("PF02"))) Or _
             (mCommon.in_range(ITEMS("PF09"), mResponses("PF09")) And mCommon.in_range(ITEMS("PF04"), mResponses("PF04"))) Or _
             (mCommon.in_range(ITEMS("PF09"), mResponses("PF09")) And mCommon.in_range(ITEMS("PF07"), mResponses("PF07"))) Or _
             (mCommon.in_range(ITEMS("PF10"), mResponses("PF10")) And mCommon.in_range(ITEMS("PF01"), mResponses("PF01"))) Or _
             (mCommon.in_range(ITEMS("PF10"), mResponses("PF10")) And mCommon.in_range(ITEMS("PF02"), mResponses("PF02"))) Or _
             (mCommon.in_range(ITEMS("PF10"), mResponses("PF10")) And mCommon.in_range(ITEMS("PF04"), mResponses("PF04"))) Or _
              (mCommon.in_range(ITEMS("PF10"), mResponses("PF10")) And mCommon.in_range(ITEMS("PF07"), mResponses("PF07"))) Or _
             (mCommon.in_range(ITEMS("MH03"), mResponses("MH03")) And mCommon.in_range(ITEMS("MH01"), mResponses("MH01"))) Or _
             (mCommon.in_range(ITEMS("MH05"), mResponses("MH05")) And mCommon.in_range(ITEMS("MH04"), mResponses("MH04"))) Or _
             (mCommon.in_range(ITEMS("VT02"), mResponses("VT02")) And mCommon.in_range(ITEMS("VT03"), mResponses("VT03"))) Or _
             (mCommon.in_range(ITEMS("VT01"), mResponses("VT01")) And mCommon.in_range(ITEMS("VT04"), mResponses("VT04"))) Or _
             (mCommon.in_range(ITEMS("GH01"), mResponses("GH01")) And mCommon.in_range(ITEMS("GH05"), mResponses("GH05"))) Or _
             (mCommon.in_range(ITEMS("BP01"), mResponses("BP01")) And mCommon.in_range(ITEMS("BP02"), mResponses("BP02"))) Or _
             (mCommon.in_range(ITEMS("SF01"), mResponses("SF01")) And mCommon.in_range(ITEMS("SF02"), mResponses("SF02"))) _
            Then

            ' A PF09 or PF10 answer of 1 counts once for each of PF01, PF02, PF04 and PF07
            ' answered 2 or 3; for example PF09=1 with PF01=3, PF02=2 and PF04=PF07=1 adds 2.
            If mResponses("PF09") = 1 Then
                If mResponses("PF01") = 2 Or mResponses("PF01") = 3 Then
                    matchCount = matchCount + 1
                End If

                If mResponses("PF02") = 2 Or mResponses("PF02") = 3 Then
                    matchCount = matchCount + 1
                End If

                If mResponses("PF04") = 2 Or mResponses("PF04") = 3 Then
                    matchCount = matchCount + 1
                End If

                If mResponses("PF07") = 2 Or mResponses("PF07") = 3 Then
                    matchCount = matchCount + 1
                End If
            End If

            If mResponses("PF10") = 1 Then
                If mResponses("PF01") = 2 Or mResponses("PF01") = 3 Then
                    matchCount = matchCount + 1
                End If

                If mResponses("PF02") = 2 Or mResponses("PF02") = 3 Then
                    matchCount = matchCount + 1
                End If

                If mResponses("PF04") = 2 Or mResponses("PF04") = 3 Then
                    matchCount = matchCount + 1
                End If

                If mResponses("PF07") = 2 Or mResponses("PF07") = 3 Then
                    matchCount = matchCount + 1
                End If

            End If

            ' And binds tighter than Or, so this reads as (both 1) Or (both 5).
            If mResponses("MH05") = 1 And mResponses("MH04") = 1 Or mResponses("MH05") = 5 And mResponses("MH04") = 5 Then
                matchCount = matchCount + 1
            End If

            If mResponses("MH03") = 1 And mResponses("MH01") = 1 Or mResponses("MH03") = 5 And mResponses("MH01") = 5 Then
                matchCount = matchCount + 1
            End If

            If mResponses("VT01") = 1 And mResponses("VT04") = 1 Or mResponses("VT01") = 5 And mResponses("VT04") = 5 Then
                matchCount = matchCount + 1
            End If

            If mResponses("VT02") = 1 And mResponses("VT03") = 1 Or mResponses("VT02") = 5 And mResponses("VT03") = 5 Then
                matchCount = matchCount + 1
            End If

            ' GH01 and GH05 count at opposite codes (1 and 5, or 5 and 1), because GH05 is recoded
            ' in reverse relative to GH01.
            If mResponses("GH01") = 1 And mResponses("GH05") = 5 Or mResponses("GH01") = 5 And mResponses("GH05") = 1 Then
                matchCount = matchCount + 1
            End If

            If mResponses("SF01") = 1 And mResponses("SF02") = 1 Or mResponses("SF01") = 5 And mResponses("SF02") = 5 Then
                matchCount = matchCount + 1
            End If

            ' BP01 and BP02 count at 1 with 5 or at 6 with 1.
            If mResponses("BP01") = 1 And mResponses("BP02") = 5 Or mResponses("BP01") = 6 And mResponses("BP02") = 1 Then
                matchCount = matchCount + 1
            End If

            cnt = matchCount
        Else

            cnt = -1
        End If
        calc_rci = cnt
    End Function


    ''' <summary>
    ''' Maps eleven items to six dimension levels and adds the UTILITY_R2 decrements to 1; any
    ''' dimension that cannot be set gives -1. Each item is checked separately, so a missing item
    ''' only matters when the level actually depends on it; for example PF01 is needed only when
    ''' PF10 and PF02 are both 3.
    ''' </summary>
    Private Function utility_index_r2(ByRef mResponses As Dictionary(Of String, Double)) As Double
        Dim PF01_x, PF02_x, PF10_x, RP03_x, BP01_x, BP02_x, VT02_x, SF02_x, RE02_x, MH01_x, MH04_x As Integer
        Dim PHYSfdir, ROLEfdir As Integer
        Dim Physcal, BPfdir, SFfdir, MHfdir, VTfdir As Integer
        Dim DecrementConst As Double, util As Double


        ' Responses that fail in_range become -1 so the level rules below can test for them.
        If mCommon.in_range(ITEMS("PF01"), mResponses("PF01")) Then
            PF01_x = CInt(mResponses("PF01"))
        Else
            PF01_x = -1
        End If

        If mCommon.in_range(ITEMS("PF02"), mResponses("PF02")) Then
            PF02_x = CInt(mResponses("PF02"))
        Else
            PF02_x = -1
        End If

        If mCommon.in_range(ITEMS("PF10"), mResponses("PF10")) Then
            PF10_x = CInt(mResponses("PF10"))
        Else
            PF10_x = -1
        End If

        If mCommon.in_range(ITEMS("RP03"), mResponses("RP03")) Then
            RP03_x = CInt(mResponses("RP03"))
        Else
            RP03_x = -1
        End If

        If mCommon.in_range(ITEMS("BP01"), mResponses("BP01")) Then
            BP01_x = CInt(mResponses("BP01"))
        Else
            BP01_x = -1
        End If

        If mCommon.in_range(ITEMS("BP02"), mResponses("BP02")) Then
            BP02_x = CInt(mResponses("BP02"))
        Else
            BP02_x = -1
        End If

        If mCommon.in_range(ITEMS("VT02"), mResponses("VT02")) Then
            VT02_x = CInt(mResponses("VT02"))
        Else
            VT02_x = -1
        End If

        If mCommon.in_range(ITEMS("SF02"), mResponses("SF02")) Then
            SF02_x = CInt(mResponses("SF02"))
        Else
            SF02_x = -1
        End If

        If mCommon.in_range(ITEMS("RE02"), mResponses("RE02")) Then
            RE02_x = CInt(mResponses("RE02"))
        Else
            RE02_x = -1
        End If

        If mCommon.in_range(ITEMS("MH01"), mResponses("MH01")) Then
            MH01_x = CInt(mResponses("MH01"))
        Else
            MH01_x = -1
        End If

        If mCommon.in_range(ITEMS("MH04"), mResponses("MH04")) Then
            MH04_x = CInt(mResponses("MH04"))
        Else
            MH04_x = -1
        End If

        ' PF10 decides first; PF02 is consulted only when PF10 is 3, and PF01 only when both are
        ' 3.
        Select Case PF10_x
            Case -1
                PHYSfdir = -1
            Case 1
                PHYSfdir = 6
            Case 2
                PHYSfdir = 5
            Case 3
                Select Case PF02_x
                    Case -1
                        PHYSfdir = -1
                    Case 1
                        PHYSfdir = 4
                    Case 2
                        PHYSfdir = 3
                    Case 3
                        If PF01_x = -1 Then
                            PHYSfdir = -1
                        ElseIf (PF01_x = 1) Or (PF01_x = 2) Then
                            PHYSfdir = 2
                        ElseIf PF01_x = 3 Then
                            PHYSfdir = 1
                        End If
                End Select
        End Select

        ' Both at 5 give level 1, only RP03 below 5 gives 2, only RE02 below 5 gives 3, and both
        ' below 5 give 4.
        If (RP03_x = -1) Or (RE02_x = -1) Then
            ROLEfdir = -1
        ElseIf RP03_x = 5 And RE02_x = 5 Then
            ROLEfdir = 1
        ElseIf ((RP03_x >= 1) And (RP03_x <= 4)) And RE02_x = 5 Then
            ROLEfdir = 2
        ElseIf (RP03_x = 5) And ((RE02_x >= 1) And (RE02_x <= 4)) Then
            ROLEfdir = 3
        ElseIf ((RP03_x >= 1) And (RP03_x <= 4)) And ((RE02_x >= 1) And (RE02_x <= 4)) Then

            ROLEfdir = 4
        End If

        ' BP02 codes 2 to 5 fix levels 3 to 6; only BP02=1 falls back to BP01, where BP01=1 gives
        ' level 1 and 2 to 6 give level 2.
        Select Case BP02_x
            Case -1
                BPfdir = -1
            Case 5
                BPfdir = 6
            Case 4
                BPfdir = 5
            Case 3
                BPfdir = 4
            Case 2
                BPfdir = 3
            Case 1
                If BP01_x = -1 Then
                    BPfdir = -1
                ElseIf (BP01_x >= 2) And (BP01_x <= 6) Then
                    BPfdir = 2
                ElseIf BP01_x = 1 Then
                    BPfdir = 1
                Else : BPfdir = -1
                End If
            Case Else
                BPfdir = -1
        End Select

        ' VT02's raw code is used directly as the level, 1 to 5, or -1 when invalid.
        VTfdir = VT02_x

        Select Case SF02_x
            Case -1
                SFfdir = -1
            Case 5
                SFfdir = 1
            Case 4
                SFfdir = 2
            Case 3
                SFfdir = 3
            Case 2
                SFfdir = 4
            Case 1
                SFfdir = 5
            Case Else
                SFfdir = -1
        End Select

        ' The worse of MH01 and MH04 decides the level. Because the test for 1 comes before the -1
        ' test, a 1 in either item gives level 5 even when the other is missing.
        If (MH01_x) = 1 Or (MH04_x = 1) Then
            MHfdir = 5
        ElseIf MH01_x = -1 Or MH04_x = -1 Then
            MHfdir = -1
        ElseIf MH01_x = 2 Or MH04_x = 2 Then
            MHfdir = 4
        ElseIf MH01_x = 3 Or MH04_x = 3 Then
            MHfdir = 3
        ElseIf MH01_x = 4 Or MH04_x = 4 Then
            MHfdir = 2
        ElseIf MH01_x = 5 And MH04_x = 5 Then
            MHfdir = 1
        Else : MHfdir = -1
        End If

        ' Physcal is set when any dimension is at one of its upper levels, and it adds the -0.061
        ' term below.
        If (PHYSfdir >= 4) Or (ROLEfdir >= 3) Or (BPfdir >= 5) Or (VTfdir >= 4) Or (SFfdir >= 4) Or (MHfdir >= 4) Then
            Physcal = 1
        Else
            Physcal = 0
        End If

        If (PHYSfdir = -1) Or (ROLEfdir = -1) Or (BPfdir = -1) Or (VTfdir = -1) Or (SFfdir = -1) Or (MHfdir = -1) Then
            utility_index_r2 = -1
        Else

            If Physcal = 0 Then
                DecrementConst = 0
            ElseIf Physcal = 1 Then
                DecrementConst = -0.061
            End If
            ' Example: PF10=1 (level 6, -0.117) with every other dimension at level 1 gives 1 -
            ' 0.117 - 0.061 = 0.822.
            util = 1 + UTILITY_R2("SFPhys")(PHYSfdir - 1) + UTILITY_R2("SFRole")(ROLEfdir - 1) + UTILITY_R2("SFPain")(BPfdir - 1) + UTILITY_R2("SFVital")(VTfdir - 1) + UTILITY_R2("SFSocial")(SFfdir - 1) + UTILITY_R2("SFMental")(MHfdir - 1) + DecrementConst
            utility_index_r2 = util
        End If
        Exit Function
    End Function


    ''' <summary>
    ''' Requires all eleven items to be in range, otherwise -1. Each dimension starts at 0 and is
    ''' raised by successive If blocks, so a later block overrides an earlier one; that order is
    ''' what lets the worse answer win. ModifyPainItemApplies is set whenever a dimension reaches
    ''' one of its upper levels and subtracts 0.032 at the end.
    ''' </summary>
    Private Function utility_index(ByRef mResponses As Dictionary(Of String, Double)) As Double
        Dim PHYSfdir, ROLEfdir, SOCIALfdir, PAINfdir, MENTALfdir, VITALfdir As Integer
        Dim ModifyPainItemApplies As Integer, util As Double

        If mCommon.in_range(ITEMS("PF01"), mResponses("PF01")) And mCommon.in_range(ITEMS("PF02"), mResponses("PF02")) And mCommon.in_range(ITEMS("PF10"), mResponses("PF10")) And mCommon.in_range(ITEMS("RP03"), mResponses("RP03")) And mCommon.in_range(ITEMS("BP01"), mResponses("BP01")) And (mCommon.in_range(ITEMS("BP02"), mResponses("BP02"))) And mCommon.in_range(ITEMS("VT02"), mResponses("VT02")) And mCommon.in_range(ITEMS("SF02"), mResponses("SF02")) And mCommon.in_range(ITEMS("RE02"), mResponses("RE02")) And mCommon.in_range(ITEMS("MH01"), mResponses("MH01")) And (mCommon.in_range(ITEMS("MH04"), mResponses("MH04"))) Then

            PHYSfdir = 0
            ROLEfdir = 0
            SOCIALfdir = 0
            PAINfdir = 0
            MENTALfdir = 0
            VITALfdir = 0
            ModifyPainItemApplies = 0

            ' PF01 sets level 1 or 2, PF02 then overrides with 3 or 4, and PF10 overrides with 5
            ' or 6.
            If mResponses("PF01") = 3.0 Then
                PHYSfdir = 1
            ElseIf mResponses("PF01") = 2.0 Then
                PHYSfdir = 2
            ElseIf mResponses("PF01") = 1.0 Then
                PHYSfdir = 2
            End If

            If mResponses("PF02") = 2 Then
                PHYSfdir = 3
            End If

            If mResponses("PF02") = 1 Then
                PHYSfdir = 4
                ModifyPainItemApplies = 1
            End If

            If mResponses("PF10") = 2 Then
                PHYSfdir = 5
                ModifyPainItemApplies = 1
            End If

            If mResponses("PF10") = 1 Then
                PHYSfdir = 6
                ModifyPainItemApplies = 1
            End If

            ' RP03 below 5 gives level 2, RE02 below 5 overrides with 3, and both below 5 override
            ' with 4.
            If mResponses("RP03") = 5 And mResponses("RE02") = 5 Then
                ROLEfdir = 1
            End If

            If mResponses("RP03") = 1 Or mResponses("RP03") = 2 Or mResponses("RP03") = 3 Or mResponses("RP03") = 4 Then
                ROLEfdir = 2
            End If

            If mResponses("RE02") = 1 Or mResponses("RE02") = 2 Or mResponses("RE02") = 3 Or mResponses("RE02") = 4 Then
                ROLEfdir = 3
                ModifyPainItemApplies = 1
            End If

            If (mResponses("RP03") = 1 Or mResponses("RP03") = 2 Or mResponses("RP03") = 3 Or mResponses("RP03") = 4) And (mResponses("RE02") = 1 Or mResponses("RE02") = 2 Or mResponses("RE02") = 3 Or mResponses("RE02") = 4) Then
                ROLEfdir = 4
                ModifyPainItemApplies = 1
            End If

            ' SF02 codes 5 down to 1 give levels 1 up to 5.
            If mResponses("SF02") = 5 Then
                SOCIALfdir = 1
            ElseIf mResponses("SF02") = 4 Then
                SOCIALfdir = 2
            ElseIf mResponses("SF02") = 3 Then
                SOCIALfdir = 3
            ElseIf mResponses("SF02") = 2 Then
                SOCIALfdir = 4
                ModifyPainItemApplies = 1
            ElseIf mResponses("SF02") = 1 Then
                SOCIALfdir = 5
                ModifyPainItemApplies = 1
            End If

            ' BP01 sets level 1 or 2 first, and BP02 may raise it below.
            If mResponses("BP01") = 1 Then
                PAINfdir = 1
            End If

            If mResponses("BP01") = 2 Or mResponses("BP01") = 3 Or mResponses("BP01") = 4 Or mResponses("BP01") = 5 Or mResponses("BP01") = 6 Then
                PAINfdir = 2
            End If

            ' BP02=1 keeps the BP01-based level; 2 to 5 override it with 3 to 6; any other value
            ' forces 0, which later makes the whole index -1.
            Select Case mResponses("BP02")
                Case 1
                Case 2
                    PAINfdir = 3
                Case 3
                    PAINfdir = 4
                Case 4
                    PAINfdir = 5
                    ModifyPainItemApplies = 1
                Case 5
                    PAINfdir = 6
                    ModifyPainItemApplies = 1
                Case Else
                    PAINfdir = 0
            End Select

            ' Checked from code 5 down to code 1, so the lower code of MH01 and MH04 decides the
            ' level.
            If mResponses("MH01") = 5 Then
                MENTALfdir = 1
            End If

            If mResponses("MH04") = 5 Then
                MENTALfdir = 1
            End If

            If mResponses("MH01") = 4 Or mResponses("MH04") = 4 Then
                MENTALfdir = 2
            End If

            If mResponses("MH01") = 3 Or mResponses("MH04") = 3 Then
                MENTALfdir = 3
            End If

            If mResponses("MH01") = 2 Or mResponses("MH04") = 2 Then
                MENTALfdir = 4
                ModifyPainItemApplies = 1

            End If

            If mResponses("MH01") = 1 Or mResponses("MH04") = 1 Then
                MENTALfdir = 5
                ModifyPainItemApplies = 1
            End If

            ' VT02 codes 1 to 5 give levels 1 to 5 directly.
            If mResponses("VT02") = 1 Then
                VITALfdir = 1
            ElseIf mResponses("VT02") = 2 Then
                VITALfdir = 2
            ElseIf mResponses("VT02") = 3 Then
                VITALfdir = 3
            ElseIf mResponses("VT02") = 4 Then
                VITALfdir = 4
                ModifyPainItemApplies = 1
            ElseIf mResponses("VT02") = 5 Then
                VITALfdir = 5
                ModifyPainItemApplies = 1
            End If

            ' A dimension still at 0 means no branch matched its value, and the index is then
            ' reported as -1.
            If PHYSfdir = 0 Or ROLEfdir = 0 Or SOCIALfdir = 0 Or PAINfdir = 0 Or MENTALfdir = 0 Or VITALfdir = 0 Then
                util = -1.0
            Else
                ' Example: PF10=1 (level 6, -0.134) with every other dimension at level 1 gives 1
                ' - 0.134 - 0.032 = 0.834.
                util = 1 + UTILITY("SFPhys")(PHYSfdir - 1) + UTILITY("SFRole")(ROLEfdir - 1) + UTILITY("SFSocial")(SOCIALfdir - 1) + UTILITY("SFPain")(PAINfdir - 1) + UTILITY("SFMental")(MENTALfdir - 1) + UTILITY("SFVital")(VITALfdir - 1) + 0
                If ModifyPainItemApplies = 1 Then
                    util = util - 0.032
                End If
            End If
        Else
            util = -1.0
        End If

        utility_index = util
        Exit Function


    End Function


    ''' <summary>
    ''' Turns one scale's valid answers into a 0-100 score: recoded values are summed, each
    ''' unanswered item is filled with the mean of the answered ones, and the total is rescaled
    ''' between the lowest and highest possible totals. The mResponses parameter here is score's
    ''' tmpResults, so its Count is the number of valid answers, not the whole response set.
    ''' </summary>
    Private Function transform(ByRef mResponses As Dictionary(Of String, Double), scalename As String) As Double
        Dim tot As Integer, max_tot As Integer, score As Double
        Dim hiresp, totAdmin, qthresh, maxs, mins, maxtot, mintot As Double
        Dim item

        tot = mResponses.Count
        max_tot = UBound(SCALES(scalename)) + 1
        score = 0

        ' Rule 0 needs every item, rule 1 one item, rule 2 half; for GH with 5 items rule 2 needs
        ' 3 answers, since 2 is below 2.5.
        If mMdeRule = 0 Then
            qthresh = max_tot
        ElseIf mMdeRule = 1 Then
            qthresh = 1
        ElseIf mMdeRule = 2 Then
            qthresh = max_tot / 2
        End If
        If tot < qthresh Then
            transform = -1
            Exit Function
        End If

        'org computation
        totAdmin = 0
        hiresp = 0
        mintot = 0
        maxtot = 0
        ' BP totals run from 2 to 12. When both items are answered, BP01=1 with BP02=1 scores 6
        ' for BP02 instead of its table value 5. When BP01 is absent, BP02 is stretched by
        ' *1.25-0.25, mapping its 1-5 values onto 1-6 like BP01.
        If scalename = "BP" Then
            mintot = 2
            maxtot = 12

            If mResponses.ContainsKey("BP01") Then
                totAdmin = totAdmin + ITEMS("BP01")(CInt(mResponses("BP01") - 1))
            ElseIf mResponses.ContainsKey("BP1") Then
                totAdmin = totAdmin + ITEMS("BP1")(CInt(mResponses("BP1") - 1))
            End If

            If mResponses.ContainsKey("BP02") Then
                If mResponses.ContainsKey("BP01") Then
                    If mResponses("BP01") = 1 And mResponses("BP02") = 1 Then
                        totAdmin = totAdmin + 6
                    Else
                        totAdmin = totAdmin + ITEMS("BP02")(CInt(mResponses("BP02") - 1))
                    End If
                Else
                    totAdmin = totAdmin + ITEMS("BP02")(CInt(mResponses("BP02") - 1)) * 1.25 - 0.25
                End If
            ElseIf mResponses.ContainsKey("BP2") Then
                If mResponses.ContainsKey("BP1") Then
                    If mResponses("BP1") = 1 And mResponses("BP2") = 1 Then
                        totAdmin = totAdmin + 6
                    Else
                        totAdmin = totAdmin + ITEMS("BP2")(CInt(mResponses("BP2") - 1))
                    End If
                Else
                    totAdmin = totAdmin + ITEMS("BP2")(CInt(mResponses("BP2") - 1)) * 1.25 - 0.25
                End If
            End If
        Else
            ' Other scales take their bounds by summing mCommon.min_and_max over each item's ITEMS
            ' row, and add the recoded value of every answered item.
            For Each item In SCALES(scalename)
                mCommon.min_and_max(ITEMS(item), mins, maxs)
                mintot = mintot + mins
                maxtot = maxtot + maxs

                If mResponses.ContainsKey(item) Then
                    totAdmin = totAdmin + ITEMS(item)(CInt(mResponses(item) - 1))
                End If
            Next
        End If
        ' Example for BP: BP01=3 (4.2) and BP02=2 (4) total 8.2, giving (8.2-2)/10*100 = 62. With
        ' only BP02=3 answered, 3*1.25-0.25 = 3.5, the fill adds another 3.5 for the absent item,
        ' and the score is (7-2)/10*100 = 50.
        hiresp = totAdmin / tot
        totAdmin = totAdmin + (hiresp * (max_tot - tot))

        score = (totAdmin - mintot) / (maxtot - mintot) * 100
        transform = score
    End Function

    ''' <summary>
    ''' Reads finished 0-100 scale scores from responses under the scale names (PF, RP and so on),
    ''' copies them to results, and bands RP and RE the same way score does under v1_compat; an
    ''' absent value or one outside 0-100 becomes -1.
    ''' </summary>
    Sub v2_to_v1()
        For Each item In SCALES.Keys
            If mResponses.ContainsKey(item) AndAlso mResponses(item) <= 100 AndAlso mResponses(item) >= 0 Then
                Select Case item
                    Case "RP"
                        If mResponses(item) < 40.625 Then
                            mResults(item) = 0
                        ElseIf mResponses(item) < 59.375 Then
                            mResults(item) = 25
                        ElseIf mResponses(item) < 71.875 Then
                            mResults(item) = 50
                        ElseIf mResponses(item) < 90.625 Then
                            mResults(item) = 75
                        Else
                            mResults(item) = 100
                        End If
                    Case "RE"
                        If mResponses(item) < 45.8333 Then
                            mResults(item) = 0
                        ElseIf mResponses(item) < 70.8333 Then
                            mResults(item) = 33.3333
                        ElseIf mResponses(item) < 95.8333 Then
                            mResults(item) = 66.6667
                        Else
                            mResults(item) = 100
                        End If
                    Case Else
                        mResults(item) = mResponses(item)
                End Select
            Else
                mResults(item) = -1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads T scores under "&lt;scale&gt;_NBS" keys, converts each back to 0-100 with the current
    ''' norms, then bands RP and RE and clamps the other scales to 0-100. The accepted T range runs
    ''' from one point below the T of a 0 score to one point above the T of 100; with the default PF
    ''' norms that is about 13.94 to 58.03.
    ''' </summary>
    Sub nbs_to_v1()
        Dim z1 As Double
        Dim z0 As Double
        Dim nbs As Double
        For Each item In SCALES.Keys
            z0 = -(SF36V2NORMS(item)(0) / SF36V2NORMS(item)(1))
            z0 = ((z0 * 10) + 50) - 1
            z1 = ((100 - SF36V2NORMS(item)(0)) / SF36V2NORMS(item)(1))
            z1 = ((z1 * 10) + 50) + 1

            If mResponses.ContainsKey(item + "_NBS") AndAlso mResponses(item + "_NBS") <= z1 AndAlso mResponses(item + "_NBS") >= z0 Then
                nbs = mResponses(item + "_NBS")
                ' Inverse of the T formula: T 50 gives back the norm mean and T 60 the mean plus
                ' one SD.
                nbs = (nbs - 50) / 10
                nbs = nbs * SF36V2NORMS(item)(1)
                nbs = nbs + SF36V2NORMS(item)(0)

                Select Case item
                    Case "RP"
                        If nbs < 40.625 Then
                            mResults(item) = 0
                        ElseIf nbs < 59.375 Then
                            mResults(item) = 25
                        ElseIf nbs < 71.875 Then
                            mResults(item) = 50
                        ElseIf nbs < 90.625 Then
                            mResults(item) = 75
                        Else
                            mResults(item) = 100
                        End If
                    Case "RE"
                        If nbs < 45.8333 Then
                            mResults(item) = 0
                        ElseIf nbs < 70.8333 Then
                            mResults(item) = 33.3333
                        ElseIf nbs < 95.8333 Then
                            mResults(item) = 66.6667
                        Else
                            mResults(item) = 100
                        End If
                    Case Else
                        ' The one-point margin on the accepted range lets values slightly past 0
                        ' or 100 through, and they are clamped here.
                        If nbs < 0 Then
                            mResults(item) = 0
                        ElseIf nbs > 100 Then
                            mResults(item) = 100
                        Else
                            mResults(item) = nbs
                        End If
                End Select
            Else
                mResults(item) = -1
            End If
        Next

    End Sub

    Public Property v1_compat() As Boolean
        Get
            Return mv1_compat
        End Get
        Set(ByVal value As Boolean)
            mv1_compat = value
        End Set
    End Property

    Public Property alt_component_rule() As Integer
        Get
            Return mAltComponentRule
        End Get
        Set(ByVal value As Integer)
            mAltComponentRule = value
        End Set
    End Property

    Public Property calc_mhenhanced As Boolean
        Get
            Return bcalc_mhenhanced
        End Get
        Set(value As Boolean)
            bcalc_mhenhanced = value
        End Set
    End Property
    ''' <summary>
    ''' Setting the value reloads the norm table immediately through SetSF36v2Norms.
    ''' </summary>
    Public Property norms() As Integer
        Get
            Return mNorms
        End Get
        Set(ByVal value As Integer)
            mNorms = value
            SetSF36v2Norms()
        End Set
    End Property

    ''' <summary>
    ''' Also reloads the norm table, so norms and recall_period can be set in either order.
    ''' </summary>
    Public Property recall_period() As Integer
        Get
            Return mRecall
        End Get
        Set(ByVal value As Integer)
            mRecall = value
            SetSF36v2Norms()
        End Set
    End Property

    Public Property estim_rule() As Integer
        Get
            Return mMdeRule
        End Get
        Set(ByVal value As Integer)
            mMdeRule = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the live dictionary, so a later score or Clear changes what a caller
    ''' already holds.
    ''' </summary>
    Public Property results() As Dictionary(Of String, Double)
        Get
            Return mResults
        End Get
        Set(ByVal value As Dictionary(Of String, Double))
            mResults = value
        End Set
    End Property

    ''' <summary>
    ''' score expects item keys as listed in SCALES (for example PF01), while v2_to_v1 and nbs_to_v1
    ''' expect scale names or "&lt;scale&gt;_NBS" keys.
    ''' </summary>
    Public Property responses() As Dictionary(Of String, Double)
        Get
            Return mResponses
        End Get
        Set(ByVal value As Dictionary(Of String, Double))
            mResponses = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the fixed tables. The initial norm values equal the mNorms 1, recall 0 set in
    ''' SetSF36v2Norms, although mNorms itself stays 0 until norms is assigned.
    ''' </summary>
    Sub New()
        SCALES.Add("PF", New String() {"PF01", "PF02", "PF03", "PF04", "PF05", "PF06", "PF07", "PF08", "PF09", "PF10"})
        SCALES.Add("RP", New String() {"RP01", "RP02", "RP03", "RP04"})
        SCALES.Add("BP", New String() {"BP01", "BP02"})
        SCALES.Add("GH", New String() {"GH01", "GH02", "GH03", "GH04", "GH05"})
        SCALES.Add("VT", New String() {"VT01", "VT02", "VT03", "VT04"})
        SCALES.Add("SF", New String() {"SF01", "SF02"})
        SCALES.Add("RE", New String() {"RE01", "RE02", "RE03"})
        SCALES.Add("MH", New String() {"MH01", "MH02", "MH03", "MH04", "MH05"})
        ITEMS.Add("HT", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("PF01", New Double() {1, 2, 3})
        ITEMS.Add("PF02", New Double() {1, 2, 3})
        ITEMS.Add("PF03", New Double() {1, 2, 3})
        ITEMS.Add("PF04", New Double() {1, 2, 3})
        ITEMS.Add("PF05", New Double() {1, 2, 3})
        ITEMS.Add("PF06", New Double() {1, 2, 3})
        ITEMS.Add("PF07", New Double() {1, 2, 3})
        ITEMS.Add("PF08", New Double() {1, 2, 3})
        ITEMS.Add("PF09", New Double() {1, 2, 3})
        ITEMS.Add("PF10", New Double() {1, 2, 3})
        ITEMS.Add("RP01", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("RP02", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("RP03", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("RP04", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("BP01", New Double() {6, 5.4, 4.2, 3.1, 2.2, 1})
        ITEMS.Add("BP02", New Double() {5, 4, 3, 2, 1})
        ITEMS.Add("GH01", New Double() {5, 4.4, 3.4, 2, 1})
        ITEMS.Add("GH02", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("GH03", New Double() {5, 4, 3, 2, 1})
        ITEMS.Add("GH04", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("GH05", New Double() {5, 4, 3, 2, 1})
        ITEMS.Add("VT01", New Double() {5, 4, 3, 2, 1})
        ITEMS.Add("VT02", New Double() {5, 4, 3, 2, 1})
        ITEMS.Add("VT03", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("VT04", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("SF01", New Double() {5, 4, 3, 2, 1})
        ITEMS.Add("SF02", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("RE01", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("RE02", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("RE03", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("MH01", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("MH02", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("MH03", New Double() {5, 4, 3, 2, 1})
        ITEMS.Add("MH04", New Double() {1, 2, 3, 4, 5})
        ITEMS.Add("MH05", New Double() {5, 4, 3, 2, 1})
        SF36V2NORMS.Add("PF", New Double() {83.29094, 23.75883})
        SF36V2NORMS.Add("RP", New Double() {82.50964, 25.52028})
        SF36V2NORMS.Add("BP", New Double() {71.32527, 23.66224})
        SF36V2NORMS.Add("GH", New Double() {70.8457, 20.97821})
        SF36V2NORMS.Add("VT", New Double() {58.31411, 20.01923})
        SF36V2NORMS.Add("SF", New Double() {84.3025, 22.91921})
        SF36V2NORMS.Add("RE", New Double() {87.39733, 21.43778})
        SF36V2NORMS.Add("MH", New Double() {74.98685, 17.75604})

        WEIGHTS.Add("PF", New Double() {0.42402, -0.22999})
        WEIGHTS.Add("RP", New Double() {0.35119, -0.12329})
        WEIGHTS.Add("BP", New Double() {0.31754, -0.09731})
        WEIGHTS.Add("GH", New Double() {0.24954, -0.01571})
        WEIGHTS.Add("VT", New Double() {0.02877, 0.23534})
        WEIGHTS.Add("SF", New Double() {-0.00753, 0.26876})
        WEIGHTS.Add("RE", New Double() {-0.19206, 0.43407})
        WEIGHTS.Add("MH", New Double() {-0.22069, 0.48581})
        WEIGHTS_OBLIQUE.Add("PF", New Double() {0.3445, -0.10655})
        WEIGHTS_OBLIQUE.Add("RP", New Double() {0.30379, -0.02356})
        WEIGHTS_OBLIQUE.Add("BP", New Double() {0.27858, -0.00766})
        WEIGHTS_OBLIQUE.Add("GH", New Double() {0.23562, 0.05247})
        WEIGHTS_OBLIQUE.Add("VT", New Double() {0.09233, 0.23434})
        WEIGHTS_OBLIQUE.Add("SF", New Double() {0.06661, 0.25667})
        WEIGHTS_OBLIQUE.Add("RE", New Double() {-0.06539, 0.36583})
        WEIGHTS_OBLIQUE.Add("MH", New Double() {-0.0787, 0.40787})
        UTILITY.Add("SFPhys", New Double() {0, -0.056, -0.056, -0.072, -0.08, -0.134})
        UTILITY.Add("SFRole", New Double() {0, -0.073, -0.073, -0.073})
        UTILITY.Add("SFSocial", New Double() {0, -0.08, -0.082, -0.091, -0.107})
        UTILITY.Add("SFPain", New Double() {0, -0.052, -0.052, -0.076, -0.107, -0.179})
        UTILITY.Add("SFMental", New Double() {0, -0.062, -0.062, -0.121, -0.136})
        UTILITY.Add("SFVital", New Double() {0, 0, -0.017, -0.017, -0.043})
        UTILITY_R2.Add("SFPhys", New Double() {0, -0.035, -0.035, -0.044, -0.056, -0.117})
        UTILITY_R2.Add("SFRole", New Double() {0, -0.053, -0.053, -0.053})
        UTILITY_R2.Add("SFSocial", New Double() {0, -0.057, -0.059, -0.072, -0.087})
        UTILITY_R2.Add("SFPain", New Double() {0, -0.042, -0.042, -0.065, -0.102, -0.171})
        UTILITY_R2.Add("SFMental", New Double() {0, -0.042, -0.042, -0.1, -0.118})
        UTILITY_R2.Add("SFVital", New Double() {0, -0.071, -0.071, -0.071, -0.092})
        PFTHOLDS.Add("PF01", New Double() {-1.565, 1.539})
        PFTHOLDS.Add("PF02", New Double() {-4.159, -1.543})
        PFTHOLDS.Add("PF03", New Double() {-4.857, -2.288})
        PFTHOLDS.Add("PF04", New Double() {-3.295, -0.63})
        PFTHOLDS.Add("PF05", New Double() {-4.928, -2.545})
        PFTHOLDS.Add("PF06", New Double() {-4.087, -0.799})
        PFTHOLDS.Add("PF07", New Double() {-2.737, -0.973})
        PFTHOLDS.Add("PF08", New Double() {-3.602, -2.192})
        PFTHOLDS.Add("PF09", New Double() {-5.064, -3.39})
        PFTHOLDS.Add("PF10", New Double() {-6.286, -4.77})
        mv1_compat = False

    End Sub


End Class
