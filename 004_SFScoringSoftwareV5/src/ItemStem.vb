''' <summary>
''' Plain holder pairing a stem number with its text; an Item points to one through its ItemStem
''' property.
''' </summary>
Public Class ItemStem
    Private iNumber As Integer
    Private sStemText As String

    Public Property Number() As Integer
        Get
            Return iNumber
        End Get
        Set(ByVal Value As Integer)
            iNumber = Value
        End Set
    End Property

    Public Property StemText() As String
        Get
            Return sStemText
        End Get
        Set(ByVal Value As String)
            sStemText = Value
        End Set
    End Property
End Class
