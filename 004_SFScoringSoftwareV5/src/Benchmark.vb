''' <summary>
''' Holds one benchmark record: an ID, a name, a scale, a category, an age range and a mean value.
''' Each property reads and writes its own private backing field directly, without validation or
''' conversion, so a caller gets back exactly what it stored.
''' </summary>
Public Class Benchmark

    Private iBenchmarkID As Integer
    Public Property BenchmarkID() As Integer
        Get
            Return iBenchmarkID
        End Get
        Set(ByVal value As Integer)
            iBenchmarkID = value
        End Set
    End Property

    Private sBenchmarkName As String
    Public Property BenchmarkName() As String
        Get
            Return sBenchmarkName
        End Get
        Set(ByVal value As String)
            sBenchmarkName = value
        End Set
    End Property

    ''' <summary>
    ''' Scale and Category are free strings that stay Nothing until set, so a caller comparing them
    ''' should allow for Nothing.
    ''' </summary>
    Private sScale As String
    Public Property Scale() As String
        Get
            Return sScale
        End Get
        Set(ByVal value As String)
            sScale = value
        End Set
    End Property

    Private sCategory As String
    Public Property Category() As String
        Get
            Return sCategory
        End Get
        Set(ByVal value As String)
            sCategory = value
        End Set
    End Property

    ''' <summary>
    ''' AgeStart and AgeEnd are stored independently, so nothing stops AgeStart from exceeding
    ''' AgeEnd.
    ''' </summary>
    Private iAgeStart As Integer
    Public Property AgeStart() As Integer
        Get
            Return iAgeStart
        End Get
        Set(ByVal value As Integer)
            iAgeStart = value
        End Set
    End Property

    Private iAgeEnd As Integer
    Public Property AgeEnd() As Integer
        Get
            Return iAgeEnd
        End Get
        Set(ByVal value As Integer)
            iAgeEnd = value
        End Set
    End Property

    ''' <summary>
    ''' Mean reads as 0 until it is set, so an unset mean cannot be told apart from a real mean of
    ''' zero.
    ''' </summary>
    Private dMean As Double
    Public Property Mean() As Double
        Get
            Return dMean
        End Get
        Set(ByVal value As Double)
            dMean = value
        End Set
    End Property

    Private bIsAvailable As Boolean = True

End Class
