''' <summary>
''' Wraps a native routine from qmestim2.dll that returns a Double estimate computed from per-item
''' response categories, slopes and thresholds. pf_wml forwards the caller's arrays together with
''' three fixed values.
''' </summary>
Public Class QMEstimator
    Declare Function wml_estimate Lib "qmestim2.dll" (ByVal fAX As Double, _
                                                      ByVal fBX As Double, _
                                                      ByVal fCX As Double, _
                                                      ByRef iPrevRespCat As Integer, _
                                                      ByRef iNumRespCats As Integer, _
                                                      ByRef fSlopes As Double, _
                                                      ByRef fThresholds As Double, _
                                                      ByVal iNItems As Integer) As Double

    Public Function pf_wml(ByRef iPrevRespCat() As Integer, _
                            ByRef iNumRespCats() As Integer, _
                            ByRef fSlopes() As Double, _
                            ByRef fThresholds() As Double, _
                            ByVal iNItems As Integer) As Double

        Dim ml As Double
        ' Passing element 0 of each array ByRef gives the native code the location of the array's
        ' data. Every array must therefore be non-empty, or indexing element 0 throws before the
        ' call.
        ml = wml_estimate(-10.0, 10.0, 0.0, iPrevRespCat(0), iNumRespCats(0), _
                          fSlopes(0), fThresholds(0), iNItems)
        pf_wml = ml
    End Function

End Class
