' Scores an eight-item questionnaire by mapping each answered response level to a per-scale score
' and combining those scores, through weighted sums, into two summary scores stored under PCS8 and
' MCS8. The constructor builds the fixed lookup tables, Clear resets responses and seeds every
' result with -1, and score then fills results from the responses dictionary keyed by item code.
' Any value that score does not set keeps its -1 from Clear. When exactly seven items score and
' estim_rule is 1, each summary that is allowed is instead estimated from the seven present scale
' scores, using a formula chosen by which scale is missing.
Imports System.Collections.Generic

Public Class SF8
    ''' <summary>
    ''' Maps each scale key to the item code under which its response is looked up in mResponses.
    ''' </summary>
    Private SCALES As New Dictionary(Of String, String)
    ''' <summary>
    ''' Per item code, the score for each response level, where response 1 reads element 0.
    ''' </summary>
    Private ITEMS As New Dictionary(Of String, Double())
    ''' <summary>
    ''' Per scale, a pair of weights read through Common.QM_WEIGHT_ELEMENTS.PCS and .MCS. It has no
    ''' declared type, so calls such as WEIGHTS.item are resolved at run time.
    ''' </summary>
    Private WEIGHTS = New Dictionary(Of String, Double())
    Private mResponses As New Dictionary(Of String, Double)
    ''' <summary>
    ''' Keyed by scale name plus PCS8 and MCS8, and refilled by Clear.
    ''' </summary>
    Private mResults As New Dictionary(Of String, Double)
    Private mRecall As Integer
    Private mNorms As Integer
    Private mMdeRule As Integer
    Private mCommon As New Common
    ''' <summary>
    ''' Returns the count of scored items plus one for each summary produced: 10 when all eight
    ''' items score, 8 or 9 after a seven-item estimate, and otherwise the raw count from 0 to 7.
    ''' </summary>
    Public Function score()
        Dim do_pcs As Boolean = True
        Dim do_mcs As Boolean = True
        Dim item_critical As String = ""
        ' Intercepts of the full eight-item sums, to which each scored scale adds its weighted
        ' score.
        Dim pcs As Double = -9.36839
        Dim mcs As Double = -10.11675
        Dim items_scored As Integer = 0
        Dim mdeses As New Dictionary(Of String, Double)
        For Each scale In SCALES.Keys
            Dim item As String = SCALES(scale)
            Dim response = Nothing
            If mResponses.ContainsKey(item) Then response = mResponses(item)
            ' A missing response or one that Common.in_range rejects makes the scale critical. If
            ' several fail, only the last one in key order is remembered, which matters only when
            ' exactly seven succeed.
            If mResponses.ContainsKey(item) = False OrElse mCommon.in_range(ITEMS(item), response) = False Then
                item_critical = scale
                ' No substitute physical summary exists without PF, and no substitute mental
                ' summary exists without MH, so those cases switch off the matching estimate
                ' below.
                If scale = "PF_NBS" Then
                    do_pcs = False
                ElseIf scale = "MH_NBS" Then
                    do_mcs = False
                End If
            Else
                ' Response 2 for SF8PF reads element 1, 48.33. It then adds 48.33 × 0.30544 ≈
                ' 14.76 to pcs.
                mResults(scale) = ITEMS(item)(response - 1)
                pcs += mResults(scale) * WEIGHTS.item(scale)(Common.QM_WEIGHT_ELEMENTS.PCS)
                mcs += mResults(scale) * WEIGHTS.item(scale)(Common.QM_WEIGHT_ELEMENTS.MCS)
                items_scored += 1
            End If
        Next
        ' The running pcs and mcs sums are only complete, and only stored, when every scale has
        ' scored.
        If items_scored = 8 Then
            ' Counts the two summary scores, so a full result returns 10.
            items_scored += 2
            mResults("PCS8") = pcs
            mResults("MCS8") = mcs
            mdeses.Add("MDE", 0)
        ElseIf (items_scored = 7 And mMdeRule = 1) Then
            If do_pcs Then
                Dim mpcs As Double ' Substituted PCS
                ' There is no PF branch here, because a missing PF already cleared do_pcs.
                If item_critical = "RP_NBS" Then
                    mpcs = -11.19728 + mResults("PF_NBS") * 0.523692 + mResults("BP_NBS") * 0.404598 + mResults("GH_NBS") * 0.228534 + mResults("VT_NBS") * 0.136343 + mResults("SF_NBS") * 0.10172 + mResults("RE_NBS") * 0.163391 + mResults("MH_NBS") * -0.324558
                ElseIf item_critical = "BP_NBS" Then
                    mpcs = -6.847432 + mResults("PF_NBS") * 0.385902 + mResults("RP_NBS") * 0.590794 + mResults("GH_NBS") * 0.275545 + mResults("VT_NBS") * 0.130918 + mResults("SF_NBS") * 0.01036 + mResults("RE_NBS") * 0.012728 + mResults("MH_NBS") * -0.252256
                ElseIf item_critical = "GH_NBS" Then
                    mpcs = -7.882343 + mResults("PF_NBS") * 0.361146 + mResults("RP_NBS") * 0.509813 + mResults("BP_NBS") * 0.367509 + mResults("VT_NBS") * 0.156192 + mResults("SF_NBS") * 0.032397 + mResults("RE_NBS") * 0.045918 + mResults("MH_NBS") * -0.302458
                ElseIf item_critical = "VT_NBS" Then
                    mpcs = -8.540303 + mResults("PF_NBS") * 0.306428 + mResults("RP_NBS") * 0.505895 + mResults("BP_NBS") * 0.346195 + mResults("GH_NBS") * 0.235968 + mResults("SF_NBS") * 0.032934 + mResults("RE_NBS") * 0.032308 + mResults("MH_NBS") * -0.277234
                ElseIf item_critical = "SF_NBS" Then
                    mpcs = -9.395171 + mResults("PF_NBS") * 0.30701 + mResults("RP_NBS") * 0.496827 + mResults("BP_NBS") * 0.33969 + mResults("GH_NBS") * 0.200853 + mResults("VT_NBS") * 0.10485 + mResults("RE_NBS") * 0.039256 + mResults("MH_NBS") * -0.290404
                ElseIf item_critical = "RE_NBS" Then
                    mpcs = -9.118972 + mResults("PF_NBS") * 0.304211 + mResults("RP_NBS") * 0.503204 + mResults("BP_NBS") * 0.339006 + mResults("GH_NBS") * 0.201608 + mResults("VT_NBS") * 0.102636 + mResults("SF_NBS") * 0.022426 + mResults("MH_NBS") * -0.281868
                ElseIf item_critical = "MH_NBS" Then
                    mpcs = -12.22734 + mResults("PF_NBS") * 0.337488 + mResults("RP_NBS") * 0.536716 + mResults("BP_NBS") * 0.312371 + mResults("GH_NBS") * 0.223776 + mResults("VT_NBS") * 0.05345 + mResults("SF_NBS") * -0.060316 + mResults("RE_NBS") * -0.151263
                End If
                ' Each estimated summary adds one to the returned count, so missing PF or MH gives
                ' 8 and any other missing scale gives 9.
                items_scored += 1
                mResults("PCS8") = mpcs
            End If
            If do_mcs Then
                Dim mmcs As Double ' Substituted MCS
                ' There is no MH branch here, because a missing MH already cleared do_mcs.
                If item_critical = "PF_NBS" Then
                    mmcs = -11.31213 + mResults("RP_NBS") * -0.267776 + mResults("BP_NBS") * -0.048885 + mResults("GH_NBS") * -0.006825 + mResults("VT_NBS") * 0.257084 + mResults("SF_NBS") * 0.19552 + mResults("RE_NBS") * 0.386725 + mResults("MH_NBS") * 0.728659
                ElseIf item_critical = "RP_NBS" Then
                    mmcs = -9.488679 + mResults("PF_NBS") * -0.266804 + mResults("BP_NBS") * -0.047983 + mResults("GH_NBS") * 0.026445 + mResults("VT_NBS") * 0.245652 + mResults("SF_NBS") * 0.182498 + mResults("RE_NBS") * 0.335482 + mResults("MH_NBS") * 0.729487
                ElseIf item_critical = "BP_NBS" Then
                    mmcs = -10.27805 + mResults("PF_NBS") * -0.196105 + mResults("RP_NBS") * -0.177483 + mResults("GH_NBS") * 0.029037 + mResults("VT_NBS") * 0.254865 + mResults("SF_NBS") * 0.212984 + mResults("RE_NBS") * 0.380966 + mResults("MH_NBS") * 0.715692
                ElseIf item_critical = "GH_NBS" Then
                    mmcs = -9.604355 + mResults("PF_NBS") * -0.183766 + mResults("RP_NBS") * -0.168702 + mResults("BP_NBS") * -0.018649 + mResults("VT_NBS") * 0.267166 + mResults("SF_NBS") * 0.215448 + mResults("RE_NBS") * 0.378612 + mResults("MH_NBS") * 0.717311
                ElseIf item_critical = "VT_NBS" Then
                    mmcs = -8.21484 + mResults("PF_NBS") * -0.188544 + mResults("RP_NBS") * -0.137391 + mResults("BP_NBS") * -0.005025 + mResults("GH_NBS") * 0.125875 + mResults("SF_NBS") * 0.260597 + mResults("RE_NBS") * 0.375044 + mResults("MH_NBS") * 0.752506
                ElseIf item_critical = "SF_NBS" Then
                    mmcs = -10.5234 + mResults("PF_NBS") * -0.168684 + mResults("RP_NBS") * -0.1219 + mResults("BP_NBS") * -0.024318 + mResults("GH_NBS") * 0.057186 + mResults("VT_NBS") * 0.284315 + mResults("RE_NBS") * 0.451429 + mResults("MH_NBS") * 0.748636
                ElseIf item_critical = "RE_NBS" Then
                    mmcs = -7.250095 + mResults("PF_NBS") * -0.203235 + mResults("RP_NBS") * -0.066754 + mResults("BP_NBS") * -0.031637 + mResults("GH_NBS") * 0.050454 + mResults("VT_NBS") * 0.252092 + mResults("SF_NBS") * 0.31817 + mResults("MH_NBS") * 0.827788
                End If
                items_scored += 1
                mResults("MCS8") = mmcs
            End If
            mdeses.Add("MDE", 1)
        End If
        ' Fewer than seven scored items, or seven when estim_rule is not 1, return the raw count
        ' and leave PCS8 and MCS8 at whatever Clear set.
        Return items_scored
    End Function
    Public Sub New()
        SCALES.Add("PF_NBS", "SF8PF")
        SCALES.Add("RP_NBS", "SF8RP")
        SCALES.Add("BP_NBS", "SF8BP")
        SCALES.Add("GH_NBS", "SF8GH")
        SCALES.Add("VT_NBS", "SF8VT")
        SCALES.Add("SF_NBS", "SF8SF")
        SCALES.Add("RE_NBS", "SF8RE")
        SCALES.Add("MH_NBS", "SF8MH")
        ' BP and GH accept six response levels and the other scales accept five. The range check
        ' in score is meant to keep response - 1 inside these arrays.
        ITEMS.Add("SF8PF", {54.05, 48.33, 40.07, 30.31, 21.46})
        ITEMS.Add("SF8RP", {53.98, 46.92, 38.71, 28.32, 23.01})
        ITEMS.Add("SF8BP", {60.77, 53.35, 47.67, 40.07, 31.48, 25.45})
        ITEMS.Add("SF8GH", {59.45, 52.83, 46.43, 38.41, 32.56, 22.81})
        ITEMS.Add("SF8VT", {61.83, 55.62, 45.16, 35.81, 28.14})
        ITEMS.Add("SF8SF", {55.25, 49.47, 40.41, 29.53, 23.44})
        ITEMS.Add("SF8RE", {52.42, 45.66, 38.09, 29.25, 21.66})
        ITEMS.Add("SF8MH", {56.79, 49.59, 41.53, 31.62, 21.4})
        ' The first element feeds the physical sum and the second feeds the mental sum. For
        ' example, MH lowers pcs and raises mcs.
        WEIGHTS.Add("PF_NBS", {0.30544, -0.19183})
        WEIGHTS.Add("RP_NBS", {0.49395, -0.1703})
        WEIGHTS.Add("BP_NBS", {0.33962, -0.02507})
        WEIGHTS.Add("GH_NBS", {0.20007, 0.03625})
        WEIGHTS.Add("VT_NBS", {0.10304, 0.25699})
        WEIGHTS.Add("SF_NBS", {0.01253, 0.21312})
        WEIGHTS.Add("RE_NBS", {0.03484, 0.37965})
        WEIGHTS.Add("MH_NBS", {-0.29206, 0.71838})
        mRecall = 0
        mNorms = 0
        ' Seven-item estimation is on by default.
        mMdeRule = 1
    End Sub
    ''' <summary>
    ''' Call this before each scoring. score only overwrites the entries it computes, so stale
    ''' values from an earlier call would otherwise remain.
    ''' </summary>
    Public Sub Clear()
        mResponses.Clear()
        mResults.Clear()
        ' A -1 marks a scale that score has not filled. The substitution formulas rely on the
        ' seven present scales having been overwritten.
        mResults.Add("PF_NBS", -1.0)
        mResults.Add("RP_NBS", -1.0)
        mResults.Add("BP_NBS", -1.0)
        mResults.Add("GH_NBS", -1.0)
        mResults.Add("VT_NBS", -1.0)
        mResults.Add("SF_NBS", -1.0)
        mResults.Add("RE_NBS", -1.0)
        mResults.Add("MH_NBS", -1.0)
        mResults.Add("PCS8", -1.0)
        mResults.Add("MCS8", -1.0)
    End Sub
    ''' <summary>
    ''' The setter replaces the dictionary object itself, so score writes into whatever dictionary
    ''' was assigned.
    ''' </summary>
    Public Property results() As Dictionary(Of String, Double)
        Get
            Return mResults
        End Get
        Set(ByVal Value As Dictionary(Of String, Double))
            mResults = Value
        End Set
    End Property
    ''' <summary>
    ''' Keys must be the item codes in SCALES, such as SF8PF, and values are 1-based response
    ''' levels.
    ''' </summary>
    Public Property responses() As Dictionary(Of String, Double)
        Get
            Return mResponses
        End Get
        Set(ByVal Value As Dictionary(Of String, Double))
            mResponses = Value
        End Set
    End Property
    Public Property recall_period() As Integer
        Get
            Return mRecall
        End Get
        Set(ByVal Value As Integer)
            mRecall = Value
        End Set
    End Property
    ''' <summary>
    ''' score estimates a summary for a single missing item only when this is 1.
    ''' </summary>
    Public Property estim_rule() As Integer
        Get
            Return mMdeRule
        End Get
        Set(ByVal Value As Integer)
            mMdeRule = Value
        End Set
    End Property
End Class
