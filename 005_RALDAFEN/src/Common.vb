' Shared constants, enumerations and helper routines used in scoring. Named negative codes
' represent missing (-1) and out-of-range (-2) values. The mental-health helpers use -1 both as
' the missing-item value in a response dictionary and as their own failure result.
' CalculateMHEnhancedScore runs an SF36v2 scorer over a set of responses, reads its MH result and
' passes it to MHEnhancedScore, which looks it up in a fixed table. The remaining routines work on
' their own: an in-place quicksort, a min/max scan, a position test and a piecewise-linear
' interpolation in wml2pf.
Option Explicit On

Imports System.Math

Public Class Common


	''' <summary>
	''' CalculateMHEnhancedScore compares the scorer's MH result with QM_MISSING, and
	''' MHEnhancedScore treats this value as a case with no table entry.
	''' </summary>
	Public Const QM_MISSING As Integer = -1
	Public Const QM_OUT_OF_RANGE As Integer = -2

	Public Const QM_FOOFACTOR As Integer = 1

#Region "DQE Messages"

	''' <summary>
	''' Each message ends with a space, so further text can be appended directly.
	''' </summary>
	Public Const DQE_SATISFACTORY_MSG As String = "Data Quality Indicators appear to be satisfactory. "
	Public Const DQE_BASIC_WARNING_MSG As String = "Warning: Data Quality Indicators suggest potential problems with your data.  To view a complete summary of the Data Quality Evaluation you must have access to DraleTra's Data Quality Evaluator (SF-DQE) module. For more information on or to purchase this module, go to <a href='http://www.draletra.com/'>www.DraleTra.com</a>. "
	Public Const DQE_FULL_WARNING_MSG As String = "Warning: Data Quality Indicators suggest potential problems with your data.  Review this Data Quality Evaluation Report and check your data before rescoring. "

	' *** RESCORE RULES SCHEMA - MAX-DIFF / MAX-SUM RULES ***
	'Recall Period Rules
	Public Enum QM_RECALL_PERIODS
		''' <summary>
		''' Enum members are numbered from 0, so a plain 0 elsewhere stands for the first member.
		''' </summary>
		FOUR_WEEKS
		ONE_WEEK
		ONE_DAY
	End Enum

	'Estimation Imputation Rules
	Public Enum QM_MDE_RULES
		NO_ESTIM
		one_item
		half_scale
	End Enum
