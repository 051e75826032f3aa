''' <summary>
''' Holds five raw questionnaire answers and turns them into one score from 0 to 10. A caller first
''' passes the answers to SetResponses and then calls ScoreItems. ScoreItems checks every answer
''' with CanScoreItem, maps each one through RecodeCOPDItem to 0, 1 or 2, and adds them into
''' COPD_Score. Scored becomes True only after a total between 0 and 10 is reached. If any answer
''' fails its check, ScoreItems changes nothing.
''' </summary>
Public Class COPD

	''' <summary>
	''' Raw answers as passed to SetResponses; -1 means no answer has been stored yet.
	''' </summary>
	Private pShortOfBreathResponse As Integer = -1
	Private pCoughMucusResponse As Integer = -1
	Private pDoLessDueToBreathingResponse As Integer = -1
	Private pSmokeAtleast100Response As Integer = -1
	Private pAgeRangeResponse As Integer = -1

	''' <summary>
	''' Points per item from RecodeCOPDItem, each 0 to 2 after a successful ScoreItems; they are not
	''' exposed by any property.
	''' </summary>
	Private pShortOfBreathResponseRecoded As Integer = -1
	Private pCoughMucusResponseRecoded As Integer = -1
	Private pDoLessDueToBreathingResponseRecoded As Integer = -1
	Private pSmokeAtleast100ResponseRecoded As Integer = -1
	Private pAgeRangeResponseRecoded As Integer = -1

	''' <summary>
	''' Sum of the five recoded items; it stays -1 until ScoreItems runs with all five answers
	''' valid.
	''' </summary>
	Private pCOPDScore As Integer = -1
	Private pScored As Boolean = False
	Private pResponsesSet As Boolean = False

	Public ReadOnly Property ShortOfBreathResponse() As Integer
		Get
			Return pShortOfBreathResponse
		End Get
	End Property

	Public ReadOnly Property CoughMucusResponse() As Integer
		Get
			Return pCoughMucusResponse
		End Get
	End Property

	Public ReadOnly Property DoLessDueToBreathingResponse() As Integer
		Get
			Return pDoLessDueToBreathingResponse
		End Get
	End Property

	Public ReadOnly Property SmokeAtleast100Response() As Integer
		Get
			Return pSmokeAtleast100Response
		End Get
	End Property

	Public ReadOnly Property AgeRangeResponse() As Integer
		Get
			Return pAgeRangeResponse
		End Get
	End Property

	Public ReadOnly Property Scored() As Boolean
		Get
			Return pScored
		End Get
	End Property

	Public ReadOnly Property ResponsesSet() As Boolean
		Get
			Return pResponsesSet
		End Get
	End Property

	Public ReadOnly Property COPD_Score() As Integer
		Get
			Return pCOPDScore
		End Get
	End Property

	''' <summary>
	''' Stores the answers without checking them, so out-of-range values are accepted here and only
	''' stop scoring later in ScoreItems.
	''' </summary>
	Public Sub SetResponses(ByVal ShortOfBreath As Integer, ByVal CoughMucus As Integer, ByVal DoLessDueToBreathing As Integer, ByVal SmokeAtleast100 As Integer, ByVal AgeRange As Integer)
		pShortOfBreathResponse = ShortOfBreath
		pCoughMucusResponse = CoughMucus
		pDoLessDueToBreathingResponse = DoLessDueToBreathing
		pSmokeAtleast100Response = SmokeAtleast100
		pAgeRangeResponse = AgeRange

		pResponsesSet = True
	End Sub

	Public Sub ScoreItems()
		If pResponsesSet Then
			' All five answers must pass before any recoding happens, so one bad answer leaves the
			' recoded fields, the score and Scored untouched. Plain And evaluates every check even
			' after one fails.
			If CanScoreItem("ShortOfBreath", pShortOfBreathResponse) And CanScoreItem("CoughMucus", pCoughMucusResponse) And CanScoreItem("DoLessDueToBreathing", pDoLessDueToBreathingResponse) And CanScoreItem("SmokeAtleast100", pSmokeAtleast100Response) And CanScoreItem("AgeRange", pAgeRangeResponse) Then
				pShortOfBreathResponseRecoded = RecodeCOPDItem("ShortOfBreath", pShortOfBreathResponse)
				pCoughMucusResponseRecoded = RecodeCOPDItem("CoughMucus", pCoughMucusResponse)
				pDoLessDueToBreathingResponseRecoded = RecodeCOPDItem("DoLessDueToBreathing", pDoLessDueToBreathingResponse)
				pSmokeAtleast100ResponseRecoded = RecodeCOPDItem("SmokeAtleast100", pSmokeAtleast100Response)
				pAgeRangeResponseRecoded = RecodeCOPDItem("AgeRange", pAgeRangeResponse)

				' Example: answers 3, 5, 4, 2, 3 recode to 1, 2, 1, 2, 2, giving a score of 8.
				pCOPDScore = pShortOfBreathResponseRecoded + pCoughMucusResponseRecoded + pDoLessDueToBreathingResponseRecoded + pSmokeAtleast100ResponseRecoded + pAgeRangeResponseRecoded

				' Each item adds 0 to 2, so five items keep a valid total inside 0 to 10.
				If pCOPDScore < 0 Or pCOPDScore > 10 Then
					pScored = False
				Else
					pScored = True
				End If
			End If
		End If
	End Sub

	Private Function RecodeCOPDItem(ByVal itemName As String, ByVal pdRawScore As Integer) As Integer
		' -999 is returned for an unknown item name or a value that no branch covers; ScoreItems
		' calls this only after CanScoreItem has accepted the value.
		Dim iScore As Integer = -999

		' Item names are compared in upper case, so the caller's casing does not matter.
		Select Case UCase(itemName)
			Case "SHORTOFBREATH"
				If pdRawScore > 0 And pdRawScore <= 2 Then
					iScore = 0
				ElseIf pdRawScore = 3 Then
					iScore = 1
				ElseIf pdRawScore > 3 And pdRawScore <= 5 Then
					iScore = 2
				End If
			Case "COUGHMUCUS"
				If pdRawScore > 0 And pdRawScore <= 2 Then
					iScore = 0
				ElseIf pdRawScore > 2 And pdRawScore <= 4 Then
					iScore = 1
				ElseIf pdRawScore = 5 Then
					iScore = 2
				End If
			Case "DOLESSDUETOBREATHING"
				If pdRawScore > 0 And pdRawScore <= 3 Then
					iScore = 0
				ElseIf pdRawScore = 4 Then
					iScore = 1
				ElseIf pdRawScore = 5 Then
					iScore = 2
				End If
			' Answers 1 and 3 both give 0 and only answer 2 gives points, so this item scores
			' either 0 or 2.
			Case "SMOKEATLEAST100"
				If pdRawScore = 1 Then
					iScore = 0
				ElseIf pdRawScore = 2 Then
					iScore = 2
				ElseIf pdRawScore = 3 Then
					iScore = 0
				End If
			' Answers 3 and 4 both give the top 2 points.
			Case "AGERANGE"
				If pdRawScore = 1 Then
					iScore = 0
				ElseIf pdRawScore = 2 Then
					iScore = 1
				ElseIf pdRawScore = 3 Then
					iScore = 2
				ElseIf pdRawScore = 4 Then
					iScore = 2
				End If
		End Select

		Return iScore
	End Function

	''' <summary>
	''' Accepts 1 to 5 for the three symptom items, 1 to 3 for the smoking item and 1 to 4 for the
	''' age range; any other item name is rejected.
	''' </summary>
	Private Function CanScoreItem(ByVal itemName As String, ByVal pdRawScore As Integer) As Boolean
		Select Case UCase(itemName)
			Case "SHORTOFBREATH", "COUGHMUCUS", "DOLESSDUETOBREATHING"
				If pdRawScore > 0 And pdRawScore <= 5 Then
					Return True
				Else
					Return False
				End If
			Case "SMOKEATLEAST100"
				If pdRawScore > 0 And pdRawScore <= 3 Then
					Return True
				Else
					Return False
				End If
			Case "AGERANGE"
				If pdRawScore > 0 And pdRawScore <= 4 Then
					Return True
				Else
					Return False
				End If
			Case Else
				Return False
		End Select
	End Function

End Class
