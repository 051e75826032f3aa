' Turns twelve coded item answers into two weighted linear scores, stored as PCS and MCS, plus a
' utility index stored as SF6D_R2. The constructor builds ITEMS, which maps each answer position
' to a dummy key, and UTILITY_R2, which holds the per-dimension decrements. It then sets norms so
' the intercepts exist and calls clear so results starts with -1 values. A caller fills responses
' and calls score, which turns valid answers into 0/1 dummies and fills one missing item of a pair
' with fractional dummies through the *_mde routines. score then picks a coefficient set from
' estim_rule and what is missing, and finally passes the completed response set to
' utility_index_r2. score rewrites the caller's responses dictionary in place and returns 2 when
' both scores were written, otherwise 0.
Imports System.Math


Public Class SF12

    Dim myDict As Dictionary(Of String, Double) = New Dictionary(Of String, Double)
    ''' <summary>
    ''' For each item, the dummy key that each answer selects: an answer of r uses slot r - 1. A
    ''' blank slot names no formula term, so that answer adds nothing beyond the intercept for its
    ''' item. Filled once by New and never changed afterwards.
    ''' </summary>
    Dim ITEMS As Dictionary(Of String, String()) = New Dictionary(Of String, String())
    ''' <summary>
    ''' Rebuilt at the start of every score call with all 35 keys set to 0. A key becomes 1 for an
    ''' answered level, or a fraction between 0 and 1 when the *_mde routines impute it from a
    ''' partner item.
    ''' </summary>
    Dim DUMMIES As Dictionary(Of String, Double) = New Dictionary(Of String, Double)
    ''' <summary>
    ''' Decrement table per dimension, indexed by level - 1 in utility_index_r2. Each table starts
    ''' with 0, so level 1 of any dimension subtracts nothing.
    ''' </summary>
    Dim UTILITY_R2 As Dictionary(Of String, Double()) = New Dictionary(Of String, Double())

    ''' <summary>
    ''' Intercepts used only by the estim_rule = 0 formulas. They are assigned only through the
    ''' norms setter.
    ''' </summary>
    Dim pcs_intercept As Double
    Dim mcs_intercept As Double
    Dim mResponses As Dictionary(Of String, Double) = New Dictionary(Of String, Double)
    Dim mRecall As Integer
    Public Property recall_period() As Integer
        Get
            Return Me.mRecall
        End Get
        Set(ByVal value As Integer)
            Me.mRecall = value
        End Set
    End Property

    Dim mNorms As Integer
    ''' <summary>
    ''' 1 and 0 each select an intercept pair for the estim_rule = 0 formulas. Any other value is
    ''' stored, but the previously assigned intercepts stay in place.
    ''' </summary>
    Public Property norms() As Integer
        Get
            Return Me.mNorms
        End Get
        Set(ByVal value As Integer)
            If value = 1 Then
                pcs_intercept = 57.65693
                mcs_intercept = 60.58847
            ElseIf value = 0 Then
                pcs_intercept = 56.57706
                mcs_intercept = 60.75781
            End If
            Me.mNorms = value
        End Set
    End Property

    Dim mMdeRule As Integer
    ''' <summary>
    ''' 0 writes scores only when every item passes in_range. 1, the value New sets, also scores
    ''' when every gap was filled by pair imputation, or when the only gap is one of BP02, GH01,
    ''' VT02 or SF02.
    ''' </summary>
    Public Property estim_rule() As Integer
        Get
            Return Me.mMdeRule
        End Get
        Set(ByVal value As Integer)
            Me.mMdeRule = value
        End Set
    End Property

    Dim mResults As Dictionary(Of String, Double) = New Dictionary(Of String, Double)
    ''' <summary>
    ''' Holds PCS, MCS and SF6D_R2. score overwrites them in place but leaves PCS and MCS as they
    ''' were when no formula applies, so call clear between respondents before reading them.
    ''' </summary>
    Public Property results() As Dictionary(Of String, Double)
        Get
            Return Me.mResults
        End Get
        Set(ByVal value As Dictionary(Of String, Double))
            Me.mResults = value
        End Set
    End Property

    Dim commonHelper As New Common

    ''' <summary>
    ''' Maps item code to numeric answer. The setter keeps the caller's dictionary object itself, so
    ''' score's removals and -1 insertions show up in that object.
    ''' </summary>
    Public Property responses() As Dictionary(Of String, Double)
        Get
            Return Me.mResponses
        End Get
        Set(ByVal Value As Dictionary(Of String, Double))
            Me.mResponses = Value
        End Set
    End Property

    ''' <summary>
    ''' Resets all three results to -1, the value a caller sees for any score that was not computed.
    ''' </summary>
    Public Sub clear()
        mResponses.Clear()
        mResults.Clear()
        mResults.Add("PCS", -1)
        mResults.Add("MCS", -1)
        mResults.Add("SF6D_R2", -1)
    End Sub

    ''' <summary>
    ''' Returns 2 when PCS and MCS were written and 0 otherwise. SF6D_R2 is recomputed on every
    ''' call, whichever branch runs.
    ''' </summary>
    Public Function score()

        Dim isAllValid As [Boolean]
        Dim Rcount As Integer
        Dim deversults As Dictionary(Of String, Double) = New Dictionary(Of String, Double)
        Dim pcs, mcs As Double
        Dim nmissing As Integer
        Dim MISSING As String
        ' Each pair is listed together with its first item first. The *_mde routines see the
        ' partner's key state as this order leaves it (see pf_mde).
        Dim zItemList As [String]() = {"PF02", "PF04", "RP02", "RP03", "BP02", "GH01", "VT02", "SF02", "RE02", "RE03", "MH03", "MH04"}
        Dim firstItem As String, responses_value As Object, secondItem As String, respVal As Object

        nmissing = 0
        MISSING = ""
        Rcount = 0
        isAllValid = True
        ' A fresh dictionary on each call, so dummies set for the previous respondent cannot carry
        ' over into this one.
        DUMMIES = New Dictionary(Of String, Double)
        DUMMIES.Add("PF02_1", 0)
        DUMMIES.Add("PF02_2", 0)
        DUMMIES.Add("PF04_1", 0)
        DUMMIES.Add("PF04_2", 0)
        DUMMIES.Add("RP2_1", 0)
        DUMMIES.Add("RP3_1", 0)
        DUMMIES.Add("BP2_1", 0)
        DUMMIES.Add("BP2_2", 0)
        DUMMIES.Add("BP2_3", 0)
        DUMMIES.Add("BP2_4", 0)
        DUMMIES.Add("GH1_1", 0)
        DUMMIES.Add("GH1_2", 0)
        DUMMIES.Add("GH1_3", 0)
        DUMMIES.Add("GH1_4", 0)
        DUMMIES.Add("VT2_1", 0)
        DUMMIES.Add("VT2_2", 0)
        DUMMIES.Add("VT2_3", 0)
        DUMMIES.Add("VT2_4", 0)
        DUMMIES.Add("VT2_5", 0)
        DUMMIES.Add("SF2_1", 0)
        DUMMIES.Add("SF2_2", 0)
        DUMMIES.Add("SF2_3", 0)
        DUMMIES.Add("SF2_4", 0)
        DUMMIES.Add("RE2_1", 0)
        DUMMIES.Add("RE3_1", 0)
        DUMMIES.Add("MH3_1", 0)
        DUMMIES.Add("MH3_2", 0)
        DUMMIES.Add("MH3_3", 0)
        DUMMIES.Add("MH3_4", 0)
        DUMMIES.Add("MH3_5", 0)
        DUMMIES.Add("MH4_1", 0)
        DUMMIES.Add("MH4_2", 0)
        DUMMIES.Add("MH4_3", 0)
        DUMMIES.Add("MH4_4", 0)
        DUMMIES.Add("MH4_5", 0)

        ' First pass: drops answers that in_range rejects, so the second pass treats them exactly
        ' like items that were never answered.
        For Each firstItem In zItemList
            If mResponses.ContainsKey(firstItem) Then
                responses_value = mResponses(firstItem)
                If commonHelper.in_range(ITEMS([firstItem]), responses_value) = Nothing Then
                    mResponses.Remove(firstItem)
                End If
            End If
        Next

        ' Second pass: a valid answer sets one dummy to 1 and moves on. Any other item is either
        ' imputed from its pair partner or counted in nmissing, then stored as -1, and the set is
        ' marked as not all valid.
        For Each secondItem In zItemList
            ' respVal keeps its value from an earlier iteration when this item is absent, so the
            ' test on the next line checks that the key is present before using it.
            If (mResponses.ContainsKey(secondItem)) Then [respVal] = mResponses(secondItem)

            If mResponses.ContainsKey(secondItem) AndAlso commonHelper.in_range(ITEMS([secondItem]), respVal) Then
                ' Worked example: BP02 = 2 selects slot 1, BP2_4, so DUMMIES("BP2_4") becomes 1.
                ' BP02 = 1 selects the blank slot, which writes a key that no formula reads.
                Dim dummy As String = ITEMS([secondItem])(CType(respVal - 1, Integer))
                If Not ITEMS.ContainsKey([secondItem]) Then
                    Continue For
                End If
                DUMMIES(dummy) = 1
                Continue For
            ElseIf secondItem = "PF02" Or secondItem = "PF04" Then
                ' For a missing member of a pair, the partner's answer supplies fractional
                ' dummies. If neither member is usable, the pair adds one to nmissing and its
                ' prefix goes into MISSING.
                pf_mde(mResponses, DUMMIES, nmissing, MISSING)
            ElseIf secondItem = "RP02" Or secondItem = "RP03" Then
                rp_mde(mResponses, DUMMIES, nmissing, MISSING)
            ElseIf secondItem = "RE02" Or secondItem = "RE03" Then
                re_mde(mResponses, DUMMIES, nmissing, MISSING)
            ElseIf secondItem = "MH03" Or secondItem = "MH04" Then
                mh_mde(mResponses, DUMMIES, nmissing, MISSING)
            ElseIf secondItem = "BP02" Then
                ' These four items have no partner, so a gap is counted directly and remembered in
                ' MISSING. When it is the only gap, MISSING picks the reduced formula below.
                nmissing += 1
                MISSING = secondItem
            ElseIf secondItem = "GH01" Then
                nmissing += 1
                MISSING = secondItem
            ElseIf secondItem = "VT02" Then
                nmissing += 1
                MISSING = secondItem
            ElseIf secondItem = "SF02" Then
                nmissing += 1
                MISSING = secondItem
            End If

            ' Add throws on an existing key, so this relies on the first pass having removed each
            ' rejected answer. The -1 placeholder also makes this item look present to its
            ' partner's later *_mde call, and it gives utility_index_r2 a key to read for every
            ' item.
            mResponses.Add(secondItem, -1)
            isAllValid = False
        Next

        ' Full-data formulas. A coefficient contributes only when its dummy is nonzero, so a
        ' respondent at every blank level scores just the intercepts.
        If isAllValid And mMdeRule = 0 Then
            pcs = pcs_intercept + -7.23216 * DUMMIES("PF02_1") + -3.45555 * DUMMIES("PF02_2") + -6.24397 * DUMMIES("PF04_1") + -2.73557 * DUMMIES("PF04_2") + -4.61617 * DUMMIES("RP2_1") + -5.51747 * DUMMIES("RP3_1") + -3.8013 * DUMMIES("BP2_4") + -6.50522 * DUMMIES("BP2_3") + -8.38063 * DUMMIES("BP2_2") + -11.25544 * DUMMIES("BP2_1") + -1.31872 * DUMMIES("GH1_4") + -3.02396 * DUMMIES("GH1_3") + -5.56461 * DUMMIES("GH1_2") + -8.37399 * DUMMIES("GH1_1") + -0.42251 * DUMMIES("VT2_5") + -1.14387 * DUMMIES("VT2_4") + -1.6185 * DUMMIES("VT2_3") + -2.02168 * DUMMIES("VT2_2") + -2.44706 * DUMMIES("VT2_1") + -0.33682 * DUMMIES("SF2_1") + -0.94342 * DUMMIES("SF2_2") + -0.18043 * DUMMIES("SF2_3") + 0.11038 * DUMMIES("SF2_4") + 3.04365 * DUMMIES("RE2_1") + 2.32091 * DUMMIES("RE3_1") + 0.66514 * DUMMIES("MH3_5") + 1.36689 * DUMMIES("MH3_4") + 2.37241 * DUMMIES("MH3_3") + 2.90426 * DUMMIES("MH3_2") + 3.46638 * DUMMIES("MH3_1") + 4.61446 * DUMMIES("MH4_1") + 3.41593 * DUMMIES("MH4_2") + 2.34247 * DUMMIES("MH4_3") + 1.28044 * DUMMIES("MH4_4") + 0.41188 * DUMMIES("MH4_5")
            mcs = mcs_intercept + 3.93115 * DUMMIES("PF02_1") + 1.8684 * DUMMIES("PF02_2") + 2.68282 * DUMMIES("PF04_1") + 1.43103 * DUMMIES("PF04_2") + 1.4406 * DUMMIES("RP2_1") + 1.66968 * DUMMIES("RP3_1") + 0.90384 * DUMMIES("BP2_4") + 1.49384 * DUMMIES("BP2_3") + 1.76691 * DUMMIES("BP2_2") + 1.48619 * DUMMIES("BP2_1") + -0.06064 * DUMMIES("GH1_4") + 0.03482 * DUMMIES("GH1_3") + -0.16891 * DUMMIES("GH1_2") + -1.71175 * DUMMIES("GH1_1") + -0.92057 * DUMMIES("VT2_5") + -1.65178 * DUMMIES("VT2_4") + -3.29805 * DUMMIES("VT2_3") + -4.88962 * DUMMIES("VT2_2") + -6.02409 * DUMMIES("VT2_1") + -6.29724 * DUMMIES("SF2_1") + -8.26066 * DUMMIES("SF2_2") + -5.63286 * DUMMIES("SF2_3") + -3.13896 * DUMMIES("SF2_4") + -6.82672 * DUMMIES("RE2_1") + -5.69921 * DUMMIES("RE3_1") + -1.94949 * DUMMIES("MH3_5") + -4.09842 * DUMMIES("MH3_4") + -6.31121 * DUMMIES("MH3_3") + -7.92717 * DUMMIES("MH3_2") + -10.19085 * DUMMIES("MH3_1") + -16.15395 * DUMMIES("MH4_1") + -10.77911 * DUMMIES("MH4_2") + -8.09914 * DUMMIES("MH4_3") + -4.59055 * DUMMIES("MH4_4") + -1.95934 * DUMMIES("MH4_5")
            Rcount += 2
            mResults("PCS") = pcs
            mResults("MCS") = mcs
            deversults.Add("MDE", 0)

        ElseIf nmissing = 0 And mMdeRule = 1 Then
            ' Uses fixed intercepts equal to the pair the norms setter assigns for 0, whatever
            ' norms holds. Imputed fractions enter here. For example, PF04 = 1 with PF02 missing
            ' gives PF02_1 = 0.59108494 and PF02_2 = 0.33695508. PCS then moves by about -4.27482
            ' - 1.16436 = -5.43918, against -7.23216 for an actual PF02 answer of 1.
            pcs = 56.57706 + -7.23216 * DUMMIES("PF02_1") + -3.45555 * DUMMIES("PF02_2") + -6.24397 * DUMMIES("PF04_1") + -2.73557 * DUMMIES("PF04_2") + -4.61617 * DUMMIES("RP2_1") + -5.51747 * DUMMIES("RP3_1") + -3.8013 * DUMMIES("BP2_4") + -6.50522 * DUMMIES("BP2_3") + -8.38063 * DUMMIES("BP2_2") + -11.25544 * DUMMIES("BP2_1") + -1.31872 * DUMMIES("GH1_4") + -3.02396 * DUMMIES("GH1_3") + -5.56461 * DUMMIES("GH1_2") + -8.37399 * DUMMIES("GH1_1") + -0.42251 * DUMMIES("VT2_5") + -1.14387 * DUMMIES("VT2_4") + -1.6185 * DUMMIES("VT2_3") + -2.02168 * DUMMIES("VT2_2") + -2.44706 * DUMMIES("VT2_1") + -0.33682 * DUMMIES("SF2_1") + -0.94342 * DUMMIES("SF2_2") + -0.18043 * DUMMIES("SF2_3") + 0.11038 * DUMMIES("SF2_4") + 3.04365 * DUMMIES("RE2_1") + 2.32091 * DUMMIES("RE3_1") + 0.66514 * DUMMIES("MH3_5") + 1.36689 * DUMMIES("MH3_4") + 2.37241 * DUMMIES("MH3_3") + 2.90426 * DUMMIES("MH3_2") + 3.46638 * DUMMIES("MH3_1") + 4.61446 * DUMMIES("MH4_1") + 3.41593 * DUMMIES("MH4_2") + 2.34247 * DUMMIES("MH4_3") + 1.28044 * DUMMIES("MH4_4") + 0.41188 * DUMMIES("MH4_5")
            mcs = 60.75781 + 3.93115 * DUMMIES("PF02_1") + 1.8684 * DUMMIES("PF02_2") + 2.68282 * DUMMIES("PF04_1") + 1.43103 * DUMMIES("PF04_2") + 1.4406 * DUMMIES("RP2_1") + 1.66968 * DUMMIES("RP3_1") + 0.90384 * DUMMIES("BP2_4") + 1.49384 * DUMMIES("BP2_3") + 1.76691 * DUMMIES("BP2_2") + 1.48619 * DUMMIES("BP2_1") + -0.06064 * DUMMIES("GH1_4") + 0.03482 * DUMMIES("GH1_3") + -0.16891 * DUMMIES("GH1_2") + -1.71175 * DUMMIES("GH1_1") + -0.92057 * DUMMIES("VT2_5") + -1.65178 * DUMMIES("VT2_4") + -3.29805 * DUMMIES("VT2_3") + -4.88962 * DUMMIES("VT2_2") + -6.02409 * DUMMIES("VT2_1") + -6.29724 * DUMMIES("SF2_1") + -8.26066 * DUMMIES("SF2_2") + -5.63286 * DUMMIES("SF2_3") + -3.13896 * DUMMIES("SF2_4") + -6.82672 * DUMMIES("RE2_1") + -5.69921 * DUMMIES("RE3_1") + -1.94949 * DUMMIES("MH3_5") + -4.09842 * DUMMIES("MH3_4") + -6.31121 * DUMMIES("MH3_3") + -7.92717 * DUMMIES("MH3_2") + -10.19085 * DUMMIES("MH3_1") + -16.15395 * DUMMIES("MH4_1") + -10.77911 * DUMMIES("MH4_2") + -8.09914 * DUMMIES("MH4_3") + -4.59055 * DUMMIES("MH4_4") + -1.95934 * DUMMIES("MH4_5")
            Rcount += 2
            mResults("PCS") = pcs
            mResults("MCS") = mcs
            deversults.Add("MDE", 0)

        ElseIf nmissing = 1 And mMdeRule = 1 Then
            ' Only the four unpaired items have reduced formulas. A single unrecoverable pair
            ' (MISSING is PF, RP, RE or MH) matches no case, so nothing is written and 0 is
            ' returned.
            Select Case MISSING
                Case Is = "BP02"
                    ' Every BP2 term is left out, and the remaining dummies carry their own
                    ' coefficients and intercepts.
                    pcs = 57.01521 + -7.909388 * DUMMIES("PF02_1") + -4.13751 * DUMMIES("PF02_2") + -6.54629 * DUMMIES("PF04_1") + -3.15293 * DUMMIES("PF04_2") + -5.81801 * DUMMIES("RP2_1") + -6.78089 * DUMMIES("RP3_1") + -1.70923 * DUMMIES("GH1_4") + -3.69028 * DUMMIES("GH1_3") + -6.58847 * DUMMIES("GH1_2") + -10.1988 * DUMMIES("GH1_1") + -0.47881 * DUMMIES("VT2_5") + -1.28599 * DUMMIES("VT2_4") + -2.0257 * DUMMIES("VT2_3") + -2.81422 * DUMMIES("VT2_2") + -3.85672 * DUMMIES("VT2_1") + -0.09169 * DUMMIES("SF2_1") + -3.16277 * DUMMIES("SF2_2") + -1.60515 * DUMMIES("SF2_3") + -0.73762 * DUMMIES("SF2_4") + 3.44186 * DUMMIES("RE2_1") + 2.08141 * DUMMIES("RE3_1") + 0.10293 * DUMMIES("MH3_5") + 0.66713 * DUMMIES("MH3_4") + 1.93412 * DUMMIES("MH3_3") + 2.53017 * DUMMIES("MH3_2") + 2.74693 * DUMMIES("MH3_1") + 3.72089 * DUMMIES("MH4_1") + 3.29772 * DUMMIES("MH4_2") + 2.23503 * DUMMIES("MH4_3") + 0.90157 * DUMMIES("MH4_4") + 0.12324 * DUMMIES("MH4_5")
                    mcs = 60.66601 + 4.04849 * DUMMIES("PF02_1") + 2.02676 * DUMMIES("PF02_2") + 2.72771 * DUMMIES("PF04_1") + 1.53477 * DUMMIES("PF04_2") + 1.6963 * DUMMIES("RP2_1") + 1.90667 * DUMMIES("RP3_1") + 0.0301 * DUMMIES("GH1_4") + 0.19948 * DUMMIES("GH1_3") + 0.07673 * DUMMIES("GH1_2") + -1.40999 * DUMMIES("GH1_1") + -0.91386 * DUMMIES("VT2_5") + -1.62393 * DUMMIES("VT2_4") + -3.20438 * DUMMIES("VT2_3") + -4.71574 * DUMMIES("VT2_2") + -5.81243 * DUMMIES("VT2_1") + -6.40989 * DUMMIES("SF2_1") + -7.89453 * DUMMIES("SF2_2") + -5.33736 * DUMMIES("SF2_3") + -2.94306 * DUMMIES("SF2_4") + -6.89477 * DUMMIES("RE2_1") + -5.65247 * DUMMIES("RE3_1") + -1.81724 * DUMMIES("MH3_5") + -3.93771 * DUMMIES("MH3_4") + -6.20474 * DUMMIES("MH3_3") + -7.8524 * DUMMIES("MH3_2") + -10.00673 * DUMMIES("MH3_1") + -15.95084 * DUMMIES("MH4_1") + -10.78495 * DUMMIES("MH4_2") + -8.06708 * DUMMIES("MH4_3") + -4.49739 * DUMMIES("MH4_4") + -1.89859 * DUMMIES("MH4_5")
                    Rcount += 2
                    mResults("PCS") = pcs
                    mResults("MCS") = mcs
                    deversults.Add("MDE", 1)

                Case Is = "GH01"
                    ' GH1 terms are left out. Because the sum spans several lines, each term is
                    ' written as dummy times coefficient.
                    pcs = 55.37485 +
                        DUMMIES("PF02_1") * -8.192222 +
                        DUMMIES("PF02_2") * -3.86385 +
                        DUMMIES("PF04_1") * -7.243896 +
                        DUMMIES("PF04_2") * -3.279088 +
                        DUMMIES("RP2_1") * -4.839282 +
                        DUMMIES("RP3_1") * -5.914058 +
                        DUMMIES("BP2_4") * -4.197206 +
                        DUMMIES("BP2_3") * -7.106289 +
                        DUMMIES("BP2_2") * -9.258012 +
                        DUMMIES("BP2_1") * -11.98407 +
                        DUMMIES("VT2_5") * -0.4283488 +
                        DUMMIES("VT2_4") * -1.370472 +
                        DUMMIES("VT2_3") * -2.323972 +
                        DUMMIES("VT2_2") * -2.698083 +
                        DUMMIES("VT2_1") * -3.643474 +
                        DUMMIES("SF2_1") * -0.6424652 +
                        DUMMIES("SF2_2") * -1.463862 +
                        DUMMIES("SF2_3") * -0.5897719 +
                        DUMMIES("SF2_4") * 0.0788356 +
                        DUMMIES("RE2_1") * 3.06532 +
                        DUMMIES("RE3_1") * 2.226432 +
                        DUMMIES("MH3_5") * 0.7546949 +
                        DUMMIES("MH3_4") * 1.654089 +
                        DUMMIES("MH3_3") * 2.473835 +
                        DUMMIES("MH3_2") * 3.229767 +
                        DUMMIES("MH3_1") * 3.428178 +
                        DUMMIES("MH4_1") * 3.345315 +
                        DUMMIES("MH4_2") * 3.286808 +
                        DUMMIES("MH4_3") * 2.138594 +
                        DUMMIES("MH4_4") * 1.174426 +
                        DUMMIES("MH4_5") * 0.3268112
                    mcs = 60.73775 +
                        DUMMIES("PF02_1") * 3.78197 +
                        DUMMIES("PF02_2") * 1.892126 +
                        DUMMIES("PF04_1") * 2.545724 +
                        DUMMIES("PF04_2") * 1.402292 +
                        DUMMIES("RP2_1") * 1.454998 +
                        DUMMIES("RP3_1") * 1.634763 +
                        DUMMIES("BP2_4") * 0.9006867 +
                        DUMMIES("BP2_3") * 1.475063 +
                        DUMMIES("BP2_2") * 1.679612 +
                        DUMMIES("BP2_1") * 1.20323 +
                        DUMMIES("VT2_5") * -0.9357693 +
                        DUMMIES("VT2_4") * -1.646097 +
                        DUMMIES("VT2_3") * -3.312849 +
                        DUMMIES("VT2_2") * -4.911728 +
                        DUMMIES("VT2_1") * -6.145659 +
                        DUMMIES("SF2_1") * -6.331555 +
                        DUMMIES("SF2_2") * -8.403261 +
                        DUMMIES("SF2_3") * -5.635538 +
                        DUMMIES("SF2_4") * -3.125028 +
                        DUMMIES("RE2_1") * -6.836867 +
                        DUMMIES("RE3_1") * -5.720426 +
                        DUMMIES("MH3_5") * -1.927063 +
                        DUMMIES("MH3_4") * -4.07461 +
                        DUMMIES("MH3_3") * -6.318978 +
                        DUMMIES("MH3_2") * -7.888579 +
                        DUMMIES("MH3_1") * -10.12305 +
                        DUMMIES("MH4_1") * -16.47574 +
                        DUMMIES("MH4_2") * -10.76749 +
                        DUMMIES("MH4_3") * -8.16803 +
                        DUMMIES("MH4_4") * -4.57354 +
                        DUMMIES("MH4_5") * -1.952627
                    Rcount += 2
                    mResults("PCS") = pcs
                    mResults("MCS") = mcs
                    deversults.Add("MDE", 1)

                Case Is = "VT02"
                    ' VT2 terms are left out, and both sums use coefficients that differ from the
                    ' full-data set.
                    pcs = 56.39496 +
                        DUMMIES("PF02_1") * -7.296019 +
                        DUMMIES("PF02_2") * -3.504276 +
                        DUMMIES("PF04_1") * -6.404765 +
                        DUMMIES("PF04_2") * -2.812104 +
                        DUMMIES("RP2_1") * -4.762052 +
                        DUMMIES("RP3_1") * -5.56615 +
                        DUMMIES("BP2_4") * -3.900604 +
                        DUMMIES("BP2_3") * -6.598691 +
                        DUMMIES("BP2_2") * -8.546684 +
                        DUMMIES("BP2_1") * -11.65547 +
                        DUMMIES("GH1_4") * -1.473365 +
                        DUMMIES("GH1_3") * -3.285137 +
                        DUMMIES("GH1_2") * -5.957292 +
                        DUMMIES("GH1_1") * -8.743815 +
                        DUMMIES("SF2_1") * -0.3592559 +
                        DUMMIES("SF2_2") * -1.049706 +
                        DUMMIES("SF2_3") * -0.1943573 +
                        DUMMIES("SF2_4") * 0.1042208 +
                        DUMMIES("RE2_1") * 2.955842 +
                        DUMMIES("RE3_1") * 2.261334 +
                        DUMMIES("MH3_5") * 0.3586558 +
                        DUMMIES("MH3_4") * 0.7547633 +
                        DUMMIES("MH3_3") * 1.604367 +
                        DUMMIES("MH3_2") * 1.978161 +
                        DUMMIES("MH3_1") * 2.523297 +
                        DUMMIES("MH4_1") * 4.616777 +
                        DUMMIES("MH4_2") * 3.470309 +
                        DUMMIES("MH4_3") * 2.167059 +
                        DUMMIES("MH4_4") * 1.185388 +
                        DUMMIES("MH4_5") * 0.4063006
                    mcs = 60.46065 +
                        DUMMIES("PF02_1") * 3.692712 +
                        DUMMIES("PF02_2") * 1.768498 +
                        DUMMIES("PF04_1") * 2.198656 +
                        DUMMIES("PF04_2") * 1.199222 +
                        DUMMIES("RP2_1") * 1.119602 +
                        DUMMIES("RP3_1") * 1.563762 +
                        DUMMIES("BP2_4") * 0.6805328 +
                        DUMMIES("BP2_3") * 1.215535 +
                        DUMMIES("BP2_2") * 1.186724 +
                        DUMMIES("BP2_1") * 0.5655114 +
                        DUMMIES("GH1_4") * -0.2986204 +
                        DUMMIES("GH1_3") * -0.4132691 +
                        DUMMIES("GH1_2") * -1.054298 +
                        DUMMIES("GH1_1") * -2.513855 +
                        DUMMIES("SF2_1") * -6.445217 +
                        DUMMIES("SF2_2") * -8.579398 +
                        DUMMIES("SF2_3") * -5.745931 +
                        DUMMIES("SF2_4") * -3.150803 +
                        DUMMIES("RE2_1") * -6.948852 +
                        DUMMIES("RE3_1") * -5.86431 +
                        DUMMIES("MH3_5") * -2.598761 +
                        DUMMIES("MH3_4") * -5.23413 +
                        DUMMIES("MH3_3") * -7.975575 +
                        DUMMIES("MH3_2") * -10.08891 +
                        DUMMIES("MH3_1") * -12.26938 +
                        DUMMIES("MH4_1") * -16.39402 +
                        DUMMIES("MH4_2") * -10.76084 +
                        DUMMIES("MH4_3") * -8.565218 +
                        DUMMIES("MH4_4") * -4.726479 +
                        DUMMIES("MH4_5") * -1.95168
                    Rcount += 2
                    mResults("PCS") = pcs
                    mResults("MCS") = mcs
                    deversults.Add("MDE", 1)

                Case Is = "SF02"
                    ' SF2 terms are left out. Note that the MCS coefficients for the BP2 levels
                    ' differ most from the full-data set, with BP2_1 turning negative.
                    pcs = 56.54928 +
                        DUMMIES("PF02_1") * -7.27155 +
                        DUMMIES("PF02_2") * -3.450505 +
                        DUMMIES("PF04_1") * -6.283229 +
                        DUMMIES("PF04_2") * -2.726674 +
                        DUMMIES("RP2_1") * -4.590981 +
                        DUMMIES("RP3_1") * -5.566956 +
                        DUMMIES("BP2_4") * -3.785825 +
                        DUMMIES("BP2_3") * -6.484016 +
                        DUMMIES("BP2_2") * -8.504954 +
                        DUMMIES("BP2_1") * -11.52263 +
                        DUMMIES("GH1_4") * -1.319269 +
                        DUMMIES("GH1_3") * -3.032198 +
                        DUMMIES("GH1_2") * -5.581977 +
                        DUMMIES("GH1_1") * -8.514579 +
                        DUMMIES("VT2_5") * -0.4150132 +
                        DUMMIES("VT2_4") * -1.128433 +
                        DUMMIES("VT2_3") * -1.608134 +
                        DUMMIES("VT2_2") * -2.053819 +
                        DUMMIES("VT2_1") * -2.461763 +
                        DUMMIES("RE2_1") * 3.02416 +
                        DUMMIES("RE3_1") * 2.285498 +
                        DUMMIES("MH3_5") * 0.6786722 +
                        DUMMIES("MH3_4") * 1.38057 +
                        DUMMIES("MH3_3") * 2.392316 +
                        DUMMIES("MH3_2") * 2.917074 +
                        DUMMIES("MH3_1") * 3.353558 +
                        DUMMIES("MH4_1") * 4.621608 +
                        DUMMIES("MH4_2") * 3.285819 +
                        DUMMIES("MH4_3") * 2.314412 +
                        DUMMIES("MH4_4") * 1.263417 +
                        DUMMIES("MH4_5") * 0.4142641
                    mcs = 60.38592 +
                        DUMMIES("PF02_1") * 3.371212 +
                        DUMMIES("PF02_2") * 1.913695 +
                        DUMMIES("PF04_1") * 2.294244 +
                        DUMMIES("PF04_2") * 1.27682 +
                        DUMMIES("RP2_1") * 1.317453 +
                        DUMMIES("RP3_1") * 0.9386318 +
                        DUMMIES("BP2_4") * 0.7363132 +
                        DUMMIES("BP2_3") * 0.7065906 +
                        DUMMIES("BP2_2") * 0.3605937 +
                        DUMMIES("BP2_1") * -0.9643999 +
                        DUMMIES("GH1_4") * -0.2026742 +
                        DUMMIES("GH1_3") * -0.2364039 +
                        DUMMIES("GH1_2") * -0.6634101 +
                        DUMMIES("GH1_1") * -2.674353 +
                        DUMMIES("VT2_5") * -0.7083406 +
                        DUMMIES("VT2_4") * -1.513375 +
                        DUMMIES("VT2_3") * -3.061036 +
                        DUMMIES("VT2_2") * -5.273707 +
                        DUMMIES("VT2_1") * -5.981215 +
                        DUMMIES("RE2_1") * -7.377997 +
                        DUMMIES("RE3_1") * -6.269505 +
                        DUMMIES("MH3_5") * -1.947477 +
                        DUMMIES("MH3_4") * -4.067026 +
                        DUMMIES("MH3_3") * -6.694425 +
                        DUMMIES("MH3_2") * -8.191602 +
                        DUMMIES("MH3_1") * -11.0423 +
                        DUMMIES("MH4_1") * -17.6225 +
                        DUMMIES("MH4_2") * -13.01741 +
                        DUMMIES("MH4_3") * -9.588157 +
                        DUMMIES("MH4_4") * -5.389691 +
                        DUMMIES("MH4_5") * -2.431022
                    Rcount += 2
                    mResults("PCS") = pcs
                    mResults("MCS") = mcs
                    deversults.Add("MDE", 1)

            End Select


        End If

        ' Runs on the response set as score completed it with -1 placeholders. An imputed item is
        ' still -1 here, so pair imputation does not carry into the utility index.
        mResults("SF6D_R2") = utility_index_r2(mResponses)

        ' Only 0 or 2 can be returned, since each branch that writes scores adds 2 once.
        Return Rcount

    End Function

    ''' <summary>
    ''' Called once for each member of the pair that is not valid, and the first member's -1
    ''' placeholder counts as present on the second call. Trace with both missing: the PF02 call
    ''' finds neither key, adds one to nmissing and sets MISSING to PF. The PF04 call then takes the
    ''' second branch, finds PF02 = -1, matches no value and changes nothing, so the pair counts
    ''' only once.
    ''' </summary>
    Private Sub pf_mde(ByRef mResponses As Dictionary(Of String, Double), ByRef DUMMIES As Dictionary(Of String, Double), ByRef nmissing As Integer, ByRef MISSING As String)

        If Not mResponses.ContainsKey("PF02") And mResponses.ContainsKey("PF04") Then
            ' Expected values of the missing item's two dummies given the partner's answer. PF04 =
            ' 3 puts almost all the weight on PF02's blank level (0.0104387 and 0.13144525). A
            ' partner value outside 1 to 3 leaves both dummies at 0 and is not counted as missing.
            If mResponses("PF04") = 1 Then
                DUMMIES("PF02_1") = 0.59108494
                DUMMIES("PF02_2") = 0.33695508
            ElseIf mResponses("PF04") = 2 Then
                DUMMIES("PF02_1") = 0.14987432
                DUMMIES("PF02_2") = 0.44708893
            ElseIf mResponses("PF04") = 3 Then
                DUMMIES("PF02_1") = 0.0104387
                DUMMIES("PF02_2") = 0.13144525
            End If
        ElseIf Not mResponses.ContainsKey("PF04") And mResponses.ContainsKey("PF02") Then
            ' With PF04 missing and PF02 answered, the PF02 call was skipped because PF02 was
            ' valid, so this branch runs from the PF04 call.
            If mResponses("PF02") = 1 Then
                DUMMIES("PF04_1") = 0.7939379
                DUMMIES("PF04_2") = 0.18953906
            ElseIf mResponses("PF02") = 2 Then
                DUMMIES("PF04_1") = 0.36914306
                DUMMIES("PF04_2") = 0.46115986
            ElseIf mResponses("PF02") = 3 Then
                DUMMIES("PF04_1") = 0.04919774
                DUMMIES("PF04_2") = 0.25943803
            End If
        Else
            nmissing += 1
            MISSING = "PF"
        End If

    End Sub

    ''' <summary>
    ''' Same call pattern as pf_mde, but each item has a single dummy. A partner answer of 1 or 2
    ''' sets that dummy to a fraction, for example RP03 = 1 gives RP2_1 = 0.83669237. Any other
    ''' partner value leaves the dummy at 0.
    ''' </summary>
    Private Sub rp_mde(ByRef mResponses As Dictionary(Of String, Double), ByRef DUMMIES As Dictionary(Of String, Double), ByRef nmissing As Integer, ByRef MISSING As String)

        If Not mResponses.ContainsKey("RP02") And mResponses.ContainsKey("RP03") Then
            If mResponses("RP03") = 1 Then
                DUMMIES("RP2_1") = 0.83669237
            ElseIf mResponses("RP03") = 2 Then
                DUMMIES("RP2_1") = 0.263341
            End If
        ElseIf Not mResponses.ContainsKey("RP03") And mResponses.ContainsKey("RP02") Then
            If mResponses("RP02") = 1 Then
                DUMMIES("RP3_1") = 0.69267114
            ElseIf mResponses("RP02") = 2 Then
                DUMMIES("RP3_1") = 0.13588945
            End If
        Else
            nmissing += 1
            MISSING = "RP"
        End If

    End Sub

    ''' <summary>
    ''' Same shape as rp_mde for the RE pair. For example, RE02 = 2 gives RE3_1 = 0.08625377, and a
    ''' partner value other than 1 or 2 imputes nothing.
    ''' </summary>
    Private Sub re_mde(ByRef mResponses As Dictionary(Of String, Double), ByRef DUMMIES As Dictionary(Of String, Double), ByRef nmissing As Integer, ByRef MISSING As String)

        If Not mResponses.ContainsKey("RE02") And mResponses.ContainsKey("RE03") Then
            If mResponses("RE03") = 1 Then
                DUMMIES("RE2_1") = 0.82701394
            ElseIf mResponses("RE03") = 2 Then
                DUMMIES("RE2_1") = 0.30292813
            End If
        ElseIf Not mResponses.ContainsKey("RE03") And mResponses.ContainsKey("RE02") Then
            If mResponses("RE02") = 1 Then
                DUMMIES("RE3_1") = 0.50943496
            ElseIf mResponses("RE02") = 2 Then
                DUMMIES("RE3_1") = 0.08625377
            End If
        Else
            nmissing += 1
            MISSING = "RE"
        End If

    End Sub


    ''' <summary>
    ''' Each of the six partner answers maps to five fractional dummies. The two directions run
    ''' opposite ways: MH04 = 1 puts the most weight on MH3_1 (0.6866552205), while MH03 is checked
    ''' from 6 down and MH03 = 6 puts the most weight on MH4_1 (0.42857718).
    ''' </summary>
    Private Sub mh_mde(ByRef mResponses As Dictionary(Of String, Double), ByRef DUMMIES As Dictionary(Of String, Double), ByRef nmissing As Integer, ByRef MISSING As String)

        If Not mResponses.ContainsKey("MH03") And mResponses.ContainsKey("MH04") Then
            If mResponses("MH04") = 1 Then
                DUMMIES("MH3_1") = 0.6866552205
                DUMMIES("MH3_2") = 0.28038995
                DUMMIES("MH3_3") = 0.03081062
                DUMMIES("MH3_4") = 0.00197043
                DUMMIES("MH3_5") = 0.00017328
            ElseIf mResponses("MH04") = 2 Then
                DUMMIES("MH3_1") = 0.3989233936
                DUMMIES("MH3_2") = 0.4628798
                DUMMIES("MH3_3") = 0.11967576
                DUMMIES("MH3_4") = 0.01580888
                DUMMIES("MH3_5") = 0.002697
            ElseIf mResponses("MH04") = 3 Then
                DUMMIES("MH3_1") = 0.1973328062
                DUMMIES("MH3_2") = 0.47941314
                DUMMIES("MH3_3") = 0.2416787
                DUMMIES("MH3_4") = 0.06114198
                DUMMIES("MH3_5") = 0.0202069
            ElseIf mResponses("MH04") = 4 Then
                DUMMIES("MH3_1") = 0.0710827651
                DUMMIES("MH3_2") = 0.33080728
                DUMMIES("MH3_3") = 0.32221792
                DUMMIES("MH3_4") = 0.16166309
                DUMMIES("MH3_5") = 0.11137513
            ElseIf mResponses("MH04") = 5 Then
                DUMMIES("MH3_1") = 0.0111932673
                DUMMIES("MH3_2") = 0.10283502
                DUMMIES("MH3_3") = 0.20695428
                DUMMIES("MH3_4") = 0.23374269
                DUMMIES("MH3_5") = 0.41344368
            ElseIf mResponses("MH04") = 6 Then
                DUMMIES("MH3_1") = 0.0002702062
                DUMMIES("MH3_2") = 0.0055076
                DUMMIES("MH3_3") = 0.02789763
                DUMMIES("MH3_4") = 0.09253751
                DUMMIES("MH3_5") = 0.5945449
            End If
        ElseIf Not mResponses.ContainsKey("MH04") And mResponses.ContainsKey("MH03") Then
            ' A partner value outside 1 to 6, including a -1 placeholder, leaves all five dummies
            ' at 0 and does not add to nmissing.
            If mResponses("MH03") = 6 Then
                DUMMIES("MH4_1") = 0.42857718
                DUMMIES("MH4_2") = 0.3388264
                DUMMIES("MH4_3") = 0.14177708
                DUMMIES("MH4_4") = 0.0721212
                DUMMIES("MH4_5") = 0.01824475
            ElseIf mResponses("MH03") = 5 Then
                DUMMIES("MH4_1") = 0.12280288
                DUMMIES("MH4_2") = 0.27587464
                DUMMIES("MH4_3") = 0.24169769
                DUMMIES("MH4_4") = 0.23552091
                DUMMIES("MH4_5") = 0.11761912
            ElseIf mResponses("MH03") = 4 Then
                DUMMIES("MH4_1") = 0.01912377
                DUMMIES("MH4_2") = 0.10108266
                DUMMIES("MH4_3") = 0.17267436
                DUMMIES("MH4_4") = 0.32511052
                DUMMIES("MH4_5") = 0.33545805
            ElseIf mResponses("MH03") = 3 Then
                DUMMIES("MH4_1") = 0.00162062
                DUMMIES("MH4_2") = 0.01769364
                DUMMIES("MH4_3") = 0.05788614
                DUMMIES("MH4_4") = 0.21614136
                DUMMIES("MH4_5") = 0.50205062
            ElseIf mResponses("MH03") = 2 Then
                DUMMIES("MH4_1") = 0.00003605
                DUMMIES("MH4_2") = 0.0012716
                DUMMIES("MH4_3") = 0.00805614
                DUMMIES("MH4_4") = 0.06272913
                DUMMIES("MH4_5") = 0.37409323
            ElseIf mResponses("MH03") = 1 Then
                DUMMIES("MH4_1") = 0.0000006064
                DUMMIES("MH4_2") = 0.000024606
                DUMMIES("MH4_3") = 0.00031082
                DUMMIES("MH4_4") = 0.00553098
                DUMMIES("MH4_5") = 0.09910845
            End If
        Else
            nmissing += 1
            MISSING = "MH"
        End If

    End Sub


    ''' <summary>
    ''' Reads seven items and needs each one present as a key, which score guarantees by storing -1
    ''' for gaps. A call with a sparser dictionary throws KeyNotFoundException at the first missing
    ''' key. Returns -1 when any dimension level is -1, otherwise 1 plus six table decrements plus
    ''' Gtr_R2.
    ''' </summary>
    Private Function utility_index_r2(ByRef mResponses As Dictionary(Of String, Double)) As Double


        '******************** SF6D UTILITY INDEX ****************************
        Dim [PimpactResponse] As Integer
        Dim [RcmpResponse] As Integer

        Dim BpainResponse As Integer
        Dim MheathResponse As Integer
        Dim RsocialResponse As Integer
        Dim RemotionResponse As Integer
        Dim VtacteResponse As Integer

        Dim PhyLevel As Integer
        Dim SfRoleLevel As Integer
        Dim PainLevel As Integer
        Dim MentaLevel As Integer
        Dim SfLevel As Integer
        Dim Vitality As Integer

        Dim Sf6dMaxLevel As Integer 'scores from the highest
        'levels of multiple dimensions.
        'It will determine what constant term will be applied in the calculation
        Dim Gtr_R2 As Double 'constant
        Dim sf6dUtility_R2 As Double

        Dim temp As Double

        ' An answer that in_range rejects becomes -1, which later sets that dimension's level to
        ' -1. The Double answer is converted to Integer by the implicit assignment.
        If commonHelper.in_range(ITEMS("PF02"), mResponses("PF02")) Then PimpactResponse = mResponses("PF02") Else PimpactResponse = -1

        If commonHelper.in_range(ITEMS("RP03"), mResponses("RP03")) Then RcmpResponse = mResponses("RP03") Else RcmpResponse = -1

        If commonHelper.in_range(ITEMS("BP02"), mResponses("BP02")) Then BpainResponse = mResponses("BP02") Else BpainResponse = -1

        If commonHelper.in_range(ITEMS("VT02"), mResponses("VT02")) Then VtacteResponse = mResponses("VT02") Else VtacteResponse = -1

        If commonHelper.in_range(ITEMS("SF02"), mResponses("SF02")) Then RsocialResponse = mResponses("SF02") Else RsocialResponse = -1

        If commonHelper.in_range(ITEMS("RE02"), mResponses("RE02")) Then RemotionResponse = mResponses("RE02") Else RemotionResponse = -1

        If commonHelper.in_range(ITEMS("MH04"), mResponses("MH04")) Then MheathResponse = mResponses("MH04") Else MheathResponse = -1

        ' Randomize reseeds from the system timer. When VT02 or MH04 is 3, the same responses can
        ' therefore give a different SF6D_R2 on each call.
        Randomize()
        temp = Rnd()
        ' Collapses six answers to five levels: 1 and 2 stay as they are, 3 becomes 2 or 3 with
        ' equal chance, and 4, 5 and 6 shift down by one. A -1 falls through every case unchanged.
        If VtacteResponse = 3 And temp < 0.5 Then
            VtacteResponse = 2
        ElseIf VtacteResponse = 3 And temp >= 0.5 Then
            VtacteResponse = 3
        Else
            Select Case VtacteResponse
                Case 4
                    VtacteResponse = 3
                Case 5
                    VtacteResponse = 4
                Case 6
                    VtacteResponse = 5
            End Select
        End If

        ' A second, separate draw applies the same collapse to MH04, so the two items are not
        ' forced to the same choice.
        temp = Rnd()
        If MheathResponse = 3 And temp < 0.5 Then
            MheathResponse = 2
        ElseIf MheathResponse = 3 And temp >= 0.5 Then
            MheathResponse = 3
        Else
            Select Case MheathResponse
                Case 4
                    MheathResponse = 3
                Case 5
                    MheathResponse = 4
                Case 6
                    MheathResponse = 5
            End Select
        End If

        'Determine the Maximum Level for Physical_Functioning Dimension

        Select Case PimpactResponse
            ' Reverses PF02: an answer of 1 gives level 3 and an answer of 3 gives level 1.
            ' Anything else, including -1, gives -1.
            Case 1
                PhyLevel = 3
            Case 2
                PhyLevel = 2
            Case 3
                PhyLevel = 1
            Case Else
                PhyLevel = -1

        End Select

        'Determine the Maximum Level for Role_Limitation Dimension
        If ((RcmpResponse = -1) Or (RemotionResponse = -1)) Then
            ' Combines RP03 and RE02: both 2 gives level 1, only RP03 = 1 gives level 2, only RE02
            ' = 1 gives level 3, and both 1 gives level 4.
            SfRoleLevel = -1
        ElseIf ((RcmpResponse = 2) And (RemotionResponse = 2)) Then
            SfRoleLevel = 1
        ElseIf ((RcmpResponse = 1) And (RemotionResponse = 2)) Then
            SfRoleLevel = 2
        ElseIf ((RcmpResponse = 2) And (RemotionResponse = 1)) Then
            SfRoleLevel = 3
        ElseIf ((RcmpResponse = 1) And (RemotionResponse <= 1)) Then
            SfRoleLevel = 4
        End If

        'Determine the Maximum Level for Pain Dimension

        PainLevel = BpainResponse

        'Determine the Maximum Level for Vitality Dimension
        Vitality = VtacteResponse
        'Determine the Maximum Level for Social Functioning Dimension
        Select Case RsocialResponse
            ' Reverses SF02: 5 gives level 1 and 1 gives level 5. Any other value gives -1.
            Case 5
                SfLevel = 1
            Case 4
                SfLevel = 2
            Case 3
                SfLevel = 3
            Case 2
                SfLevel = 4
            Case 1
                SfLevel = 5
            Case Else
                SfLevel = -1
        End Select

        'Determine the Maximum Level for Mental Health Dimension

        Select Case MheathResponse
            ' Applied after the collapse, so an original MH04 of 6 becomes 5 and then level 1.
            ' Worked example: MH04 = 4 becomes 3, which is level 3, with decrement SFMental(2) =
            ' -0.059.
            Case 5
                MentaLevel = 1
            Case 4
                MentaLevel = 2
            Case 3
                MentaLevel = 3
            Case 2
                MentaLevel = 4
            Case 1
                MentaLevel = 5
            Case Else
                MentaLevel = -1
        End Select

        ' Any dimension at its severe levels raises the flag: physical level 3, role 3 or more, or
        ' pain, vitality, social or mental 4 or more. A level of -1 never raises it, because each
        ' test is equality with 3 or a lower bound of 3 or 4.
        If PhyLevel = 3 Or SfRoleLevel >= 3 Or PainLevel >= 4 _
            Or Vitality >= 4 Or SfLevel >= 4 Or MentaLevel >= 4 Then
            Sf6dMaxLevel = 1 'has problem
        Else
            Sf6dMaxLevel = 0 'is good  max level can be calculated
        End If

        If PhyLevel = -1 Or SfRoleLevel = -1 Or PainLevel = -1 Or Vitality = -1 _
            Or SfLevel = -1 Or MentaLevel = -1 Then
            ' One unusable dimension voids the whole index, even when the other five are valid.
            sf6dUtility_R2 = -1
        Else
            If Sf6dMaxLevel = 0 Then
                Gtr_R2 = 0
            ElseIf Sf6dMaxLevel = 1 Then
                Gtr_R2 = -0.077
            End If
            ' Worked example: PF02 = 3, RP03 = 2, RE02 = 2, BP02 = 1, VT02 = 1 and SF02 = 5 give
            ' level 1 everywhere and add 0. MH04 = 1 gives mental level 5, which adds -0.134 and
            ' raises the flag for -0.077, so the result is 1 - 0.134 - 0.077 = 0.789.
            sf6dUtility_R2 = 1 + UTILITY_R2("SFPhys")(PhyLevel - 1) + _
                UTILITY_R2("SFRole")(SfRoleLevel - 1) + UTILITY_R2("SFPain")(PainLevel - 1) + _
                UTILITY_R2("SFVital")(Vitality - 1) + UTILITY_R2("SFSocial")(SfLevel - 1) + _
                UTILITY_R2("SFMental")(MentaLevel - 1) + Gtr_R2
        End If

        Return sf6dUtility_R2

    End Function


    ''' <summary>
    ''' Fills ITEMS and UTILITY_R2, then applies the defaults: norms 1 through its setter,
    ''' estim_rule 1 by writing the field directly, and clear so results starts with -1 values.
    ''' </summary>
    Public Sub New()
        'GH01
        ITEMS.Add("GH01", {"", "GH1_4", "GH1_3", "GH1_2", "GH1_1"})
        'PF02
        ITEMS.Add("PF02", {"PF02_1", "PF02_2", ""})
        'PF04
        ITEMS.Add("PF04", {"PF04_1", "PF04_2", ""})
        'RP02
        ITEMS.Add("RP02", {"RP2_1", ""})
        'RP03
        ITEMS.Add("RP03", {"RP3_1", ""})
        'RE02
        ITEMS.Add("RE02", {"RE2_1", ""})
        'RE03
        ITEMS.Add("RE03", {"RE3_1", ""})
        'MH03
        ITEMS.Add("MH03", {"", "MH3_5", "MH3_4", "MH3_3", "MH3_2", "MH3_1"})
        'MH04
        ITEMS.Add("MH04", {"MH4_1", "MH4_2", "MH4_3", "MH4_4", "MH4_5", ""})
        'BP02
        ITEMS.Add("BP02", {"", "BP2_4", "BP2_3", "BP2_2", "BP2_1"})
        'VT02
        ITEMS.Add("VT02", {"", "VT2_5", "VT2_4", "VT2_3", "VT2_2", "VT2_1"})
        'SF02
        ITEMS.Add("SF02", {"SF2_1", "SF2_2", "SF2_3", "SF2_4", ""})

        ' Each table has one entry per level that the mapping code can produce: 3 for physical, 4
        ' for role and 5 for the other dimensions.
        Dim SFPhys() As Double = {0, 0, -0.045}
        UTILITY_R2.Add("SFPhys", SFPhys)

        Dim SFRole() As Double = {0, -0.063, -0.063, -0.063}
        UTILITY_R2.Add("SFRole", SFRole)

        Dim SFSocial() As Double = {0, -0.063, -0.066, -0.081, -0.093}
        UTILITY_R2.Add("SFSocial", SFSocial)

        Dim SFPain() As Double = {0, 0, -0.042, -0.077, -0.137}
        UTILITY_R2.Add("SFPain", SFPain)

        Dim SFVital() As Double = {0, -0.078, -0.078, -0.078, -0.106}
        UTILITY_R2.Add("SFVital", SFVital)

        Dim SFMental() As Double = {0, -0.059, -0.059, -0.113, -0.134}
        UTILITY_R2.Add("SFMental", SFMental)

        ' Assigning through the property rather than the field is what sets pcs_intercept and
        ' mcs_intercept.
        Me.norms = 1
        Me.mMdeRule = 1

        ' results holds -1 for all three keys before the first score call.
        Me.clear()

    End Sub

End Class
