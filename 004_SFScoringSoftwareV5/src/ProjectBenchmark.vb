' Holds one benchmark chosen for a project: the row's own Guid, the owning project's Guid, the
' numeric BenchmarkID and the benchmark text, filled by ProjectBenchmarks.Load or by callers
' before ProjectBenchmarks.Create.
Option Compare Text
Option Explicit On
Option Strict On
Public Class ProjectBenchmark
    ''' <summary>
    ''' A Guid despite its i prefix; Guid.Empty here marks a benchmark not yet inserted, which
    ''' ProjectBenchmarks.Create relies on.
    ''' </summary>
    Private iProjectBenchmarkID As System.Guid
    Private iProjectID As System.Guid
    Private iBenchmarkID As Integer
    Private sBenchmark As String


    Public Property ProjectBenchmarkID() As System.Guid
        Get
            Return iProjectBenchmarkID
        End Get
        Set(ByVal Value As System.Guid)
            iProjectBenchmarkID = Value
        End Set
    End Property

    Public Property ProjectID() As System.Guid
        Get
            Return iProjectID
        End Get
        Set(ByVal Value As System.Guid)
            iProjectID = Value
        End Set
    End Property

    Public Property BenchmarkID() As Integer
        Get
            Return iBenchmarkID
        End Get
        Set(ByVal Value As Integer)
            iBenchmarkID = Value
        End Set
    End Property

    Public Property Benchmark() As String
        Get
            Return sBenchmark
        End Get
        Set(ByVal Value As String)
            sBenchmark = Value
        End Set
    End Property
End Class
