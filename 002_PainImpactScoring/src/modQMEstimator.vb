''' <summary>
''' Declares the native weighted maximum likelihood estimator that the scoring class calls with its
''' item arrays.
''' </summary>
Friend Module modQMEstimator

    Declare Function wml_estimate Lib "qmestim2.dll" (ByVal fAX As Double, ByVal fBX As Double, ByVal fCX As Double, ByVal iPrevRespCat() As Integer, ByVal iNumRespCats() As Integer, ByVal fSlopes() As Double, ByVal fThresholds() As Double, ByVal iNItems As Integer) As Double

End Module
