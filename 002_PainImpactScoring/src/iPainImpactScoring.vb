''' <summary>
''' Defines a six-item pain scoring object. Callers set the raw answers with SetResponses, run
''' ScoreItems, then read the per-item raw and recoded values, the summed and weighted scores, and
''' two status flags. The read-only properties only report state; SetResponses and ScoreItems are
''' the members that change it.
''' </summary>
Public Interface iPainImpactScoring

    ReadOnly Property FPain1_Response() As Integer

    ReadOnly Property FPain2_Response() As Integer

    ReadOnly Property FPain3_Response() As Integer

    ReadOnly Property FPain4_Response() As Integer

    ReadOnly Property FPain5_Response() As Integer

    ReadOnly Property FPain6_Response() As Integer

    ReadOnly Property FPain1_Recoded() As Double

    ReadOnly Property FPain2_Recoded() As Double

    ReadOnly Property FPain3_Recoded() As Double

    ReadOnly Property FPain4_Recoded() As Double

    ReadOnly Property FPain5_Recoded() As Double

    ReadOnly Property FPain6_Recoded() As Double

    ReadOnly Property PainImpactSumScore() As Double

    ReadOnly Property PainImpactWMLScore() As Double

    ReadOnly Property Scored() As Boolean

    ReadOnly Property ResponsesSet() As Boolean

    Sub SetResponses(ByVal piFPain1 As Integer, _
              ByVal piFPain2 As Integer, _
              ByVal piFPain3 As Integer, _
              ByVal piFPain4 As Integer, _
              ByVal piFPain5 As Integer, _
              ByVal piFPain6 As Integer)

    Sub ScoreItems()

End Interface
