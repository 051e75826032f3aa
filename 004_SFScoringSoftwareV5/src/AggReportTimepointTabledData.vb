' Builds a table of average survey scale scores, overall and per timepoint, and turns it into
' comma-separated export text. MakeReport first reads the distinct timepoints from SurveyData and
' creates one empty item for each. It then walks the aggregate report's raw records, adding each
' record's scores to the grand total and to the item for its timepoint. MakeExport writes three
' header lines, the overall row, and one row per timepoint item. It shows timepoint rows only
' after MakeReport has run, and it depends on the shared current project and aggregate report.
Option Compare Text

Public Class AggReportTimepointTabledData

    ''' <summary>
    ''' Grand total over every raw record, used for the "All Timepoint Values" row.
    ''' </summary>
    Private _OverallItem As New AggReportTabledDataItem
    ''' <summary>
    ''' One item per distinct timepoint, added in the order the query returns them.
    ''' </summary>
    Private _OverallByTimepoint As New AggReportTabledDataItems

    Public Property OverallItem() As AggReportTabledDataItem
        Get
            Return _OverallItem
        End Get
        Set(ByVal Value As AggReportTabledDataItem)
            _OverallItem = Value
        End Set
    End Property

    Public Property OverallByTimepoint() As AggReportTabledDataItems
        Get
            Return _OverallByTimepoint
        End Get
        Set(ByVal Value As AggReportTabledDataItems)
            _OverallByTimepoint = Value
        End Set
    End Property

    Public Function MakeExport() As String
        Dim exportString As String = String.Empty
        exportString = "Project:," & modMain.ReplaceSpecialCharacters(oCurrentProject.ProjectName, "_") & vbCrLf
        exportString = exportString & "Date Range:," & oAggReport.StartDate.ToShortDateString & " to " & oAggReport.EndDate.ToShortDateString & vbCrLf
        ' This column order must match the field order built in MakeItemRow.
        exportString = exportString & "Timepoint:,Size,PCS,MCS,PF,RP,BP,GH,VT,SF,RE,MH,MedicalExpenditure" & vbCrLf
        Dim iItem As AggReportTabledDataItem

        'always put in overall information
        exportString = exportString & Me.MakeItemRow("All Timepoint Values", _OverallItem)

        ' Rows follow collection order, which MakeReport fills sorted by timepoint.
        For Each iItem In Me._OverallByTimepoint
            exportString = exportString & Me.MakeItemRow(iItem.Timepoint, iItem)
        Next

        MakeExport = exportString
    End Function

    Private Function MakeItemRow(ByVal _RowTitle As String, ByVal _DataItemToUse As AggReportTabledDataItem) As String
        Dim returnString As String = String.Empty
        ' The query turns NULL timepoints into '', so those records still get a row with a
        ' readable label.
        If CStr(Trim(_RowTitle)) = "" Then _RowTitle = "No Timepoint Defined"
        ' Every value passes through MakeScoreString, so a value containing a comma (for example
        ' "52,3" under a comma-decimal culture) cannot shift the columns.
        returnString = returnString & _RowTitle & "," & Me.MakeScoreString(_DataItemToUse.SampleSize.ToString) & "," & Me.MakeScoreString(_DataItemToUse.DataGroup.PCSReportScale.AverageScore.ToString) & "," & Me.MakeScoreString(_DataItemToUse.DataGroup.MCSReportScale.AverageScore.ToString) & "," & Me.MakeScoreString(_DataItemToUse.DataGroup.PFReportScale.AverageScore.ToString) & "," & Me.MakeScoreString(_DataItemToUse.DataGroup.RPReportScale.AverageScore.ToString) & "," & Me.MakeScoreString(_DataItemToUse.DataGroup.BPReportScale.AverageScore.ToString) & "," & Me.MakeScoreString(_DataItemToUse.DataGroup.GHReportScale.AverageScore.ToString) & "," & Me.MakeScoreString(_DataItemToUse.DataGroup.VTReportScale.AverageScore.ToString) & "," & Me.MakeScoreString(_DataItemToUse.DataGroup.SFReportScale.AverageScore.ToString) & "," & Me.MakeScoreString(_DataItemToUse.DataGroup.REReportScale.AverageScore.ToString) & "," & Me.MakeScoreString(_DataItemToUse.DataGroup.MHReportScale.AverageScore.ToString) & "," & Me.MakeScoreString(_DataItemToUse.DataGroup.MedicalExpenditureReportScale.AverageScore.ToString) & vbCrLf
        MakeItemRow = returnString
    End Function

    Private Function MakeScoreString(ByVal _ScoreString As String) As String
        Dim returnString As String = _ScoreString
        ' InStr returns 0 when there is no comma; otherwise "45,2" becomes "\"45,2\"" and stays
        ' one CSV field.
        If InStr(returnString, ",") <> 0 Then
            returnString = """" & returnString & """"
        End If

        MakeScoreString = returnString
    End Function

    Public Sub MakeReport() ' _OverallByTimepoint
        'first create the timepoints
        OpenConnection(oCurrentProject.ProjectPath)
        ' COALESCE gives NULL timepoints the '' bucket, DISTINCT yields one row per timepoint, and
        ' ORDER BY sets the export row order.
        Dim dr As SqlServerCe.SqlCeDataReader = ExecuteSQLReturnDataReader("SELECT DISTINCT COALESCE(Timepoint, '') as Timepoint from SurveyData order by COALESCE(Timepoint, '') ")
        While dr.Read
            Dim iGroupName As String = String.Empty
            Dim iTimepointItem As AggReportTabledDataItem = New AggReportTabledDataItem
            iGroupName = dr.Item("Timepoint")
            iTimepointItem.Timepoint = iGroupName
            Me._OverallByTimepoint.Add(iTimepointItem)
        End While
        ' Errors while closing the reader are ignored so the aggregation below still runs.
        Try
            dr.Close()
            dr.Dispose()

        Catch ex As Exception

        End Try


        ' Each raw record is counted twice: once in the grand total and once in its own
        ' timepoint's item.
        For Each curRawItem As AggReportRawData In oAggReport.RawData()
            Dim iTopLevelDataItem As AggReportTabledDataItem = New AggReportTabledDataItem

            'always update the grand totals
            _OverallItem.AddScores(curRawItem)

            'add this data item's scores to the top level data item for its timepoint
            iTopLevelDataItem = _OverallByTimepoint.GetAgeTabledDataItemByTimepoint(curRawItem.Timepoint)
            iTopLevelDataItem.AddScores(curRawItem)
        Next

    End Sub

End Class
