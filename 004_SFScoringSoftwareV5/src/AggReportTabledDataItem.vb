' Holds one report row: its age bounds, label and sample size, plus a data group of per-scale
' accumulators that AddScores feeds one raw result at a time. The age bounds drive the
' collection's age lookup, and Timepoint drives its timepoint lookup.
Option Compare Text
Option Explicit On 
Option Strict On

Public Class AggReportTabledDataItem

    Private _Gender As String = String.Empty
    ''' <summary>
    ''' The bounds are inclusive. Both default to 0, so an item whose bounds were never set matches
    ''' only age 0 in the age lookup.
    ''' </summary>
    Private _AgeStart As Integer = 0
    Private _AgeEnd As Integer = 0
    Private _AgeDescription As String = String.Empty
    Private _SampleSize As Integer = 0
    Private _Timepoint As String = String.Empty 'used for international coding (apply the specific timepoint data to this data item)
    ''' <summary>
    ''' A new data group is created for each instance, so each row accumulates into its own scales
    ''' unless the setter replaces the group.
    ''' </summary>
    Private _DataGroup As New AggReportTabledDataGroup


    Public Property Gender As String
        Get
            Return _Gender
        End Get
        Set(ByVal Value As String)
            _Gender = Value
        End Set
    End Property

    Public Property AgeStart As Integer
        Get
            Return _AgeStart
        End Get
        Set(ByVal Value As Integer)
            _AgeStart = Value
        End Set
    End Property

    Public Property AgeEnd As Integer
        Get
            Return _AgeEnd
        End Get
        Set(ByVal Value As Integer)
            _AgeEnd = Value
        End Set
    End Property

    Public Property AgeDescription As String
        Get
            Return _AgeDescription
        End Get
        Set(ByVal Value As String)
            _AgeDescription = Value
        End Set
    End Property

    Public Property SampleSize As Integer
        Get
            Return _SampleSize
        End Get
        Set(ByVal Value As Integer)
            _SampleSize = Value
        End Set
    End Property

    Public Property Timepoint As String
        Get
            Return _Timepoint
        End Get
        Set(ByVal Value As String)
            _Timepoint = Value
        End Set
    End Property

    Public Property DataGroup As AggReportTabledDataGroup
        Get
            Return _DataGroup
        End Get
        Set(ByVal Value As AggReportTabledDataGroup)
            _DataGroup = Value
        End Set
    End Property


    ''' <summary>
    ''' SampleSize counts every call, but each scale receives only values other than
    ''' Double.MinValue, which marks a missing score. For example, three results where one lacks PCS
    ''' give SampleSize 3 while the PCS scale receives only two scores. The exported Size can
    ''' therefore exceed the number of values behind a given average.
    ''' </summary>
    Public Sub AddScores(ByVal RawDataItem As AggReportRawData)

        _SampleSize += 1

        If RawDataItem.PCS <> Double.MinValue Then
            _DataGroup.PCSReportScale.AddScore(RawDataItem.PCS)
        End If

        If RawDataItem.MCS <> Double.MinValue Then
            _DataGroup.MCSReportScale.AddScore(RawDataItem.MCS)
        End If

        If RawDataItem.PF_NBS <> Double.MinValue Then
            _DataGroup.PFReportScale.AddScore(RawDataItem.PF_NBS)
        End If

        If RawDataItem.RP_NBS <> Double.MinValue Then
            _DataGroup.RPReportScale.AddScore(RawDataItem.RP_NBS)
        End If

        If RawDataItem.BP_NBS <> Double.MinValue Then
            _DataGroup.BPReportScale.AddScore(RawDataItem.BP_NBS)
        End If

        If RawDataItem.GH_NBS <> Double.MinValue Then
            _DataGroup.GHReportScale.AddScore(RawDataItem.GH_NBS)
        End If

        If RawDataItem.VT_NBS <> Double.MinValue Then
            _DataGroup.VTReportScale.AddScore(RawDataItem.VT_NBS)
        End If

        If RawDataItem.SF_NBS <> Double.MinValue Then
            _DataGroup.SFReportScale.AddScore(RawDataItem.SF_NBS)
        End If

        If RawDataItem.RE_NBS <> Double.MinValue Then
            _DataGroup.REReportScale.AddScore(RawDataItem.RE_NBS)
        End If

        If RawDataItem.MH_NBS <> Double.MinValue Then
            _DataGroup.MHReportScale.AddScore(RawDataItem.MH_NBS)
        End If

        If RawDataItem.MedicalExpenditure <> Double.MinValue Then
            _DataGroup.MedicalExpenditureReportScale.AddScore(RawDataItem.MedicalExpenditure)
        End If

    End Sub


End Class
