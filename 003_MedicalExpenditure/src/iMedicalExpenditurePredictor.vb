' Declares the predictor contract: callers pass PCS, MCS, age and gender to SetResponses, call
' CalculateMonthlyMedicalExpenditure, then read MedicalExpenditure, checking ResponsesSet and
' ExpenditureCalculated for success.
Option Strict On
Option Explicit On 

Public Interface iMedicalExpenditurePredictor
	ReadOnly Property PCS() As Double
	ReadOnly Property MCS() As Double
	ReadOnly Property Age() As Integer
	ReadOnly Property Gender() As String
	ReadOnly Property ResponsesSet() As Boolean
	ReadOnly Property MedicalExpenditure() As Double
	ReadOnly Property ExpenditureCalculated() As Boolean
	Sub SetResponses(ByVal pdPCS As Double, ByVal pMCS As Double, ByVal piAge As Integer, ByVal psGender As String)
	Sub CalculateMonthlyMedicalExpenditure()
End Interface