#End Region


	'This Sub recursively sorts the values of an n x 1 array of type Double
	Public Sub QuickSortDoubles(ByRef vArray() As Double, ByVal inLow As Integer, ByVal inHi As Integer)
		Dim pivot As Double
		Dim tmpSwap As Double
		Dim tmpLow As Integer
		Dim tmpHi As Integer

		tmpLow = inLow
		tmpHi = inHi

		' The middle element is used as the pivot. CInt rounds halves to even, so for inLow=0 and
		' inHi=3 the index is 2, and the index always stays within the subrange.
		pivot = vArray(CInt((inLow + inHi) / 2))

		Do While (tmpLow <= tmpHi)

			' Comparing against inHi here and inLow in the next loop keeps both scans inside the
			' subrange, even when no element meets the pivot test.
			Do While ((vArray(tmpLow) < pivot) And (tmpLow < inHi))

				tmpLow = tmpLow + 1

			Loop

			Do While ((pivot < vArray(tmpHi)) And (tmpHi > inLow))

				tmpHi = tmpHi - 1

			Loop


			' Swapping and then stepping past both positions keeps values at or below the pivot on
			' the left and values at or above it on the right.
			If (tmpLow <= tmpHi) Then

				tmpSwap = vArray(tmpLow)
				vArray(tmpLow) = vArray(tmpHi)
				vArray(tmpHi) = tmpSwap

				tmpLow = tmpLow + 1
				tmpHi = tmpHi - 1

			End If

		Loop

		' Each side is sorted recursively, and a side of one element stops the recursion.
		If (inLow < tmpHi) Then QuickSortDoubles(vArray, inLow, tmpHi)
		If (tmpLow < inHi) Then QuickSortDoubles(vArray, tmpLow, inHi)

	End Sub

	Public Enum QM_NORM_ELEMENTS
		mean
		stddev
	End Enum

	Public Enum QM_WEIGHT_ELEMENTS
		PCS
		MCS
	End Enum

	Public Enum QM_SF36_ALT_COMPONENT_RULES
		ALT_CS_NONE
		ALT_CS_OBLIQUE
	End Enum

	Public Enum QM_NORM_YEARS
		NINETY
		NINETY_EIGHT
		OUGHT_NINE
	End Enum

	''' <summary>
	''' Returns True when val matches the text of one of the positions 1 to UBound(arr)+1. Only the
	''' array's size is used, never its contents. For a three-element array, "2" matches and "4"
	''' does not.
	''' </summary>
	Public Function in_range(ByRef arr As Object, ByVal val As Object) As Boolean

		Dim tmp_bool As Boolean = False
		Dim cnt As Integer

		For cnt = 1 To UBound(arr) + 1

			If (val = CStr(cnt)) Then

				tmp_bool = True

				Exit For

			End If

		Next

		Return tmp_bool

	End Function

	Public Sub min_and_max(ByRef arr As Object, ByRef min As Double, ByRef max As Double)

		Dim itm As Object
		Dim minUnset As Boolean = (min = 0)
		Dim maxUnset As Boolean = (max = 0)

		' Each element is compared late-bound, and the results reach the caller through the ByRef
		' min and max.
		For Each itm In arr

			' A starting min or max of zero counts as not yet set, so passing 0 starts from the
			' first item.
			If (minUnset Or itm < min) Then min = itm : minUnset = False

			If (maxUnset Or itm > max) Then max = itm : maxUnset = False

		Next

	End Sub

	Public Function wml2pf(ByVal wml As Double) As Double
		'Convert WML to Probability Factor indicating the probability that an individual in the
		'reference population has a more favorable (higher) preference-based score, conditional
		'on the WML of the respondent.

		Dim i As Integer

		Dim tblWandP(0 To 21) As Double
		tblWandP(0) = -7.821
		tblWandP(1) = -6.56
		tblWandP(2) = -5.887
		tblWandP(3) = -5.386
		tblWandP(4) = -4.966
		tblWandP(5) = -4.592
		tblWandP(6) = -4.246
		tblWandP(7) = -3.918
		tblWandP(8) = -3.601
		tblWandP(9) = -3.291
		tblWandP(10) = -2.984
		tblWandP(11) = -2.676
		tblWandP(12) = -2.362
		tblWandP(13) = -2.038
		tblWandP(14) = -1.696
		tblWandP(15) = -1.329
		tblWandP(16) = -0.921
		tblWandP(17) = -0.446
		tblWandP(18) = 0.161
		tblWandP(19) = 1.07
		tblWandP(20) = 2.721
		tblWandP(21) = 9.0

		' The table values rise strictly, so at most one interval (tblWandP(i), tblWandP(i+1)]
		' holds wml. The interval is mapped linearly onto 5 output units starting at i*5, so
		' outputs run above 0 up to 105. Example: -3.1 lies in interval 9 and gives
		' ((-3.1+3.291)/0.307)*5+45, about 48.1. An input at or below -7.821 or above 9.0 never
		' assigns the result, so the function returns 0.
		For i = 0 To 20
			If (wml > tblWandP(i) And wml <= tblWandP(i + 1)) Then
				wml2pf = ((wml - tblWandP(i)) / (tblWandP(i + 1) - tblWandP(i))) * 5 + (i * 5)
			End If
		Next i

	End Function

	''' <summary>
	''' Returns True as soon as any of MH01 to MH05 is present with the value -1; keys that are
	''' absent do not count as missing.
	''' </summary>
	Public Function IsMHMissingFlag(ByVal dicResponses As Dictionary(Of String, Double)) As Boolean
		Dim bReturn As Boolean = False

		Dim aryMHItems() As String = New String() {"MH01", "MH02", "MH03", "MH04", "MH05"}
		Dim sItem As String
		For Each sItem In aryMHItems
			If dicResponses.ContainsKey(sItem) Then
				If dicResponses(sItem) = -1 Then
					bReturn = True
					Exit For
				End If
			End If
		Next

		Return bReturn
	End Function

	Public Function IsMHAllItemsMissingFlag(ByVal dicResponses As Dictionary(Of String, Double)) As Boolean
		Dim bReturn As Boolean = False
		Dim iMissingMHItems As Integer = 0

		Dim aryMHItems() As String = New String() {"MH01", "MH02", "MH03", "MH04", "MH05"}
		Dim sItem As String
		For Each sItem In aryMHItems
			If dicResponses.ContainsKey(sItem) Then
				If dicResponses(sItem) = -1 Then
					iMissingMHItems = iMissingMHItems + 1
				End If
			End If
		Next

		' All five keys must be present and equal to -1, so a dictionary that lacks any MH key
		' returns False.
		If iMissingMHItems = 5 Then bReturn = True

		Return bReturn
	End Function

	''' <summary>
	''' Returns -1 when scoring throws, when the MH result equals QM_MISSING, or when
	''' MHEnhancedScore throws.
	''' </summary>
	Public Function CalculateMHEnhancedScore(ByRef dicResponses As Dictionary(Of String, Double)) As Double
		Dim dReturn As Double = -1
		Dim dMHScore As Double
		Dim dicFinalResponses As New Dictionary(Of String, Double)
		Dim dicResults As New Dictionary(Of String, Double)
		Dim sf36 As New SF36v2

		dicFinalResponses = dicResponses

		With sf36
			.Clear()
			.estim_rule = 0
			.recall_period = 0
			.calc_mhenhanced = False
			.responses = dicFinalResponses
		End With

		Try
			sf36.score()
		Catch ex As Exception
			Return -1
		End Try

		dicResults = sf36.results

		' If the results have no MH entry, dMHScore keeps its default value of 0 and is looked up
		' as 0.
		If dicResults.ContainsKey("MH") Then dMHScore = dicResults("MH")

		dicResults = Nothing

		If dMHScore <> QM_MISSING Then
			Try
				dReturn = MHEnhancedScore(dMHScore)
			Catch ex As Exception

			End Try
		End If

		Return dReturn
	End Function

	Public Function MHEnhancedScore(ByVal MHScore As Double) As Double
		Dim dReturn As Double = -1

		' CInt rounds halves to even, and only multiples of 5 from 0 to 100 have entries; any
		' other value, including QM_MISSING, returns -1. Example: 49.6 rounds to 50 and gives
		' 15.124, while 52 gives -1.
		Select Case CInt(MHScore)
			Case QM_MISSING
			Case 0
				dReturn = 42.049
			Case 5
				dReturn = 37.896
			Case 10
				dReturn = 34.309
			Case 15
				dReturn = 31.12
			Case 20
				dReturn = 28.251
			Case 25
				dReturn = 25.643
			Case 30
				dReturn = 23.245
			Case 35
				dReturn = 21.018
			Case 40
				dReturn = 18.938
			Case 45
				dReturn = 16.98
			Case 50
				dReturn = 15.124
			Case 55
				dReturn = 13.351
			Case 60
				dReturn = 11.639
			Case 65
				dReturn = 9.97
			Case 70
				dReturn = 8.349
			Case 75
				dReturn = 6.735
			Case 80
				dReturn = 5.108
			Case 85
				dReturn = 3.475
			Case 90
				dReturn = 1.883
			Case 95
				dReturn = 0.549
			Case 100
				dReturn = 0.0
		End Select

		Return dReturn
	End Function

End Class
