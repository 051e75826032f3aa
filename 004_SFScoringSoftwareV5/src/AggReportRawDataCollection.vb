Option Compare Text

Imports System.Data.SqlServerCe

''' <summary>
''' The project's scored records for an aggregate report, one AggReportRawData per record, with
''' the sample and age figures the report shows. A missing score stays Double.MinValue and an
''' unknown age Integer.MinValue.
''' </summary>
Public Class AggReportRawDataCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Each name is both a SurveyData column and the AggReportRawData property that LoadData sets
    ''' through CallByName, so a column added here needs a property of the same name.
    ''' </summary>
    Private Shared ReadOnly SCORE_COLUMNS() As String = {"PF_NBS", "RP_NBS", "BP_NBS", "GH_NBS", "VT_NBS", "SF_NBS", "RE_NBS", "MH_NBS", "PCS", "MCS", "MedicalExpenditure"}

    ''' <summary>
    ''' Only Add changes these totals. LoadData appends and clears neither the list nor the totals,
    ''' so a second call adds to the first.
    ''' </summary>
    Private _SampleSize As Integer = 0
    Private _SampleSizeMale As Integer = 0
    Private _SampleSizeFemale As Integer = 0
    ''' <summary>
    ''' MinAge and MaxAge mean something only while _SampleSizeAge &gt; 0, which is why AgeRange
    ''' checks that count and not these values.
    ''' </summary>
    Private _MinAge As Integer = 0
    Private _MaxAge As Integer = 0
    Private _SampleSizeAge As Integer = 0
    Private _TotalAge As Integer = 0

    Public ReadOnly Property SampleSize() As Integer
        Get
            Return _SampleSize
        End Get
    End Property

    Public ReadOnly Property SampleSizeMale() As Integer
        Get
            Return _SampleSizeMale
        End Get
    End Property

    Public ReadOnly Property SampleSizeFemale() As Integer
        Get
            Return _SampleSizeFemale
        End Get
    End Property

    ''' <summary>
    ''' Records whose gender is neither "M" nor "F" after GetGender count in SampleSize only, so
    ''' this can be smaller than SampleSize.
    ''' </summary>
    Public ReadOnly Property SampleSizeReportingGender() As Integer
        Get
            Return _SampleSizeMale + _SampleSizeFemale
        End Get
    End Property

    ''' <summary>
    ''' Share of the records reporting a gender, in whole percent.
    ''' </summary>
    Public ReadOnly Property PercentMale() As Integer
        Get
            If SampleSizeReportingGender = 0 Then Return 0
            ' Math.Round rounds halves to even. With 1 male and 7 female, 12.5 gives 12 and 87.5
            ' gives 88; with 3 and 1, the result is 75 and 25.
            Return CInt(Math.Round(_SampleSizeMale / SampleSizeReportingGender * 100))
        End Get
    End Property

    Public ReadOnly Property PercentFemale() As Integer
        Get
            If SampleSizeReportingGender = 0 Then Return 0
            Return CInt(Math.Round(_SampleSizeFemale / SampleSizeReportingGender * 100))
        End Get
    End Property

    Public ReadOnly Property MinAge() As Integer
        Get
            Return _MinAge
        End Get
    End Property

    Public ReadOnly Property MaxAge() As Integer
        Get
            Return _MaxAge
        End Get
    End Property

    Public ReadOnly Property SampleSizeAge() As Integer
        Get
            Return _SampleSizeAge
        End Get
    End Property

    Public ReadOnly Property TotalAge() As Integer
        Get
            Return _TotalAge
        End Get
    End Property

    Public ReadOnly Property AverageAge() As Integer
        Get
            If _SampleSizeAge = 0 Then Return 0
            ' TotalAge is an Integer sum of ages. Ages 30 and 31 give 61 / 2 = 30.5, which rounds
            ' to even, so 30.
            Return CInt(Math.Round(_TotalAge / _SampleSizeAge))
        End Get
    End Property

    ''' <summary>
    ''' "min - max" of the known ages; Nothing when no record has an age.
    ''' </summary>
    Public ReadOnly Property AgeRange() As String
        Get
            If _SampleSizeAge = 0 Then Return Nothing
            Return _MinAge & " - " & _MaxAge
        End Get
    End Property

    ''' <summary>
    ''' Loads the records whose survey date falls between oAggReport.StartDate and the end of
    ''' oAggReport.EndDate. With a timepoint only that timepoint's records are loaded; a record
    ''' without one has the timepoint "".
    ''' </summary>
    Public Sub LoadData(Optional ByVal timepointValue As String = Nothing)
        Dim cmd As SqlCeCommand
        Dim dr As SqlCeDataReader
        Dim sSQL As String = "SELECT SurveyData.*, Member.Gender AS MemberGender FROM SurveyData LEFT OUTER JOIN Member ON SurveyData.SystemUserID = Member.SystemUserID " & _
                             "WHERE SurveyData.SurveyDate >= @StartDate AND SurveyData.SurveyDate < @EndDate"

        ' COALESCE makes a NULL timepoint equal "", so passing "" selects the records that have no
        ' timepoint. Nothing adds no timepoint filter.
        If timepointValue IsNot Nothing Then sSQL &= " AND COALESCE(SurveyData.Timepoint, '') = @Timepoint"

        OpenConnection(oCurrentProject.ProjectPath)
        cmd = NewCommand()
        cmd.CommandText = sSQL
        cmd.Parameters.Add("@StartDate", SqlDbType.DateTime)
        cmd.Parameters.Add("@EndDate", SqlDbType.DateTime)
        cmd.Parameters("@StartDate").Value = oAggReport.StartDate.Date
        ' The upper bound is exclusive and falls at midnight after EndDate, so all of the end day
        ' is included. For an EndDate of the 10th at 15:00, rows before the 11th at 00:00 match.
        cmd.Parameters("@EndDate").Value = oAggReport.EndDate.Date.AddDays(1)
        If timepointValue IsNot Nothing Then
            cmd.Parameters.Add("@Timepoint", SqlDbType.NVarChar)
            cmd.Parameters("@Timepoint").Value = timepointValue
        End If
        dr = cmd.ExecuteReader()
        cmd.Dispose()

        Dim colColumns As New List(Of String)
        ' The names are upper-cased once so the check below ignores case. A score column that
        ' SurveyData lacks is skipped, and its property keeps its default.
        For i As Integer = 0 To dr.FieldCount - 1
            colColumns.Add(dr.GetName(i).ToUpper)
        Next

        While dr.Read
            Dim oRawData As New AggReportRawData
            oRawData.SystemUserID = dr("SystemUserID").ToString
            oRawData.SessionID = dr("SystemRecordID").ToString
            oRawData.Timepoint = If(IsDBNull(dr("Timepoint")), "", dr("Timepoint").ToString)
            oRawData.Gender = If(IsDBNull(dr("MemberGender")), "", dr("MemberGender").ToString)
            ' A NULL age leaves Age unset. Add then treats the record as having no age.
            If Not IsDBNull(dr("Age")) Then oRawData.Age = CInt(dr("Age"))
            For Each sColumn As String In SCORE_COLUMNS
                If colColumns.Contains(sColumn.ToUpper) AndAlso Not IsDBNull(dr(sColumn)) Then
                    ' CallType.Let assigns the property whose name is sColumn. CDbl converts the
                    ' stored value to Double.
                    CallByName(oRawData, sColumn, CallType.Let, CDbl(dr(sColumn)))
                End If
            Next
            Add(oRawData)
        End While
        dr.Close()
    End Sub

    Private Sub Add(ByVal oRawData As AggReportRawData)
        List.Add(oRawData)
        _SampleSize += 1
        ' The gender is trimmed and upper-cased before GetGender sees it. Only results "M" and "F"
        ' are counted.
        Select Case GetGender(Trim(UCase(oRawData.Gender)))
            Case "M"
                _SampleSizeMale += 1
            Case "F"
                _SampleSizeFemale += 1
        End Select
        If oRawData.Age <> Integer.MinValue Then
            ' While no age has been counted, the first known age sets both bounds. Without that,
            ' the starting 0 would stay the minimum.
            If _SampleSizeAge = 0 OrElse oRawData.Age < _MinAge Then _MinAge = oRawData.Age
            If _SampleSizeAge = 0 OrElse oRawData.Age > _MaxAge Then _MaxAge = oRawData.Age
            _SampleSizeAge += 1
            _TotalAge += oRawData.Age
        End If
    End Sub

End Class
