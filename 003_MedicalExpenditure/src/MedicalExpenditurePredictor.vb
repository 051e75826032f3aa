' Predicts a monthly medical expenditure from a physical and mental summary score, age and gender,
' using a log-linear model. SetResponses stores the four inputs.
' CalculateMonthlyMedicalExpenditure then checks them, turns gender and age into 0/1 indicator
' fields plus gender-by-age products, sums the weighted terms and exponentiates. Results and
' status flags are read back through the read-only properties, and stored values start as
' sentinels, so calculation yields CANNOT_COMPUTE until valid responses are set.
Option Strict On
Option Explicit On 


Public Class MedicalExpenditurePredictor
	Implements iMedicalExpenditurePredictor
	''' <summary>
	''' Sentinel stored as the expenditure whenever scoring is not possible.
	''' </summary>
	Const CANNOT_COMPUTE As Double = -32767
	''' <summary>
	''' Marks an unset or rejected score or age, so an input exactly equal to -1 is treated as
	''' absent.
	''' </summary>
	Const ITEM_INVALID As Double = -1
	Const ITEM_MISSING As String = ""
	''' <summary>
	''' Intercept on the log scale; each weight below is added only when its indicator is 1, or is
	''' scaled by the score for PCS and MCS.
	''' </summary>
	Const EXPENDITURE_COEFFICIENT As Double = 7.78
	Const MALE_WEIGHT As Double = -.571
	Const AGE30_39_WEIGHT As Double = .299
	Const AGE40_49_WEIGHT As Double = .183
	Const AGE50_64_WEIGHT As Double = .561
	Const AGE65_WEIGHT As Double = .579
	Const MALE_AGE30_39_WEIGHT As Double = -.181
	Const MALE_AGE40_49_WEIGHT As Double = .372
	Const MALE_AGE50_64_WEIGHT As Double = .683
	Const MALE_AGE65_WEIGHT As Double = 1.172
	Const PCS_WEIGHT As Double = -.045
	Const MCS_WEIGHT As Double = -.012
	Private pdPCSScore As Double
	Private pdMCSScore As Double
	Private pdMedicalExpenditure As Double
	Private piAge As Integer
	Private psGender As String
	Private piAge30_39 As Integer
	Private piAge40_49 As Integer
	Private piAge50_64 As Integer
	Private piAge65 As Integer
	Private piMale As Integer
	Private piMale_Age30_39 As Integer
	Private piMale_Age40_49 As Integer
	Private piMale_Age50_64 As Integer
	Private piMale_Age65 As Integer
	Private pbExpenditureCalculated As Boolean
	Private pbResponsesSet As Boolean
	ReadOnly Property Age() As Integer Implements iMedicalExpenditurePredictor.Age
		Get
			Age = piAge
		End Get
	End Property
	ReadOnly Property PCS() As Double Implements iMedicalExpenditurePredictor.PCS
		Get
			PCS = pdPCSScore
		End Get
	End Property
	ReadOnly Property MCS() As Double Implements iMedicalExpenditurePredictor.MCS
		Get
			MCS = pdMCSScore
		End Get
	End Property
	ReadOnly Property MedicalExpenditure() As Double Implements iMedicalExpenditurePredictor.MedicalExpenditure
		Get
			MedicalExpenditure = pdMedicalExpenditure
		End Get
	End Property
	Public ReadOnly Property ResponsesSet() As Boolean Implements iMedicalExpenditurePredictor.ResponsesSet
		Get
			ResponsesSet = pbResponsesSet
		End Get
	End Property
	ReadOnly Property ExpenditureCalculated() As Boolean Implements iMedicalExpenditurePredictor.ExpenditureCalculated
		Get
			ExpenditureCalculated = pbExpenditureCalculated
		End Get
	End Property
	ReadOnly Property Gender() As String Implements iMedicalExpenditurePredictor.Gender
		Get
			Gender = psGender
		End Get
	End Property

	''' <summary>
	''' Sentinel defaults make bCanScore fail until SetResponses supplies all four values.
	''' </summary>
	Public Sub New()
		pbExpenditureCalculated = False
		pbResponsesSet = False
		pdPCSScore = ITEM_INVALID
		pdMCSScore = ITEM_INVALID
		piAge = CInt(ITEM_INVALID)
		psGender = ITEM_MISSING
		piAge30_39 = 0
		piAge40_49 = 0
		piAge50_64 = 0
		piAge65 = 0
		piMale = 0
		pdMedicalExpenditure = CANNOT_COMPUTE
		pbExpenditureCalculated = False
		pbResponsesSet = False
	End Sub

	''' <summary>
	''' Example: a female aged 45 with PCS 50 and MCS 50 gives 7.78 + 0.183 - 2.25 - 0.6 = 5.113,
	''' and exp(5.113) is about 166.2. On failure the result is reset to CANNOT_COMPUTE, so an
	''' earlier estimate does not remain.
	''' </summary>
	Public Sub CalculateMonthlyMedicalExpenditure() Implements iMedicalExpenditurePredictor.CalculateMonthlyMedicalExpenditure
		Dim ldTotalExpenditureLog As Double
		If bCanScore() Then
			' Order matters: the interaction products read piMale and the age indicators, so both
			' must be set first.
			SetMaleBoolean()
			SetAgeCategories()
			SetAgeGenderInteractions()
			ldTotalExpenditureLog = EXPENDITURE_COEFFICIENT + piMale * MALE_WEIGHT + piAge30_39 * AGE30_39_WEIGHT + piAge40_49 * AGE40_49_WEIGHT + piAge50_64 *  _
			 AGE50_64_WEIGHT + piAge65 * AGE65_WEIGHT + piMale_Age30_39 * MALE_AGE30_39_WEIGHT + piMale_Age40_49 * MALE_AGE40_49_WEIGHT + piMale_Age50_64 *  _
			 MALE_AGE50_64_WEIGHT + piMale_Age65 * MALE_AGE65_WEIGHT + pdPCSScore * PCS_WEIGHT + pdMCSScore * MCS_WEIGHT
			pdMedicalExpenditure = Math.Exp(ldTotalExpenditureLog)
			pbExpenditureCalculated = True
		Else
			pdMedicalExpenditure = CANNOT_COMPUTE
			pbExpenditureCalculated = False
		End If
	End Sub

	''' <summary>
	''' All four inputs must be non-sentinel, otherwise only the flag is cleared and the previously
	''' stored values stay. Gender is not checked for M or F here; that check happens at calculation
	''' time.
	''' </summary>
	Public Sub SetResponses(ByVal pdPCS As Double, ByVal pdMCS As Double, ByVal piAgeValue As Integer, ByVal psGenderValue As String) Implements iMedicalExpenditurePredictor.SetResponses
		If pdPCS <> ITEM_INVALID And pdMCS <> ITEM_INVALID And piAgeValue <> ITEM_INVALID And psGenderValue <> ITEM_MISSING Then
			pdPCSScore = pdPCS
			pdMCSScore = pdMCS
			piAge = piAgeValue
			psGender = psGenderValue
			pbResponsesSet = True
		Else
			pbResponsesSet = False
		End If
	End Sub
	''' <summary>
	''' At most one indicator is set, and ages under 30 leave all four at zero as the baseline. For
	''' example, 64 falls in 50_64 and 65 falls in 65.
	''' </summary>
	Private Sub SetAgeCategories()
		piAge30_39 = 0
		piAge40_49 = 0
		piAge50_64 = 0
		piAge65 = 0
		If piAge >= 30 And piAge < 40 Then piAge30_39 = 1
		If piAge >= 40 And piAge < 50 Then piAge40_49 = 1
		If piAge >= 50 And piAge < 65 Then piAge50_64 = 1
		If piAge >= 65 Then piAge65 = 1
	End Sub
	''' <summary>
	''' Each product is 1 only for a male in that age band, which adds the male-specific adjustment
	''' on top of the separate male and age terms.
	''' </summary>
	Private Sub SetAgeGenderInteractions()
		piMale_Age30_39 = piMale * piAge30_39
		piMale_Age40_49 = piMale * piAge40_49
		piMale_Age50_64 = piMale * piAge50_64
		piMale_Age65 = piMale * piAge65
	End Sub

	''' <summary>
	''' The comparison ignores case, and the -1 branch is not reached during calculation because
	''' bCanScore already requires M or F.
	''' </summary>
	Private Sub SetMaleBoolean()
		Dim lsGender As String
		lsGender = UCase(psGender)
		If lsGender = "M" Then
			piMale = 1
		ElseIf lsGender = "F" Then
			piMale = 0
		Else
			piMale = CInt(ITEM_INVALID)
		End If
	End Sub

	Private Function CheckGender() As Boolean
		If UCase(psGender) = "M" Or UCase(psGender) = "F" Then
			CheckGender = True
		Else
			CheckGender = False
		End If
	End Function

	''' <summary>
	''' Decides from the stored fields rather than pbResponsesSet, so it uses whatever values were
	''' last accepted.
	''' </summary>
	Private Function bCanScore() As Boolean
		If pdPCSScore = ITEM_INVALID Or pdMCSScore = ITEM_INVALID Or piAge = ITEM_INVALID Or psGender = ITEM_MISSING Or Not CheckGender() Then
			bCanScore = False
		Else
			bCanScore = True
		End If
	End Function
End Class
