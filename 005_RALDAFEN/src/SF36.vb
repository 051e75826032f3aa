' Scores one set of questionnaire answers held in responses into eight 0 to 100 scale scores,
' their norm-based values, two summary components, a response-consistency count and two utility
' indices, all written into results. The constructor fills lookup tables keyed by scale or item
' code. The norms and recall_period properties swap the norm table, estim_rule sets how many
' answered items a scale needs and whether PF goes through QMEstimator, and alt_component_rule
' turns on the oblique components. clear seeds every result key with -1, and score then overwrites
' what it can compute from responses keyed by item code such as "PF01". v1_to_nbs is a separate
' path that turns finished scale scores, keyed by scale name, into norm-based values.
Imports System.Math

Public Class SF36

#Region "ivars"
    ''' <summary>
    ''' Maps an item code to the score of each answer position: response r scores ITEMS(code)(r -
    ''' 1), so an answer of 2 to GH01 scores 4.4. The array length is the number of allowed answers,
    ''' and the same arrays go to mCommon.in_range and min_and_max, so adding an answer option means
    ''' lengthening the array here.
    ''' </summary>
    Private ITEMS As New Dictionary(Of String, Double())
    Private WEIGHTS_OBLIQUE As New Dictionary(Of String, Double())
    ''' <summary>
    ''' Declared As Object, so every Add and item call on it is bound at run time; score picks its
    ''' two columns with Common.QM_WEIGHT_ELEMENTS values rather than fixed indexes.
    ''' </summary>
    Private WEIGHTS As Object = New Dictionary(Of String, Double())
    Private UTILITY As New Dictionary(Of String, Double())
    Private UTILITY_R2 As New Dictionary(Of String, Double())
    ''' <summary>
    ''' Per scale pair used as (score - first) / second to get a z-value; SetSF36Norms replaces the
    ''' pairs in place.
    ''' </summary>
    Private SF36NORMS As New Dictionary(Of String, Double())
    ''' <summary>
    ''' Scale name to its item codes; its keys drive the loops in score and v1_to_nbs, and each
    ''' array length is scale_count in transform.
    ''' </summary>
    Private SCALES As New Dictionary(Of String, String())
    Private PFTHOLDS As New Dictionary(Of String, Double())
    ''' <summary>
    ''' Keyed by item code for score, holding the 1-based answer position, or by scale name for
    ''' v1_to_nbs, holding a 0 to 100 score.
    ''' </summary>
    Private mResponses As New Dictionary(Of String, Double)
    Private mResults As New Dictionary(Of String, Double)
    Private mRecall As Integer
    Private mNorms As Integer
    ''' <summary>
    ''' 0 needs every item of a scale, 1 needs one item and also routes PF through QMEstimator and
    ''' allows estimated components, 2 needs half the items.
    ''' </summary>
    Private mMdeRule As Integer
    ''' <summary>
    ''' Only the value 1 makes score write PCS_OBL and MCS_OBL.
    ''' </summary>
    Private mAltComponentRule As Integer
    Private mCommon As New Common()
#End Region 'ivars

#Region "constructor"
    Sub New()
        SCALES.Add("PF", New String() {"PF01", "PF02", "PF03", "PF04", "PF05", "PF06", _
            "PF07", "PF08", "PF09", "PF10"})
        SCALES.Add("RP", New String() {"RP01", "RP02", "RP03", "RP04"})
        SCALES.Add("BP", New String() {"BP01", "BP02"})
        SCALES.Add("GH", New String() {"GH01", "GH02", "GH03", "GH04", "GH05"})
        SCALES.Add("VT", New String() {"VT01", "VT02", "VT03", "VT04"})
        SCALES.Add("SF", New String() {"SF01", "SF02"})
        SCALES.Add("RE", New String() {"RE01", "RE02", "RE03"})
        SCALES.Add("MH", New String() {"MH01", "MH02", "MH03", "MH04", "MH05"})

'RALDAFEN Items and Response Values
ITEMS.Add("HT", New Double() {1, 2, 3, 4, 5})
' HT has answer values but sits in no SCALES entry, so no scoring path reads it.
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
ITEMS.Add("RP01", New Double() {1, 2})
ITEMS.Add("RP02", New Double() {1, 2})
ITEMS.Add("RP03", New Double() {1, 2})
ITEMS.Add("RP04", New Double() {1, 2})
ITEMS.Add("BP01", New Double() {6, 5.4, 4.2, 3.1, 2.2, 1})
ITEMS.Add("BP02", New Double() {5, 4, 3, 2, 1})
ITEMS.Add("GH01", New Double() {5, 4.4, 3.4, 2, 1})
ITEMS.Add("GH02", New Double() {1, 2, 3, 4, 5})
ITEMS.Add("GH03", New Double() {5, 4, 3, 2, 1})
ITEMS.Add("GH04", New Double() {1, 2, 3, 4, 5})
ITEMS.Add("GH05", New Double() {5, 4, 3, 2, 1})
ITEMS.Add("VT01", New Double() {6, 5, 4, 3, 2, 1})
ITEMS.Add("VT02", New Double() {6, 5, 4, 3, 2, 1})
ITEMS.Add("VT03", New Double() {1, 2, 3, 4, 5, 6})
ITEMS.Add("VT04", New Double() {1, 2, 3, 4, 5, 6})
ITEMS.Add("SF01", New Double() {5, 4, 3, 2, 1})
ITEMS.Add("SF02", New Double() {1, 2, 3, 4, 5})
ITEMS.Add("RE01", New Double() {1, 2})
ITEMS.Add("RE02", New Double() {1, 2})
ITEMS.Add("RE03", New Double() {1, 2})
ITEMS.Add("MH01", New Double() {1, 2, 3, 4, 5, 6})
ITEMS.Add("MH02", New Double() {1, 2, 3, 4, 5, 6})
ITEMS.Add("MH03", New Double() {6, 5, 4, 3, 2, 1})
ITEMS.Add("MH04", New Double() {1, 2, 3, 4, 5, 6})
ITEMS.Add("MH05", New Double() {6, 5, 4, 3, 2, 1})

'v1 NBS normative data
SF36NORMS.Add("PF", New Double() {82.96845, 23.83795})
SF36NORMS.Add("RP", New Double() {77.93107, 35.34865})
SF36NORMS.Add("BP", New Double() {70.22865, 23.3531})
SF36NORMS.Add("GH", New Double() {70.1006, 21.359})
SF36NORMS.Add("VT", New Double() {56.99917, 21.12677})
SF36NORMS.Add("SF", New Double() {83.56494, 23.02758})
SF36NORMS.Add("RE", New Double() {83.10276, 31.64149})
SF36NORMS.Add("MH", New Double() {75.21913, 17.60698})

'unit weights
WEIGHTS.Add("PF", New Double() {0.42402, -0.22999})
' One column per component; score multiplies each scale z-value by it, sums across scales, then
' rescales the sum by *10+50.
WEIGHTS.Add("RP", New Double() {0.35119, -0.12329})
WEIGHTS.Add("BP", New Double() {0.31754, -0.09731})
WEIGHTS.Add("GH", New Double() {0.24954, -0.01571})
WEIGHTS.Add("VT", New Double() {0.02877, 0.23534})
WEIGHTS.Add("SF", New Double() {-0.00753, 0.26876})
WEIGHTS.Add("RE", New Double() {-0.19206, 0.43407})
WEIGHTS.Add("MH", New Double() {-0.22069, 0.48581})

'oblique weights
WEIGHTS_OBLIQUE.Add("PF", New Double() {0.3445, -0.10655})
' Read by fixed index, 0 for PCS_OBL and 1 for MCS_OBL.
WEIGHTS_OBLIQUE.Add("RP", New Double() {0.30379, -0.02356})
WEIGHTS_OBLIQUE.Add("BP", New Double() {0.27858, -0.00766})
WEIGHTS_OBLIQUE.Add("GH", New Double() {0.23562, 0.05247})
WEIGHTS_OBLIQUE.Add("VT", New Double() {0.09233, 0.23434})
WEIGHTS_OBLIQUE.Add("SF", New Double() {0.06661, 0.25667})
WEIGHTS_OBLIQUE.Add("RE", New Double() {-0.06539, 0.36583})
WEIGHTS_OBLIQUE.Add("MH", New Double() {-0.0787, 0.40787})

'utility index
UTILITY.Add("SFPhys", New Double() {0, -0.056, -0.056, -0.072, -0.08, -0.134})
' Per dimension, element L - 1 is the amount added for level L; every first element is 0, so level
' 1 everywhere gives exactly 1 before the severe-level deduction.
UTILITY.Add("SFRole", New Double() {0, -0.073, -0.073, -0.073})
UTILITY.Add("SFSocial", New Double() {0, -0.08, -0.082, -0.091, -0.107})
UTILITY.Add("SFPain", New Double() {0, -0.052, -0.052, -0.076, -0.107, -0.179})
UTILITY.Add("SFMental", New Double() {0, -0.062, -0.062, -0.121, -0.136})
UTILITY.Add("SFVital", New Double() {0, 0, -0.017, -0.017, -0.043})

' Same layout as UTILITY, read only by utility_index_r2, which deducts 0.061 instead of 0.032 when
' any dimension reaches a severe level.
UTILITY_R2.Add("SFPhys", New Double() {0, -0.035, -0.035, -0.044, -0.056, -0.117})
UTILITY_R2.Add("SFRole", New Double() {0, -0.053, -0.053, -0.053})
UTILITY_R2.Add("SFSocial", New Double() {0, -0.057, -0.059, -0.072, -0.087})
UTILITY_R2.Add("SFPain", New Double() {0, -0.042, -0.042, -0.065, -0.102, -0.171})
UTILITY_R2.Add("SFMental", New Double() {0, -0.042, -0.042, -0.1, -0.118})
UTILITY_R2.Add("SFVital", New Double() {0, -0.071, -0.071, -0.071, -0.092})

'PFT Holds
PFTHOLDS.Add("PF01", New Double() {-1.565, 1.539})
' Two numbers per PF item, flattened in item order into the thresholds argument of
' QMEstimator.pf_wml when estim_rule is 1.
PFTHOLDS.Add("PF02", New Double() {-4.159, -1.543})
PFTHOLDS.Add("PF03", New Double() {-4.857, -2.288})
PFTHOLDS.Add("PF04", New Double() {-3.295, -0.63})
PFTHOLDS.Add("PF05", New Double() {-4.928, -2.545})
PFTHOLDS.Add("PF06", New Double() {-4.087, -0.799})
PFTHOLDS.Add("PF07", New Double() {-2.737, -0.973})
PFTHOLDS.Add("PF08", New Double() {-3.602, -2.192})
PFTHOLDS.Add("PF09", New Double() {-5.064, -3.39})
PFTHOLDS.Add("PF10", New Double() {-6.286, -4.77})
' mNorms and mRecall start at 0, yet SetSF36Norms has not run, so the table holds its norms 1,
' recall 0 set until either property is assigned.
mAltComponentRule = 0
End Sub
#End Region 'constructor

#Region "properties"
    Public Property alt_component_rule() As Integer
        Get
            Return mAltComponentRule
        End Get
        Set(ByVal Value As Integer)
            mAltComponentRule = Value
        End Set
    End Property

	''' <summary>
	''' Each assignment reruns SetSF36Norms with the stored pair, so the table follows the latest
	''' pair whatever order the two properties are set in.
	''' </summary>
	Public Property recall_period() As Integer
		Get
			Return mRecall
		End Get
		Set(ByVal Value As Integer)
			mRecall = Value
			SetSF36Norms()
		End Set
	End Property

	Public Property norms() As Integer
		Get
			Return mNorms
		End Get
		Set(ByVal Value As Integer)
			mNorms = Value
			SetSF36Norms()
		End Set
	End Property

	Public Property estim_rule() As Integer
		Get
			Return mMdeRule
		End Get
		Set(ByVal Value As Integer)
			mMdeRule = Value
		End Set
	End Property

	Public Property results() As Dictionary(Of String, Double)
		Get
			Return mResults
		End Get
		Set(ByVal Value As Dictionary(Of String, Double))
			mResults = Value
		End Set
	End Property

	Public Property responses() As Dictionary(Of String, Double)
		Get
			Return mResponses
		End Get
		Set(ByVal Value As Dictionary(Of String, Double))
			mResponses = Value
		End Set
	End Property
#End Region 'properties

#Region "subs"
    ''' <summary>
    ''' Norms 0 picks one set regardless of recall; norms 1 picks by recall 0 or 1; any other pair
    ''' leaves SF36NORMS as it was. Only the array values change, so the keys stay the eight scale
    ''' names.
    ''' </summary>
    Private Sub SetSF36Norms()
        If mNorms = 1 Then
            If mRecall = 1 Then
                SF36NORMS("PF") = New Double() {82.34934, 24.55363}
                SF36NORMS("RP") = New Double() {78.3795, 35.25259}
                SF36NORMS("BP") = New Double() {73.37809, 24.09701}
                SF36NORMS("GH") = New Double() {70.69938, 21.60431}
                SF36NORMS("VT") = New Double() {57.64847, 21.81907}
                SF36NORMS("SF") = New Double() {85.6186, 22.83605}
                SF36NORMS("RE") = New Double() {82.44273, 32.52898}
                SF36NORMS("MH") = New Double() {76.23511, 17.25352}
            ElseIf mRecall = 0 Then
                SF36NORMS("PF") = New Double() {82.96845, 23.83795}
                SF36NORMS("RP") = New Double() {77.93107, 35.34865}
                SF36NORMS("BP") = New Double() {70.22865, 23.3531}
                SF36NORMS("GH") = New Double() {70.1006, 21.359}
                SF36NORMS("VT") = New Double() {56.99917, 21.12677}
                SF36NORMS("SF") = New Double() {83.56494, 23.02758}
                SF36NORMS("RE") = New Double() {83.10276, 31.64149}
                SF36NORMS("MH") = New Double() {75.21913, 17.60698}
            End If
        ElseIf mNorms = 0 Then
            SF36NORMS("PF") = New Double() {84.52404, 22.8949}
            SF36NORMS("RP") = New Double() {81.19907, 33.79729}
            SF36NORMS("BP") = New Double() {75.49196, 23.55879}
            SF36NORMS("GH") = New Double() {72.21316, 20.16964}
            SF36NORMS("VT") = New Double() {61.05453, 20.86942}
            SF36NORMS("SF") = New Double() {83.59753, 22.37642}
            SF36NORMS("RE") = New Double() {81.29467, 33.02717}
            SF36NORMS("MH") = New Double() {74.84212, 18.01189}
        End If
    End Sub

	''' <summary>
	''' Empties responses and seeds all 23 result keys with -1, the value score leaves for anything
	''' it cannot compute, such as PCS when fewer than seven scales score or PCS_OBL when
	''' alt_component_rule is not 1. Without it, values from an earlier call survive.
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
		mResults.Add("RCI", -1)
		mResults.Add("SF6D", -1)
		mResults.Add("SF6D_R2", -1)
		mResults.Add("PCS_OBL", -1)
		mResults.Add("MCS_OBL", -1)
	End Sub

	''' <summary>
	''' Returns a count: one per scale scored, plus 2 when all eight score, or plus 1 per component
	''' estimated when exactly seven score under estim_rule 1; seven scales with both components
	''' estimated return 9.
	''' </summary>
	Public Function score() As Object
		Const EMPTY_PF As Object = "PF"
		Dim i As Integer
		Dim lCompleteScale As Boolean
		Dim lValidScale As Boolean
		Dim mBadScore As String
		Dim lPCS, lMCS, lPCS_OBL, lMCS_OBL As Double
		Dim idx, n As Integer
		Dim tmpdict As Dictionary(Of String, Double)
		Dim cur_scalename, item_name, resp As Object
		Dim pf_name As Object


		Dim md As Double
		Dim z1, z2, tmpz As Double
		Dim raw_score As Double

		Dim perft As New QMEstimator


		' lCompleteScale turns False when PF fails and blocks estimating PCS; lValidScale turns
		' False when MH fails and blocks estimating MCS. No formula below covers those two cases.
		lCompleteScale = True
		lValidScale = True
		mBadScore = ""

		lPCS = 0
		lMCS = 0
		lPCS_OBL = 0
		lMCS_OBL = 0
		i = 0

		' i counts scales scored; mBadScore keeps the name of the last failed scale, which is the
		' only failed scale when i ends at 7.
		For Each cur_scalename In SCALES.Keys
			tmpdict = New Dictionary(Of String, Double)
			tmpdict.Clear()
	
			' Only answers that pass in_range against the item's answer array go into tmpdict, so
			' tmpdict holds this scale's usable answers alone and its Count is what transform
			' compares with the item minimum.
			For Each item_name In SCALES(cur_scalename)
				resp = mResponses(item_name)
			'make sure they exist first...
				If (Not mResponses.ContainsKey(item_name) Or Not mCommon.in_range(ITEMS(item_name), resp)) Then
					'must have a response in range
					If resp Then
						Continue For
					End If
				Else
					tmpdict.Add(item_name, resp)
				End If
			Next

			'if pcs indicated via rule 1... count is 1 less than all PF values
			If (mMdeRule = 1 And cur_scalename = EMPTY_PF) Then
				n = tmpdict.Count
				If (n = 0) Then
					mBadScore = "PF"
					mResults("PF") = -1 'EMPTY
					lCompleteScale = False
					Continue For
				End If
				idx = 0
				' Per answered PF item, items2 holds the 0-based answer, key holds 3 to match the
				' three answers each PF item has in ITEMS, and pweights holds 1.
				Dim items2(n - 1), key(n - 1) As Integer
				Dim pweights(n - 1) As Double
				' holds2 interleaves the two PFTHOLDS values per item: item k fills positions 2k
				' and 2k+1, so three answered items give six entries.
				Dim holds2(2 * n - 1) As Double
				For Each pf_name In tmpdict.Keys
					items2(idx) = tmpdict(pf_name) - 1
					key(idx) = 3
					pweights(idx) = 1
					holds2(2 * idx) = PFTHOLDS(pf_name)(0)
					holds2(2 * idx + 1) = PFTHOLDS(pf_name)(1)
					idx = idx + 1
				Next pf_name

				'make sure there are answers to analyze.
				If (n = 0) Then
					lCompleteScale = False
					mBadScore = cur_scalename
					mResults(cur_scalename) = -1 'EMPTY
					Continue For
				End If

				raw_score = perft.pf_wml(items2, key, pweights, holds2, n)


				' The estimator result is passed through mCommon.wml2pf to get the PF value stored
				' in results and normed below.
				tmpz = mCommon.wml2pf(raw_score)

				md = (tmpz - SF36NORMS(cur_scalename)(0)) / (SF36NORMS(cur_scalename)(1))

				results("PF_NBS") = md * 10 + 50

				results("PF") = tmpz
				' The PF z-value feeds all four component sums exactly as transform-scored scales
				' do, so the components mix both paths.
				lPCS += md * WEIGHTS.item(cur_scalename)(Common.QM_WEIGHT_ELEMENTS.PCS)
				lMCS += md * WEIGHTS.item(cur_scalename)(Common.QM_WEIGHT_ELEMENTS.MCS)
				lPCS_OBL += md * WEIGHTS_OBLIQUE(cur_scalename)(0)
				lMCS_OBL += md * WEIGHTS_OBLIQUE(cur_scalename)(1)
				i += 1
			Else
				' transform returns -1 when tmpdict holds fewer answers than estim_rule requires;
				' that value is the failure signal checked next.
				tmpz = transform(tmpdict, cur_scalename)

				If (tmpz = -1) Then
					mBadScore = cur_scalename
					mResults(cur_scalename) = -1 'EMPTY
					If (cur_scalename = EMPTY_PF) Then
						lCompleteScale = False
					ElseIf (cur_scalename = "MH") Then
						lValidScale = False
					End If
					Continue For
				End If

				' With the default table a GH score of 91.4596 gives md = (91.4596 - 70.1006) /
				' 21.359 = 1, so GH_NBS is 60.
				md = (tmpz - SF36NORMS(cur_scalename)(0)) / SF36NORMS(cur_scalename)(1)


				' The 0 to 100 score is kept beside the norm-based value because the estimation
				' formulas below read the 0 to 100 values.
				mResults(cur_scalename) = tmpz
				mResults(cur_scalename + "_NBS") = md * 10 + 50
				lPCS += md * WEIGHTS.item(cur_scalename)(Common.QM_WEIGHT_ELEMENTS.PCS)
				lMCS += md * WEIGHTS.item(cur_scalename)(Common.QM_WEIGHT_ELEMENTS.MCS)
				lPCS_OBL += md * WEIGHTS_OBLIQUE(cur_scalename)(0)
				lMCS_OBL += md * WEIGHTS_OBLIQUE(cur_scalename)(1)

				i += 1
			End If
		Next

		'ready to score all components...
		If (i = 8) Then
			i += 2
			mResults("PCS") = lPCS * 10 + 50
			mResults("MCS") = lMCS * 10 + 50
			' The oblique sums are accumulated every time but written only under rule 1; otherwise
			' those keys keep what clear set.
			If (mAltComponentRule = 1) Then
				mResults("PCS_OBL") = lPCS_OBL * 10 + 50
				mResults("MCS_OBL") = lMCS_OBL * 10 + 50
			End If

			'do estimated component scores (need to estimate two
		ElseIf ((i = 7) And (mMdeRule = 1)) Then
			If (lCompleteScale = True) Then
				Select Case mBadScore
					Case "RP"
						z1 = 21.24071 + mResults("PF") * 0.2238869 + _
						mResults("BP") * 0.1741955 + _
						mResults("GH") * 0.1215874 + _
						mResults("VT") * 0.0315655 + _
						mResults("SF") * 0.0362153 + _
						mResults("RE") * -0.0485392 + _
						mResults("MH") * -0.1510907
					Case "BP"
						z1 = 25.2435 + mResults("PF") * 0.1960337 + _
						mResults("RP") * 0.1274813 + _
						mResults("GH") * 0.1420916 + _
						mResults("VT") * 0.0338593 + _
						mResults("SF") * 0.0179807 + _
						mResults("RE") * -0.0624756 + _
						mResults("MH") * -0.1282145
					Case "GH"
						z1 = 24.22246 + mResults("PF") * 0.2052201 + _
						mResults("RP") * 0.1018052 + _
						mResults("BP") * 0.1536889 + _
						mResults("VT") * 0.0459264 + _
						mResults("SF") * 0.0018739 + _
						mResults("RE") * -0.0612133 + _
						mResults("MH") * -0.101886
					Case "VT"
						z1 = 23.54025 + mResults("PF") * 0.177931 + _
						mResults("RP") * 0.1003347 + _
						mResults("BP") * 0.1374818 + _
						mResults("GH") * 0.1202643 + _
						mResults("SF") * -0.0019236 + _
						mResults("RE") * -0.0609998 + _
						mResults("MH") * -0.1193562
					Case "SF"
						z1 = 23.70041 + mResults("PF") * 0.1775676 + _
						mResults("RP") * 0.0988142 + _
						mResults("BP") * 0.1355813 + _
						mResults("GH") * 0.116696 + _
						mResults("VT") * 0.0132844 + _
						mResults("RE") * -0.0611848 + _
						mResults("MH") * -0.1264084
					Case "RE"
						z1 = 23.85786 + mResults("PF") * 0.1759833 + _
						mResults("RP") * 0.0899585 + _
						mResults("BP") * 0.1378381 + _
						mResults("GH") * 0.1176012 + _
						mResults("VT") * 0.0178572 + _
						mResults("SF") * -0.0309172 + _
						mResults("MH") * -0.1572451
					Case "MH"
						z1 = 19.72265 + mResults("PF") * 0.1909316 + _
						mResults("RP") * 0.1091331 + _
						mResults("BP") * 0.137456 + _
						mResults("GH") * 0.0995656 + _
						mResults("VT") * -0.0278507 + _
						mResults("SF") * -0.0330992 + _
						mResults("RE") * -0.0763918

				End Select
				i += 1
				' With VT missing, PCS = 23.54025 + 0.177931*PF + 0.1003347*RP + ... over the
				' other six scores; the failed scale's own -1 never enters its formula.
				mResults("PCS") = z1
			End If

			If (lValidScale = True) Then
				Select Case mBadScore
					Case "PF"
						z2 = 12.61717 + mResults("RP") * -0.0600824 + _
						mResults("BP") * -0.0551836 + _
						mResults("GH") * -0.0363746 + _
						mResults("VT") * 0.1108449 + _
						mResults("SF") * 0.1042703 + _
						mResults("RE") * 0.1358415 + _
						mResults("MH") * 0.2947423

					Case "RP"
						z2 = 16.78153 + mResults("PF") * -0.1126334 + _
						mResults("BP") * -0.0550874 + _
						mResults("GH") * -0.0090249 + _
						mResults("VT") * 0.1050934 + _
						mResults("SF") * 0.1028504 + _
						mResults("RE") * 0.132915 + _
						mResults("MH") * 0.2849583

					Case "BP"
						z2 = 15.44384 + mResults("PF") * -0.102045 + _
						mResults("RP") * -0.043499 + _
						mResults("GH") * -0.0150962 + _
						mResults("VT") * 0.1051912 + _
						mResults("SF") * 0.1102 + _
						mResults("RE") * 0.1377283 + _
						mResults("MH") * 0.2767991

					Case "GH"
						z2 = 15.87672 + mResults("PF") * -0.0982021 + _
						mResults("RP") * -0.0350328 + _
						mResults("BP") * -0.0427843 + _
						mResults("VT") * 0.1093602 + _
						mResults("SF") * 0.1163884 + _
						mResults("RE") * 0.1372162 + _
						mResults("MH") * 0.2744423

					Case "VT"
						z2 = 14.35819 + mResults("PF") * -0.0960307 + _
						mResults("RP") * -0.0268262 + _
						mResults("BP") * -0.0293302 + _
						mResults("GH") * 0.0207269 + _
						mResults("SF") * 0.1277259 + _
						mResults("RE") * 0.1347213 + _
						mResults("MH") * 0.3248862

					Case "SF"
						z2 = 16.95263 + mResults("PF") * -0.0854724 + _
						mResults("RP") * -0.0157411 + _
						mResults("BP") * -0.0276749 + _
						mResults("GH") * -0.0025252 + _
						mResults("VT") * 0.1232922 + _
						mResults("RE") * 0.1545322 + _
						mResults("MH") * 0.3139706

					Case "RE"
						z2 = 15.61804 + mResults("PF") * -0.092203 + _
						mResults("RP") * -0.013652 + _
						mResults("BP") * -0.0458833 + _
						mResults("GH") * -0.0090952 + _
						mResults("VT") * 0.1018128 + _
						mResults("SF") * 0.1791969 + _
						mResults("MH") * 0.3480217

				End Select
				i += 1
				' i ends at 9 when both components are estimated and at 8 when a failed PF or MH
				' allows only one.
				mResults("MCS") = z2
			End If
		End If
		' These three read item answers directly and are written whatever i is.
		mResults("RCI") = calc_rci(mResponses)
		mResults("SF6D") = utility_index(mResponses)
		mResults("SF6D_R2") = utility_index_r2(mResponses)
		score = i

	End Function

	''' <summary>
	''' Returns -1 when none of the fifteen item pairs below has both answers in range; otherwise
	''' counts pairs whose answers contradict each other, from 0 up to 15. The parameter hides the
	''' field of the same name, and score passes the field itself.
	''' </summary>
	Private Function calc_rci(ByRef mResponses As Dictionary(Of String, Double)) As Integer


		Dim pf_sum As Integer
		'must have at least one response indicating phys hampers work

		pf_sum = 0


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
			(mCommon.in_range(ITEMS("SF01"), mResponses("SF01")) And mCommon.in_range(ITEMS("SF02"), mResponses("SF02"))) Then

			' PF09 answer 1 combined with answer 2 or 3 on PF01, PF02, PF04 or PF07 adds 1 for
			' each; PF10 repeats this, so PF09 = 1, PF01 = 3 and PF02 = 2 with no other match give
			' 2.
			If mResponses("PF09") = 1 Then
				If mResponses("PF01") = 2 Or mResponses("PF01") = 3 Then
					pf_sum = pf_sum + 1
				End If
				If mResponses("PF02") = 2 Or mResponses("PF02") = 3 Then
					pf_sum = pf_sum + 1
				End If
				If mResponses("PF04") = 2 Or mResponses("PF04") = 3 Then
					pf_sum = pf_sum + 1
				End If
				If mResponses("PF07") = 2 Or mResponses("PF07") = 3 Then
					pf_sum = pf_sum + 1
				End If
			End If
			If mResponses("PF10") = 1 Then
				If mResponses("PF01") = 2 Or mResponses("PF01") = 3 Then
					pf_sum = pf_sum + 1
				End If
				If mResponses("PF02") = 2 Or mResponses("PF02") = 3 Then
					pf_sum = pf_sum + 1
				End If
				If mResponses("PF04") = 2 Or mResponses("PF04") = 3 Then
					pf_sum = pf_sum + 1
				End If
				If mResponses("PF07") = 2 Or mResponses("PF07") = 3 Then
					pf_sum = pf_sum + 1
				End If
			End If

			' The MH and VT pairs add 1 when both answers are 1 or both are 6; SF01 and SF02 do
			' the same at both 1 or both 5.
			If (mResponses("MH05") = 1 And mResponses("MH04") = 1) Or (mResponses("MH05") = 6 And mResponses("MH04") = 6) Then
				pf_sum = pf_sum + 1
			End If

			If (mResponses("MH03") = 1 And mResponses("MH01") = 1) Or (mResponses("MH03") = 6 And mResponses("MH01") = 6) Then
				pf_sum = pf_sum + 1
			End If

			If (mResponses("VT01") = 1 And mResponses("VT04") = 1) Or (mResponses("VT01") = 6 And mResponses("VT04") = 6) Then
				pf_sum = pf_sum + 1
			End If

			If (mResponses("VT02") = 1 And mResponses("VT03") = 1) Or (mResponses("VT02") = 6 And mResponses("VT03") = 6) Then
				pf_sum = pf_sum + 1
			End If

			' GH01 with GH05 and BP01 with BP02 count at opposite raw ends instead, e.g. GH01 = 1
			' with GH05 = 5.
			If (mResponses("GH01") = 1 And mResponses("GH05") = 5) Or (mResponses("GH01") = 5 And mResponses("GH05") = 1) Then
				pf_sum = pf_sum + 1
			End If

			If (mResponses("SF01") = 1 And mResponses("SF02") = 1) Or (mResponses("SF01") = 5 And mResponses("SF02") = 5) Then
				pf_sum = pf_sum + 1
			End If

			If (mResponses("BP01") = 1 And mResponses("BP02") = 5) Or (mResponses("BP01") = 6 And mResponses("BP02") = 1) Then
				pf_sum = pf_sum + 1
			End If


			calc_rci = pf_sum
		Else
			calc_rci = -1
		End If
	End Function

	''' <summary>
	''' Builds six levels from eleven items, where any out-of-range item becomes -1 and any -1 level
	''' makes the result -1. The result is 1 plus one UTILITY_R2 entry per level, minus 0.061 if any
	''' level is severe. Answers of 3 on VT02, MH01 or MH04 are split at random, so repeated calls
	''' on the same answers can differ.
	''' </summary>
	Private Function utility_index_r2(ByRef mResponses As Dictionary(Of String, Double)) As Double
		Dim pf_level, role_level, social_level, pain_level, vital_level, mental_level, rOut As Integer
        Dim Utility_offset As Double

        Dim x1, x2, x3, x4, x5, x6, x7, x8, x9, x10, x11 As Integer

        ' Assigning the Double answer to an Integer converts it; -1 marks an answer that failed
        ' in_range.
        If mCommon.in_range(ITEMS("PF01"), mResponses("PF01")) Then x1 = mResponses("PF01") Else x1 = -1
        If mCommon.in_range(ITEMS("PF02"), mResponses("PF02")) Then x2 = mResponses("PF02") Else x2 = -1
        If mCommon.in_range(ITEMS("PF10"), mResponses("PF10")) Then x3 = mResponses("PF10") Else x3 = -1
        If mCommon.in_range(ITEMS("RP03"), mResponses("RP03")) Then x4 = mResponses("RP03") Else x4 = -1
        If mCommon.in_range(ITEMS("BP01"), mResponses("BP01")) Then x5 = mResponses("BP01") Else x5 = -1
        If mCommon.in_range(ITEMS("BP02"), mResponses("BP02")) Then x6 = mResponses("BP02") Else x6 = -1
        If mCommon.in_range(ITEMS("VT02"), mResponses("VT02")) Then x7 = mResponses("VT02") Else x7 = -1
        If mCommon.in_range(ITEMS("SF02"), mResponses("SF02")) Then x8 = mResponses("SF02") Else x8 = -1
        If mCommon.in_range(ITEMS("RE02"), mResponses("RE02")) Then x9 = mResponses("RE02") Else x9 = -1
        If mCommon.in_range(ITEMS("MH01"), mResponses("MH01")) Then x10 = mResponses("MH01") Else x10 = -1
        If mCommon.in_range(ITEMS("MH04"), mResponses("MH04")) Then x11 = mResponses("MH04") Else x11 = -1

		' Randomize seeds Rnd from the system timer, and each of the three items below draws its
		' own number.
		Randomize()

		Dim ranval1 As Double = Rnd()

		'recode VT2 to five levels
		If x7 = 3 And ranval1 < 0.5 Then
			x7 = 2
		ElseIf x7 = 3 And ranval1 >= 0.5 Then
			x7 = 3
		Else
			Select Case x7
				Case 4
					x7 = 3
				Case 5
					x7 = 4
				Case 6
					x7 = 5
			End Select
		End If

		Dim ranval2 As Double = Rnd()

		'recode MH1 to five levels
		If x10 = 3 And ranval2 < 0.5 Then
			x10 = 2
		ElseIf x10 = 3 And ranval2 >= 0.5 Then
			x10 = 3
		Else
			Select Case x10
				Case 4
					x10 = 3
				Case 5
					x10 = 4
				Case 6
					x10 = 5
			End Select
		End If

		Dim ranval3 As Double = Rnd()

		'recode MH4 to five levels
		If x11 = 3 And ranval3 < 0.5 Then
			x11 = 2
		ElseIf x11 = 3 And ranval3 >= 0.5 Then
			x11 = 3
		Else
			Select Case x11
				Case 4
					x11 = 3
				Case 5
					x11 = 4
				Case 6
					x11 = 5
			End Select
		End If

		'handle level 3 responses for PF01, PF02 and PF10
		Select Case x3
			' PF10 decides first: 1 gives level 6, 2 gives 5. Only PF10 = 3 looks at PF02 (1 gives
			' 4, 2 gives 3), and only PF02 = 3 looks at PF01 (1 or 2 give 2, 3 gives 1). A missing
			' item matters only when reached, so PF10 = 1 scores with PF01 missing.
			Case -1
				pf_level = -1
			Case 1
				pf_level = 6
			Case 2
				pf_level = 5
			Case 3
				Select Case x2
					Case -1
						pf_level = -1
					Case 1
						pf_level = 4
					Case 2
						pf_level = 3
					Case 3
						If (x1 = -1) Then
							pf_level = -1
						ElseIf (x1 = 1 Or x1 = 2) Then
							pf_level = 2
						ElseIf (x1 = 3) Then
							pf_level = 1
						End If
				End Select
		End Select
		' end PF1 to PF10

		' handle RP3 and RE2
		If x4 = -1 Or x9 = -1 Then
			role_level = -1
		ElseIf (x4 = 2 And x9 = 2) Then
			role_level = 1
		ElseIf (x4 = 1 And x9 = 2) Then
			role_level = 2
		ElseIf (x4 = 2 And x9 = 1) Then
			role_level = 3
		ElseIf (x4 = 1 And x4 = 1) Then
			role_level = 4
		End If

		'handle BP1 to BP2
		Select Case x6
			' BP02 answers 2 to 5 set levels 3 to 6 alone; only BP02 = 1 consults BP01, where 1
			' gives level 1 and 2 to 6 give level 2.
			Case -1
				pain_level = -1
			Case 5
				pain_level = 6
			Case 4
				pain_level = 5
			Case 3
				pain_level = 4
			Case 2
				pain_level = 3
			Case 1
				If (x5 = -1) Then
					pain_level = -1
				ElseIf (x5 >= 2 And x5 <= 6) Then
					pain_level = 2
				ElseIf (x5 = 1) Then
					pain_level = 1
				Else
					pain_level = -1
				End If

			Case Else
				pain_level = -1

		End Select
		' end BP1 to BP2

		'handle VT2
		vital_level = x7

		' handle SF2
		Select Case x8
			' SF02 reverses into the level: answer 5 is level 1 and answer 1 is level 5.
			Case -1
				social_level = -1
			Case 5
				social_level = 1
			Case 4
				social_level = 2
			Case 3
				social_level = 3
			Case 2
				social_level = 4
			Case 1
				social_level = 5
			Case Else
				social_level = -1

		End Select
		' end SF2

		'handle MH 1 and 4
		If x10 = 1 Or x11 = 1 Then
			' A folded 1 on either item wins before the missing check, so MH01 = 1 gives level 5
			' even with MH04 out of range; otherwise the smaller folded answer sets the level, and
			' only both at 5 gives level 1.
			mental_level = 5
		ElseIf x10 = -1 Or x11 = -1 Then
			mental_level = -1
		ElseIf x10 = 2 Or x11 = 2 Then
			mental_level = 4
		ElseIf x10 = 3 Or x11 = 3 Then
			mental_level = 3
		ElseIf x10 = 4 Or x11 = 4 Then
			mental_level = 2
		ElseIf x10 = 5 And x11 = 5 Then
			mental_level = 1
		Else
			mental_level = -1
		End If


		' Added 09-04
		If (pf_level >= 4 Or role_level >= 3 Or pain_level >= 5 Or vital_level >= 4 Or social_level >= 4 Or mental_level >= 4) Then
			' Severe means PF level 4 or more, role 3 or more, pain 5 or more, or vitality, social
			' or mental 4 or more; a -1 level never meets these.
			rOut = 1
		Else
			rOut = 0
		End If


		If pf_level = -1 Or role_level = -1 Or pain_level = -1 Or vital_level = -1 Or social_level = -1 Or mental_level = -1 Then
			utility_index_r2 = -1
		Else

          	If rOut = 0 Then
				Utility_offset = 0
			ElseIf rOut = 1 Then
				Utility_offset = -0.061
			End If

            ' PF level 6 with every other level 1 gives 1 - 0.117 - 0.061 = 0.822, PF alone being
            ' severe.
            utility_index_r2 = 1 + _
			UTILITY_R2("SFPhys")(pf_level - 1) + _
			UTILITY_R2("SFRole")(role_level - 1) + _
			UTILITY_R2("SFPain")(pain_level - 1) + _
			UTILITY_R2("SFVital")(vital_level - 1) + _
			UTILITY_R2("SFSocial")(social_level - 1) + _
			UTILITY_R2("SFMental")(mental_level - 1) + _
            Utility_offset
		End If

	End Function

	''' <summary>
	''' Needs all eleven items in range, else -1. Levels come from chains of If statements where a
	''' later match overwrites an earlier one, and s_score flags a severe level, taking 0.032 off
	''' the sum.
	''' </summary>
	Private Function utility_index(ByRef mResponses As Dictionary(Of String, Double)) As Double
		Dim pf_level, role_level, social_level, pain_level, vital_level, mental_level, substitute_mh, mh04_level, vt02_level As Integer
		Dim s_score As Integer

		If mCommon.in_range(ITEMS("PF01"), mResponses("PF01")) And _
			mCommon.in_range(ITEMS("PF02"), mResponses("PF02")) And _
			mCommon.in_range(ITEMS("PF10"), mResponses("PF10")) And _
			mCommon.in_range(ITEMS("RP03"), mResponses("RP03")) And _
			mCommon.in_range(ITEMS("BP01"), mResponses("BP01")) And _
			mCommon.in_range(ITEMS("BP02"), mResponses("BP02")) And _
			mCommon.in_range(ITEMS("VT02"), mResponses("VT02")) And _
			mCommon.in_range(ITEMS("SF02"), mResponses("SF02")) And _
			mCommon.in_range(ITEMS("RE02"), mResponses("RE02")) And _
			mCommon.in_range(ITEMS("MH01"), mResponses("MH01")) And _
			mCommon.in_range(ITEMS("MH04"), mResponses("MH04")) Then

			pf_level = 0
			role_level = 0
			social_level = 0
			pain_level = 0
			mental_level = 0
			vital_level = 0
			s_score = 0

			Randomize()

			' One shared draw, so answers of 3 on MH01, MH04 and VT02 all fold to 2 or all stay at
			' 3 within one call.
			Dim ranval As Double = Rnd()

			Select Case mResponses("MH01")
				Case 1
					substitute_mh = 1
				Case 2
					substitute_mh = 2
				Case 3
					If ranval < 0.5 Then
						substitute_mh = 2
					Else
						substitute_mh = 3
					End If
				Case 4
					substitute_mh = 3
				Case 5
					substitute_mh = 4
				Case 6
					substitute_mh = 5
				Case Else
					substitute_mh = 0
			End Select


			Select Case mResponses("MH04")
				Case 1
					mh04_level = 1
				Case 2
					mh04_level = 2
				Case 3
					If ranval < 0.5 Then
						mh04_level = 2
					Else
						mh04_level = 3
					End If
				Case 4
					mh04_level = 3
				Case 5
					mh04_level = 4
				Case 6
					mh04_level = 5
				Case Else
					mh04_level = 0
			End Select


			Select Case mResponses("VT02")
				Case 1
					vt02_level = 1
				Case 2
					vt02_level = 2
				Case 3
					If ranval < 0.5 Then
						vt02_level = 2
					Else
						vt02_level = 3
					End If
				Case 4
					vt02_level = 3
				Case 5
					vt02_level = 4
				Case 6
					vt02_level = 5
				Case Else
					vt02_level = 0
			End Select

			' Checks run in rising order and the last match wins: PF01 sets 1 or 2, PF02 = 2
			' raises to 3, PF02 = 1 to 4, PF10 = 2 to 5, PF10 = 1 to 6. PF01 = 3, PF02 = 3, PF10 =
			' 2 ends at 5.
			If mResponses("PF01") = 3 Then
				pf_level = 1
			ElseIf mResponses("PF01") = 2 Then
				pf_level = 2
			ElseIf mResponses("PF01") = 1 Then
				pf_level = 2
			End If

			If mResponses("PF02") = 2 Then
				pf_level = 3
			End If

			If mResponses("PF02") = 1 Then
				pf_level = 4
				s_score = 1
			End If

			If mResponses("PF10") = 2 Then
				pf_level = 5
				s_score = 1
			End If

			If mResponses("PF10") = 1 Then
				pf_level = 6
				s_score = 1
			End If

			' (2,2) gives 1, RP03 = 1 gives 2, RE02 = 1 gives 3; the both-1 check comes last so it
			' overrides 3 with 4.
			If mResponses("RP03") = 2 And mResponses("RE02") = 2 Then
				role_level = 1
			End If

			If mResponses("RP03") = 1 Then
				role_level = 2
			End If

			If mResponses("RE02") = 1 Then
				role_level = 3
				s_score = 1
			End If


			If mResponses("RP03") = 1 And mResponses("RE02") = 1 Then
				role_level = 4
				s_score = 1
			End If

			If mResponses("SF02") = 5 Then
				social_level = 1
			ElseIf mResponses("SF02") = 4 Then
				social_level = 2
			ElseIf mResponses("SF02") = 3 Then
				social_level = 3
			ElseIf mResponses("SF02") = 2 Then
				social_level = 4
				s_score = 1
			ElseIf mResponses("SF02") = 1 Then
				social_level = 5
				s_score = 1
			End If

			' BP01 sets 1 or 2 first, then BP02 answers 2 to 5 overwrite it with 3 to 6; BP02 = 1
			' leaves the BP01 level.
			If mResponses("BP01") = 1 Then
				pain_level = 1
			End If

			If mResponses("BP01") = 2 Or mResponses("BP01") = 3 Or _
			 mResponses("BP01") = 4 Or mResponses("BP01") = 5 Or _
			 mResponses("BP01") = 6 Then
				pain_level = 2
			End If

			Select Case mResponses("BP02")
				Case 1

				Case 2
					pain_level = 3
				Case 3
					pain_level = 4
				Case 4
					pain_level = 5
					s_score = 1
				Case 5
					pain_level = 6
					s_score = 1
				Case Else
					pain_level = 0

			End Select

			' Checks run from folded 5 down to folded 1, so the lower folded answer decides: MH01
			' folding to 4 and MH04 to 2 gives level 4 and sets s_score.
			If substitute_mh = 5 Then
				mental_level = 1
			End If

			If mh04_level = 5 Then
				mental_level = 1
			End If

			If substitute_mh = 4 Or mh04_level = 4 Then
				mental_level = 2
			End If

			If substitute_mh = 3 Or mh04_level = 3 Then
				mental_level = 3
			End If

			If substitute_mh = 2 Or mh04_level = 2 Then
				mental_level = 4
				s_score = 1
			End If

			If substitute_mh = 1 Or mh04_level = 1 Then
				mental_level = 5
				s_score = 1
			End If

			If vt02_level = 1 Then
				vital_level = 1
			ElseIf vt02_level = 2 Then
				vital_level = 2
			ElseIf vt02_level = 3 Then
				vital_level = 3
			ElseIf vt02_level = 4 Then
				vital_level = 4
				s_score = 1
			ElseIf vt02_level = 5 Then
				vital_level = 5
				s_score = 1
			End If

			If pf_level = 0 Or role_level = 0 Or social_level = 0 Or pain_level = 0 Or mental_level = 0 Or vital_level = 0 Then
				utility_index = -1
			Else
				' PF level 6 with every other level 1 gives 1 - 0.134 - 0.032 = 0.834, s_score set
				' by PF10 = 1.
				utility_index = 1 + _
				UTILITY("SFPhys")(pf_level - 1) + _
				UTILITY("SFRole")(role_level - 1) + _
				UTILITY("SFSocial")(social_level - 1) + _
				UTILITY("SFPain")(pain_level - 1) + _
				UTILITY("SFMental")(mental_level - 1) + _
				UTILITY("SFVital")(vital_level - 1) + _
				0
				If s_score = 1 Then
					utility_index = utility_index - 0.032
				End If
			End If

		Else
			utility_index = -1
		End If

	End Function

	''' <summary>
	''' Scores one scale onto 0 to 100 from the usable answers passed in: it checks their count
	''' against estim_rule, sums the ITEMS values of answered items, fills unanswered items with the
	''' mean of the answered ones, and rescales between the lowest and highest possible sums.
	''' Returns -1 when too few items are answered.
	''' </summary>
	Private Function transform(ByRef mResponses As Dictionary(Of String, Double), ByVal scalename As Object) As Double
		Dim n As Integer
		Dim scale_count As Integer
		Dim scale_min_req As Double
		Dim scale_total_score, scale_mean_score As Double
		Dim scale_hi_value, scale_low_value As Double
		Dim item_low, item_hi As Double

		n = mResponses.Count
		scale_count = UBound(SCALES(scalename)) + 1
		transform = 0
		' Rule 2 needs half the items: GH has 5, so the limit is 2.5 and n must reach 3. Any other
		' rule value leaves the limit at 0.
		Select Case mMdeRule
			Case 0
				scale_min_req = scale_count
			Case 1
				scale_min_req = 1
			Case 2
				scale_min_req = scale_count / 2
		End Select

		If (n < scale_min_req) Then
			transform = -1

		Else

			'This scale may be scored
			scale_total_score = 0
			scale_mean_score = 0

			scale_low_value = 0
			scale_hi_value = 0

			' BP is bounded 2 to 12. With both items answered, 1 on both adds 6 for BP02 instead
			' of its ITEMS value 5, so the sum reaches 12; otherwise BP02 adds its ITEMS value.
			If scalename = "BP" Then
				scale_low_value = 2
				scale_hi_value = 12
				If mResponses.ContainsKey("BP01") Then
					scale_total_score += ITEMS("BP01")(mResponses("BP01") - 1)
				ElseIf mResponses.ContainsKey("BP1") Then
					scale_total_score += ITEMS("BP1")(mResponses("BP1") - 1)
				End If

				If mResponses.ContainsKey("BP02") Then
					If mResponses.ContainsKey("BP01") Then
						If mResponses("BP01") = 1 And mResponses("BP02") = 1 Then
							scale_total_score += 6
						Else
							scale_total_score += ITEMS("BP02")(mResponses("BP02") - 1)
						End If
					Else
						' BP02 alone is stretched from 1 to 5 onto 1 to 6 by *5/4 - 1/4, so 5
						' becomes 6 and 3 becomes 3.5, before the mean fill below doubles it.
						scale_total_score = scale_total_score + ITEMS("BP02")(mResponses("BP02") - 1) * (5 / 4) - (1 / 4)
					End If
				ElseIf mResponses.ContainsKey("BP2") Then
					If mResponses.ContainsKey("BP1") Then
						If mResponses("BP1") = 1 And mResponses("BP2") = 1 Then
							scale_total_score += 6
						Else
							scale_total_score += ITEMS("BP2")(mResponses("BP2") - 1)
						End If
					Else
						scale_total_score = scale_total_score + ITEMS("BP2")(mResponses("BP2") - 1) * (5 / 4) - (1 / 4)
					End If
				End If
			Else

				Dim lScaneName As Object
				' Bounds add up from min_and_max on each item's ITEMS array, across every item of
				' the scale whether answered or not.
				For Each lScaneName In SCALES(scalename)
					mCommon.min_and_max(ITEMS(lScaneName), item_low, item_hi)

					scale_low_value += item_low
					scale_hi_value += item_hi

					If mResponses.ContainsKey(lScaneName) Then
						scale_total_score += ITEMS(lScaneName)(mResponses(lScaneName) - 1)
					End If

				Next lScaneName
			End If

			' Mean fill: RP with three of four answered summing 5 adds 5 / 3, so the total becomes
			' about 6.667; with every item answered the added term is 0.
			scale_mean_score = scale_total_score / n
			scale_total_score += scale_mean_score * (scale_count - n)

			' BP01 = 2 and BP02 = 2 score 5.4 and 4, summing 9.4, giving (9.4 - 2) / (12 - 2) *
			' 100 = 74.
			transform = ((scale_total_score - scale_low_value) / (scale_hi_value - scale_low_value)) * 100

		End If

	End Function

	''' <summary>
	''' Treats responses keyed by scale name as finished 0 to 100 scale scores and writes only their
	''' norm-based values against the current norm set; a missing or out-of-range value gives -1.
	''' </summary>
	Public Sub v1_to_nbs()
		Dim key As Object

		For Each key In SCALES.Keys
			If mResponses.ContainsKey(key) AndAlso mResponses(key) <= 100 AndAlso mResponses(key) >= 0 Then
				results(key + "_NBS") = ((mResponses(key) - SF36NORMS(key)(0)) / SF36NORMS(key)(1)) * 10 + 50
			Else
				results(key + "_NBS") = -1
			End If
		Next key

	End Sub

#End Region 'subs

End Class
