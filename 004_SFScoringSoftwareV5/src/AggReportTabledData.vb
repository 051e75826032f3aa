' Builds the aggregate report's summary table. MakeReport reads the age ranges for the current
' survey's scoring module from an XML lookup and creates an overall, a female and a male row for
' each range. It then routes every raw result into the overall total, its gender total and, from
' age 18 up, the matching age rows. MakeExport turns those rows into comma-separated text:
' MakeItemRow writes one line per row, and MakeScoreString quotes any cell that contains a comma.
' MakeReport must run before MakeExport, because until then the rows hold no scores and the age
' collections are empty.
Option Compare Text
Option Explicit On 
Option Strict On

Imports System.Xml

Public Class AggReportTabledData

    ''' <summary>
    ''' The totals start as empty items rather than Nothing, so MakeExport can still write the
    ''' Overall, Males and Females lines when MakeReport added no data.
    ''' </summary>
    Private _OverallItem As New AggReportTabledDataItem
    Private _OverallMaleItem As New AggReportTabledDataItem
    Private _OverallFemaleItem As New AggReportTabledDataItem
    ''' <summary>
    ''' The three by-age collections are filled in step, in the order the ranges appear in the
    ''' lookup XML, so they hold matching ranges and the export lists them in that order.
    ''' </summary>
    Private _OverallByAge As New AggReportTabledDataItems
    Private _FemaleByAge As New AggReportTabledDataItems
    Private _MaleByAge As New AggReportTabledDataItems


    Public Property OverallItem As AggReportTabledDataItem
        Get
            Return _OverallItem
        End Get
        Set(ByVal Value As AggReportTabledDataItem)
            _OverallItem = Value
        End Set
    End Property


    Public Property OverallMaleItem As AggReportTabledDataItem
        Get
            Return _OverallMaleItem
        End Get
        Set(ByVal Value As AggReportTabledDataItem)
            _OverallMaleItem = Value
        End Set
    End Property


    Public Property OverallFemaleItem As AggReportTabledDataItem
        Get
            Return _OverallFemaleItem
        End Get
        Set(ByVal Value As AggReportTabledDataItem)
            _OverallFemaleItem = Value
        End Set
    End Property

    Public Property OverallByAge As AggReportTabledDataItems
        Get
            Return _OverallByAge
        End Get
        Set(ByVal Value As AggReportTabledDataItems)
            _OverallByAge = Value
        End Set
    End Property

    Public Property FemaleByAge As AggReportTabledDataItems
        Get
            Return _FemaleByAge
        End Get
        Set(ByVal Value As AggReportTabledDataItems)
            _FemaleByAge = Value
        End Set
    End Property

    Public Property MaleByAge As AggReportTabledDataItems
        Get
            Return _MaleByAge
        End Get
        Set(ByVal Value As AggReportTabledDataItems)
            _MaleByAge = Value
        End Set
    End Property

    ''' <summary>
    ''' The output is three header lines, then Overall, Males and Females, then every age range
    ''' overall, then female, then male. The header names 13 columns, matching the title plus 12
    ''' values that MakeItemRow writes.
    ''' </summary>
    Public Function MakeExport() As String

        Dim _ToReturn As String = String.Empty

        'project name, date range & column headers
        _ToReturn = "Project:," & modMain.ReplaceSpecialCharacters(modMain.oCurrentProject.ProjectName, "_") & vbCrLf
        _ToReturn += "Date Range:," & modMain.oAggReport.StartDate.ToShortDateString & " to " & modMain.oAggReport.EndDate.ToShortDateString & vbCrLf
        _ToReturn += "Category:,Size,PCS,MCS,PF,RP,BP,GH,VT,SF,RE,MH,MedicalExpenditure" & vbCrLf
        
        'build exported data for overall scores
        _ToReturn += MakeItemRow("Overall", _OverallItem)
        _ToReturn += MakeItemRow("Males", _OverallMaleItem)
        _ToReturn += MakeItemRow("Females", _OverallFemaleItem)


        'now for the by-age data:

        For Each oDataItem As AggReportTabledDataItem In _OverallByAge
            _ToReturn += MakeItemRow(oDataItem.AgeDescription, oDataItem)
        Next

        For Each oFemDataItem As AggReportTabledDataItem In _FemaleByAge
            ' Each age row reuses its range label with the gender in front, so a label such as
            ' 18-24 becomes "Female 18-24".
            _ToReturn += MakeItemRow("Female " & oFemDataItem.AgeDescription, oFemDataItem)
        Next

        For Each oMalDataItem As AggReportTabledDataItem In _MaleByAge
            _ToReturn += MakeItemRow("Male " & oMalDataItem.AgeDescription, oMalDataItem)
        Next

        Return _ToReturn

    End Function

    ''' <summary>
    ''' Writes the title, the sample size and the eleven scale averages in header order, each value
    ''' passed through MakeScoreString, and ends the line with CR LF.
    ''' </summary>
    Private Function MakeItemRow(ByVal _RowTitle As String, ByVal _DataItemToUse As AggReportTabledDataItem) As String

        Dim _ToReturn As String = String.Empty

        _ToReturn += _RowTitle
        _ToReturn += "," & MakeScoreString(_DataItemToUse.SampleSize.ToString)
        _ToReturn += "," & MakeScoreString(_DataItemToUse.DataGroup.PCSReportScale.AverageScore.ToString)
        _ToReturn += "," & MakeScoreString(_DataItemToUse.DataGroup.MCSReportScale.AverageScore.ToString)
        _ToReturn += "," & MakeScoreString(_DataItemToUse.DataGroup.PFReportScale.AverageScore.ToString)
        _ToReturn += "," & MakeScoreString(_DataItemToUse.DataGroup.RPReportScale.AverageScore.ToString)
        _ToReturn += "," & MakeScoreString(_DataItemToUse.DataGroup.BPReportScale.AverageScore.ToString)
        _ToReturn += "," & MakeScoreString(_DataItemToUse.DataGroup.GHReportScale.AverageScore.ToString)
        _ToReturn += "," & MakeScoreString(_DataItemToUse.DataGroup.VTReportScale.AverageScore.ToString)
        _ToReturn += "," & MakeScoreString(_DataItemToUse.DataGroup.SFReportScale.AverageScore.ToString)
        _ToReturn += "," & MakeScoreString(_DataItemToUse.DataGroup.REReportScale.AverageScore.ToString)
        _ToReturn += "," & MakeScoreString(_DataItemToUse.DataGroup.MHReportScale.AverageScore.ToString)
        _ToReturn += "," & MakeScoreString(_DataItemToUse.DataGroup.MedicalExpenditureReportScale.AverageScore.ToString)
        _ToReturn += vbCrLf

        Return _ToReturn

    End Function

    ''' <summary>
    ''' InStr returns the 1-based position of the first comma, or 0 when there is none. Only text
    ''' that contains a comma is wrapped in double quotes, so an average written as 45,3 under a
    ''' decimal-comma culture becomes "45,3" and stays in one cell.
    ''' </summary>
    Private Function MakeScoreString(ByVal _ScoreString As String) As String

        Dim _ToReturn As String = _ScoreString

        If InStr(_ToReturn, ",", CompareMethod.Text) <> 0 Then
            _ToReturn = Chr(34) & _ToReturn & Chr(34)
        End If

        Return _ToReturn

    End Function

    ''' <summary>
    ''' Each call appends another set of age rows and adds every raw result again. Calling it twice
    ''' on one instance therefore doubles the totals, while the first-match age lookup keeps filling
    ''' the first set of ranges.
    ''' </summary>
    Public Sub MakeReport()

        Dim _ToAddDataToDoc As XmlDocument
        Dim _AgeRangeSet As XmlNode
        Dim _AgeItemNode As XmlNode
        Dim _AgeRangeLookup As New XmlDocument
        Dim _XmlSourceLocation As String
        Dim _AgeRangeSetSource As String
        Dim _AgeRangeFile As String
        Dim _StartAge As String
        Dim _EndAge As String
        Dim _AgeRangeSetID As String

        ' The application folder and the setting are joined with no separator, so the setting
        ' value must begin with one to form a valid path.
        _AgeRangeFile = My.Application.Info.DirectoryPath & My.Settings.AgeRangeLookup
        _XmlSourceLocation = My.Application.Info.DirectoryPath & My.Settings.SFNormsXMLSource
        _ToAddDataToDoc = New XmlDocument
        _AgeRangeSetSource = String.Empty

        _AgeRangeLookup.Load(_AgeRangeFile)
        _ToAddDataToDoc.Load(_XmlSourceLocation)

        Dim _CurrentScoringModule As XmlNode = _AgeRangeLookup.SelectSingleNode("AgeRangeLookup/AgeRangeLookupMaps/AgeRangeLookupMap[@ScoringModule='" & oCurrentSurvey.ScoringModule & "']")


        ' If the survey's scoring module has no map in the lookup, nothing is added and every row
        ' stays empty.
        If (_CurrentScoringModule IsNot Nothing) Then

            _AgeRangeSetID = _CurrentScoringModule.Attributes.GetNamedItem("AgeRangeSetID").Value

            ' The map's AgeRangeSetID selects the set; each child of that set is one range with
            ' AgeRangeLabel, StartAge and EndAge attributes.
            _AgeRangeSet = _AgeRangeLookup.SelectSingleNode("AgeRangeLookup/AgeRangeSet[@AgeRangeSetID ='" & _AgeRangeSetID & "']")

            'now, setup the age data (all as filters on the item level)

            For Each _AgeItemNode In _AgeRangeSet

                ' Each range gets three separate objects, each with its own data group, so
                ' overall, female and male scores accumulate independently even though they share
                ' bounds and label.
                Dim _OverallAgeItem As New AggReportTabledDataItem
                Dim _MaleAgeItem As New AggReportTabledDataItem
                Dim _FemaleAgeItem As New AggReportTabledDataItem
                Dim _AgeDescription As String

                _AgeDescription = _AgeItemNode.Attributes.GetNamedItem("AgeRangeLabel").Value
                _StartAge = _AgeItemNode.Attributes.GetNamedItem("StartAge").Value
                _EndAge = _AgeItemNode.Attributes.GetNamedItem("EndAge").Value

                _OverallAgeItem.AgeStart = CInt(_StartAge)
                _OverallAgeItem.AgeEnd = CInt(_EndAge)
                _OverallAgeItem.AgeDescription = _AgeDescription

                _MaleAgeItem.AgeStart = CInt(_StartAge)
                _MaleAgeItem.AgeEnd = CInt(_EndAge)
                _MaleAgeItem.AgeDescription = _AgeDescription

                _FemaleAgeItem.AgeStart = CInt(_StartAge)
                _FemaleAgeItem.AgeEnd = CInt(_EndAge)
                _FemaleAgeItem.AgeDescription = _AgeDescription


                _OverallByAge.Add(_OverallAgeItem)
                _FemaleByAge.Add(_FemaleAgeItem)
                _MaleByAge.Add(_MaleAgeItem)

            Next

            'put the scores in

            For Each oRawDataItem As AggReportRawData In modMain.oAggReport.RawData

                Dim oDataItem As New AggReportTabledDataItem
                Dim oFemaleDataItem As New AggReportTabledDataItem
                Dim oMaleDataItem As New AggReportTabledDataItem
                Dim _Gender As String

                _OverallItem.AddScores(oRawDataItem)

                _Gender = GetGender(oRawDataItem.Gender)

                ' Option Compare Text makes this comparison ignore case. A gender that maps to
                ' neither M nor F counts only in the overall total and the overall age row.
                If _Gender = "M" Then
                    _OverallMaleItem.AddScores(oRawDataItem)
                ElseIf _Gender = "F" Then
                    _OverallFemaleItem.AddScores(oRawDataItem)
                End If

                ' Results under 18 count in the overall and gender totals but in no age row. The
                ' lookup takes the first range whose inclusive bounds contain the age: with ranges
                ' 18-24 and 25-34, age 30 lands in 25-34.
                If oRawDataItem.Age >= 18 Then

                    oDataItem = _OverallByAge.GetAgeTabledDataItemByAge(oRawDataItem.Age)
                    oDataItem.AddScores(oRawDataItem)

                    _Gender = GetGender(oRawDataItem.Gender)

                    If _Gender = "M" Then
                        oMaleDataItem = _MaleByAge.GetAgeTabledDataItemByAge(oRawDataItem.Age)
                        oMaleDataItem.AddScores(oRawDataItem)
                    ElseIf _Gender = "F" Then
                        oFemaleDataItem = _FemaleByAge.GetAgeTabledDataItemByAge(oRawDataItem.Age)
                        oFemaleDataItem.AddScores(oRawDataItem)
                    End If

                End If


            Next

        End If


    End Sub

End Class
