' Shows survey reports in an embedded WebBrowser: either data quality evaluation (DQE) pages that
' the form writes itself as HTML files, or an aggregate report page whose hidden input fields it
' fills after loading. For a DQE project, Load fills the timepoint dropdown from SurveyData, then
' DisplayDQEReport writes the pages through GenerateReports and navigates to them; a later
' timepoint pick repeats this. Each finished load runs loadReportElements, which picks a filler by
' oAggReport.ReportType. The fillers pack scores into caret- and pipe-delimited strings and then
' call the page's RunReport script. Option Compare Text makes this file's string =, <> and Select
' Case comparisons case-insensitive.
Option Compare Text

Public Class frmWebBrowser

    ''' <summary>
    ''' Set to True by Load when the form shows the aggregate report instead of the DQE pages.
    ''' </summary>
    Dim bAggReportFlag As Boolean = False
    ''' <summary>
    ''' Set by PopulateTimepointDropdown once SurveyData holds more than one distinct timepoint.
    ''' Load reads it to decide whether the dropdown is shown and given room above the browser.
    ''' </summary>
    Dim bShowTimepointDropdown As Boolean = False
    ''' <summary>
    ''' Stays False while Load binds and preselects the dropdown, because binding a DataSource and
    ''' setting SelectedIndex can both raise SelectedIndexChanged. Only after Load sets it does a
    ''' new choice regenerate the report.
    ''' </summary>
    Dim bLookForTimepointDropdownChange As Boolean = False
    Dim iTimepointDropDownSelectedIndex As Integer = 0

    ''' <summary>
    ''' Chooses between DQE and aggregate mode from oCurrentProject.ProjectAction, then lays the
    ''' form out for whether a timepoint choice is needed. Under Option Compare Text, a
    ''' ProjectAction of "dqe" also selects DQE mode.
    ''' </summary>
    Private Sub frmWebBrowser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Maximize window
        Me.WindowState = FormWindowState.Maximized

        'DQE
        If oCurrentProject.ProjectAction = "DQE" Then
            ' Must run before DisplayDQEReport, which reads cboTimepoint.SelectedIndex. Right
            ' after binding, the selection is either the all-timepoints entry or nothing (-1), and
            ' both make the first report cover every timepoint.
            PopulateTimepointDropdown()
            gbReportTitle.Text = "DQE, MDE Reports"
            DisplayDQEReport()
            ' The title joins the survey and project names of the current project.
            Me.Text = "DraleTra " & oCurrentProject.SurveyName & " " & oCurrentProject.ProjectName & " Data Quality Evaluation Report"
        Else
            ' In aggregate mode the dropdown is never populated, so bShowTimepointDropdown stays
            ' False and the label and dropdown are hidden below.
            gbReportTitle.Text = "Aggregate Report"
            Me.Text = "Aggregate Report"
            bAggReportFlag = True
        End If

        ' Only a DQE project with two or more distinct timepoints reaches this branch. The browser
        ' moves down to 50 pixels to leave room for the label and dropdown; otherwise it sits at
        ' 19.
        If bShowTimepointDropdown Then
            WebBrowser1.Top = 50
            labelTimepoint.Show()
            cboTimepoint.Show()
            ' Guarantees a selection. This assignment happens while
            ' bLookForTimepointDropdownChange is still False, so it does not rebuild the report
            ' that was just generated.
            If cboTimepoint.SelectedIndex = -1 Then
                cboTimepoint.SelectedIndex = 0
            End If
            ' From here on, every new timepoint choice calls DisplayDQEReport again through
            ' cboTimepoint_SelectedIndexChanged.
            bLookForTimepointDropdownChange = True
        Else
            WebBrowser1.Top = 19
            labelTimepoint.Hide()
            cboTimepoint.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Builds the timepoint list from the distinct values in SurveyData. It binds the list to the
    ''' dropdown only when there is a real choice, that is, two or more distinct values.
    ''' </summary>
    Private Sub PopulateTimepointDropdown()
        Dim oDR As SqlServerCe.SqlCeDataReader
        Dim iNumberOfTimepoints As Integer = 0
        ' Holds ValueDescriptionPair items. Index 0 is always the all-timepoints entry, and
        ' DisplayDQEReport recognises it by its index, not by its value.
        Dim oAL As New ArrayList()
        Dim sTimepoint As String
        'All timepoint
        oAL.Add(New ValueDescriptionPair("", "--- All Timepoint Values ---"))

        OpenConnection(oCurrentProject.ProjectPath)
        ' COALESCE turns NULL into an empty string before DISTINCT is applied. Records with no
        ' timepoint and records with an empty one therefore share a single entry, which sorts
        ' first.
        oDR = ExecuteSQLReturnDataReader("SELECT DISTINCT COALESCE(Timepoint, '') as Timepoint from SurveyData order by COALESCE(Timepoint, '') ")
        While oDR.Read
            Dim sTimepointDescription As String = String.Empty
            sTimepoint = String.Empty
            ' The cast relies on COALESCE, which never hands back NULL here.
            sTimepoint = CType(oDR("Timepoint"), Global.System.String)
            ' A blank or whitespace-only timepoint is labelled No Timepoint Defined, but its
            ' stored value is kept unchanged, so the later query filter still matches those
            ' records.
            If Trim(sTimepoint) = "" Then
                sTimepointDescription = "No Timepoint Defined"
            Else
                sTimepointDescription = sTimepoint
            End If
            oAL.Add(New ValueDescriptionPair(sTimepoint, sTimepointDescription))
            ' Example: NULL, Baseline and Week 4 in SurveyData give three rows plus the all entry,
            ' and the flag turns on at the second row. A single distinct timepoint leaves the
            ' dropdown unbound and hidden.
            iNumberOfTimepoints = iNumberOfTimepoints + 1
            If iNumberOfTimepoints > 1 Then
                bShowTimepointDropdown = True
            End If
        End While
        ' Any exception raised while closing or disposing the reader is caught and ignored, so
        ' binding below still happens.
        Try
            oDR.Close()
            oDR.Dispose()
        Catch ex As Exception

        End Try

        If bShowTimepointDropdown Then
            ' DisplayMember and ValueMember must name properties of ValueDescriptionPair.
            ' SelectedValue then yields the stored timepoint value that DisplayDQEReport passes to
            ' GenerateReports as the filter.
            With cboTimepoint
                .DisplayMember = "Description"
                .ValueMember = "Value"
                ' The DataSource is assigned after the member names, so the list is bound with its
                ' display and value fields already in place.
                .DataSource = oAL
            End With
        End If
    End Sub

    Private Sub frmWebBrowser_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' F1 opens the help index at sHelpPath. F5 and the browser refresh, navigation, home,
        ' search, favorites and stop keys are flagged as handled, so no later handler acts on
        ' them.
        Select Case CType(e.KeyCode, System.Windows.Forms.Keys)
            Case Keys.F1
                Help.ShowHelpIndex(Me, sHelpPath)
            Case Keys.F5, Keys.BrowserBack, Keys.BrowserFavorites, Keys.BrowserForward, Keys.BrowserHome, Keys.BrowserRefresh, Keys.BrowserSearch, Keys.BrowserStop
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Regenerates the DQE pages for the dropdown's current timepoint, then points the browser at
    ''' the matching index page. Progress goes 0 and 5 here, and 50 and 100 inside GenerateReports.
    ''' </summary>
    Private Sub DisplayDQEReport()
        Dim sReportURL As String = String.Empty
        Dim sReportURL_Full As String = String.Empty
        Dim sSelectedTimepointDB_Value As String = String.Empty
        Dim sTimepointDirectoryName As String = String.Empty

        'turn progress bar on here
        ProgressLabel.Visible = True
        DQEProgressBar.Visible = True
        DQEProgressBar.Value = 0
        ' DoEvents lets the label and bar paint before the report work blocks the UI thread. It
        ' also processes any other messages pending at this point.
        Application.DoEvents()

        ' sReportTitle is not declared in this class. It must be set here before GenerateReports
        ' runs, because GenerateReports builds its output folder from it. Both folder paths use
        ' this same cleaned project name.
        sReportTitle = ReplaceSpecialCharacters(oCurrentProject.ProjectName, "_")
        DQEProgressBar.Value = 5

        ' Index 0 is the all-timepoints entry, and -1 means the dropdown was never bound. Only a
        ' higher index filters, passing the item's stored timepoint; for No Timepoint Defined that
        ' is the empty timepoint.
        If cboTimepoint.SelectedIndex > 0 Then
            sSelectedTimepointDB_Value = CType(cboTimepoint.SelectedValue, String)
            GenerateReports(sSelectedTimepointDB_Value)
            sTimepointDirectoryName = "Timepoint_" & ReplaceSpecialCharacters(sSelectedTimepointDB_Value, "_")
            ' This path is spelled out literally, while GenerateReports builds its folder from
            ' COMPANY_NAME, REPORT_DIR, FOLDER_DELIMITER and REPORT_PLACEHOLDER_INDEX. Both must
            ' resolve to the same file, or the browser opens a page that was never written. The
            ' Timepoint_ subfolder name is formed the same way in both places.
            sReportURL_Full = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\DraleTra Incorporated\Health Outcomes Scoring Software 5.0\" & sReportTitle & "\" & sTimepointDirectoryName & "\index.html"
        Else
            ' Nothing, as opposed to an empty string, asks GenerateReports for every timepoint and
            ' writes no subfolder.
            GenerateReports(Nothing)
            sReportURL_Full = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\DraleTra Incorporated\Health Outcomes Scoring Software 5.0\" & sReportTitle & "\index.html"
        End If

        sReportURL = "file:///" & sReportURL_Full

        'turn progressbar off here
        ProgressLabel.Visible = False
        DQEProgressBar.Visible = False
        ' Navigate returns before the page has loaded. WebBrowser1_DocumentCompleted runs once
        ' loading finishes.
        WebBrowser1.Navigate(sReportURL)
    End Sub

    ''' <summary>
    ''' Writes the DQE/MDE pages of the current project, rescored just before, into its report
    ''' folder under My Documents, or into that folder's Timepoint_ subfolder when a timepoint is
    ''' given. Nothing means every timepoint; a record without a timepoint has the timepoint "".
    ''' index.html gives the data quality message and links mde.html, which counts per scale the
    ''' records with every item answered and a score (complete), with a score from fewer items
    ''' (estimated) and without a score (missing), and summary.html, which gives each record's DQE
    ''' status. A record passes, as ScoreSurvey rates it, when it has both summary scores.
    ''' </summary>
    Private Sub GenerateReports(ByVal timepoint As String)
        ' The project's base report folder under My Documents. When a timepoint is given, a
        ' subfolder is appended below.
        Dim sReportFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & FOLDER_DELIMITER & COMPANY_NAME & FOLDER_DELIMITER & REPORT_DIR & FOLDER_DELIMITER & sReportTitle
        Dim sHeader As String
        Dim cmd As SqlServerCe.SqlCeCommand
        Dim oDR As SqlServerCe.SqlCeDataReader
        Dim colColumns As New List(Of String)
        ' One entry per survey scale, holding the name of the column that carries its score, or
        ' Nothing when the result set has no such column.
        Dim sScaleColumns(oCurrentSurvey.Scales.Count - 1) As String
        ' Per scale: complete, estimated, missing.
        Dim iScaleCounts(oCurrentSurvey.Scales.Count - 1, 2) As Integer
        ' Counts the records read. Zero selects the no-reports page.
        Dim iRecordCount As Integer = 0
        ' Starts True and is ANDed with each record's result, so a single failing record turns the
        ' index message into the full warning.
        Dim bAllPassed As Boolean = True
        Dim sbRows As New System.Text.StringBuilder
        Dim sbScales As New System.Text.StringBuilder

        ' Nothing and an empty string differ here. Nothing covers all records and writes to the
        ' project folder. An empty string selects records with no timepoint and writes to its own
        ' Timepoint_ subfolder.
        If timepoint IsNot Nothing Then
            sReportFolder &= FOLDER_DELIMITER & "Timepoint_" & ReplaceSpecialCharacters(timepoint, "_")
        End If
        ' CreateDirectory also creates any missing parent folders and does nothing when the folder
        ' exists, so reruns overwrite the same files.
        IO.Directory.CreateDirectory(sReportFolder)
        ' Every page starts with this header. Names and the timepoint label are HTML-encoded, and
        ' the label uses the dropdown's wording: all values, no timepoint, or the value itself.
        sHeader = "<html><head><title>Data Quality Evaluation Report</title></head><body><h1>Data Quality Evaluation Report</h1><p>Project: " & _
                  Net.WebUtility.HtmlEncode(oCurrentProject.ProjectName) & "<br>Survey: " & Net.WebUtility.HtmlEncode(oCurrentProject.SurveyName) & "<br>Timepoint: " & _
                  Net.WebUtility.HtmlEncode(If(timepoint Is Nothing, "All Timepoint Values", If(Trim(timepoint) = "", "No Timepoint Defined", timepoint))) & "</p>"

        OpenConnection(oCurrentProject.ProjectPath)
        cmd = NewCommand()
        cmd.CommandText = "SELECT * FROM SurveyData"
        If timepoint IsNot Nothing Then
            ' The filter repeats the dropdown's COALESCE, so an empty timepoint also matches NULL
            ' rows. The value is passed as a parameter, not concatenated into the SQL text.
            cmd.CommandText &= " WHERE COALESCE(Timepoint, '') = @Timepoint"
            cmd.Parameters.Add("@Timepoint", SqlDbType.NVarChar)
            cmd.Parameters("@Timepoint").Value = timepoint
        End If
        ' This sort order is the row order of the summary page.
        cmd.CommandText &= " ORDER BY SurveyDate, RecordID"
        oDR = cmd.ExecuteReader()
        cmd.Dispose()
        ' Names are uppercased here and compared with uppercased candidates below, because
        ' List.Contains compares exactly; Option Compare Text does not apply to it.
        For i As Integer = 0 To oDR.FieldCount - 1
            colColumns.Add(oDR.GetName(i).ToUpper)
        Next
        ' A scale is scored in its norm-based column, the pain impact scale in its sum score. A scale
        ' with no score column (HT) is left out.
        For i As Integer = 0 To oCurrentSurvey.Scales.Count - 1
            ' Example: a scale named PF looks for PF_NBS, and PI looks for PAINIMPACTSUMSCORE.
            ' Under Option Compare Text, a scale named pi also takes the PI branch.
            Dim sColumn As String = If(oCurrentSurvey.Scales(i).ScaleName = "PI", "PAINIMPACTSUMSCORE", oCurrentSurvey.Scales(i).ScaleName & "_NBS")
            If colColumns.Contains(sColumn.ToUpper) Then sScaleColumns(i) = sColumn
        Next

        ' Each record adds one to exactly one of the three counters of every scale that has a
        ' score column.
        While oDR.Read
            iRecordCount += 1
            For i As Integer = 0 To oCurrentSurvey.Scales.Count - 1
                If sScaleColumns(i) Is Nothing Then Continue For
                ' A NULL score counts as missing, whatever the items hold.
                If IsDBNull(oDR(sScaleColumns(i))) Then
                    iScaleCounts(i, 2) += 1
                Else
                    ' An item counts as answered as the scoring takes it: stored, and one of its
                    ' responses.
                    Dim bAllAnswered As Boolean = True
                    ' Example: a two-item scale that has a score, but whose second item is NULL or
                    ' outside its responses, counts as estimated. Both items stored and in range
                    ' counts as complete. OrElse keeps ResponseIsInRange from ever receiving
                    ' DBNull.
                    For Each oItem As Item In oCurrentSurvey.Scales(i).Items
                        If IsDBNull(oDR(oItem.ItemName)) OrElse Not oItem.ResponseIsInRange(oDR(oItem.ItemName)) Then bAllAnswered = False
                    Next
                    ' Column 0 is complete and column 1 is estimated. The item loop does not stop
                    ' at the first failing item, but the outcome is the same.
                    iScaleCounts(i, If(bAllAnswered, 0, 1)) += 1
                End If
            Next
            ' A NULL in either of the columns named by PCS and MCS fails the record, whatever its
            ' scale counts. Or evaluates both tests, which does not change the result.
            Dim bPassed As Boolean = Not (IsDBNull(oDR(PCS)) Or IsDBNull(oDR(MCS)))
            bAllPassed = bAllPassed And bPassed
            ' SurveyDate uses the current culture's short date format and stays blank when NULL. A
            ' NULL Timepoint prints as empty text, since DBNull converts to an empty string.
            sbRows.Append("<tr><td>" & Net.WebUtility.HtmlEncode(oDR("RecordID").ToString) & "</td><td>" & If(IsDBNull(oDR("SurveyDate")), "", CDate(oDR("SurveyDate")).ToShortDateString) & _
                          "</td><td>" & Net.WebUtility.HtmlEncode(oDR("Timepoint").ToString) & "</td><td>" & GetDQEStatusName(If(bPassed, DQE_STATUS.PASSED, DQE_STATUS.FAILED)) & "</td></tr>")
        End While
        ' The reader is closed before any file is written.
        oDR.Close()
        DQEProgressBar.Value = 50

        ' With no matching records, only the index page is rewritten, and it has no links. MDE and
        ' summary files left from an earlier run in the same folder are not touched.
        If iRecordCount = 0 Then
            IO.File.WriteAllText(sReportFolder & FOLDER_DELIMITER & REPORT_PLACEHOLDER_INDEX, sHeader & "<p>" & NO_REPORTS & "</p></body></html>")
        Else
            ' Example: ten records with one missing MCS give the full warning message and Records:
            ' 10. The links are relative, so all three pages must sit in one folder, as they do
            ' here.
            IO.File.WriteAllText(sReportFolder & FOLDER_DELIMITER & REPORT_PLACEHOLDER_INDEX, sHeader & "<p>" & If(bAllPassed, RALDAFEN.Common.DQE_SATISFACTORY_MSG, RALDAFEN.Common.DQE_FULL_WARNING_MSG) & _
                                 "</p><p>Records: " & iRecordCount & "</p><ul><li><a href=""" & REPORT_PLACEHOLDER_MDE & """>Missing Data Estimation</a></li><li><a href=""" & _
                                 REPORT_PLACEHOLDER_SUMMARY & """>Data Quality Summary</a></li></ul></body></html>")
            ' Scales without a score column, already skipped in the counts, are also left out of
            ' this table.
            For i As Integer = 0 To oCurrentSurvey.Scales.Count - 1
                If sScaleColumns(i) IsNot Nothing Then
                    sbScales.Append("<tr><td>" & Net.WebUtility.HtmlEncode(oCurrentSurvey.Scales(i).ScaleName) & "</td><td>" & Net.WebUtility.HtmlEncode(oCurrentSurvey.Scales(i).ScaleDescription) & _
                                    "</td><td>" & iScaleCounts(i, 0) & "</td><td>" & iScaleCounts(i, 1) & "</td><td>" & iScaleCounts(i, 2) & "</td></tr>")
                End If
            Next
            ' WriteAllText replaces any existing file. Each detail page links back to the index
            ' page.
            IO.File.WriteAllText(sReportFolder & FOLDER_DELIMITER & REPORT_PLACEHOLDER_MDE, sHeader & "<h2>Missing Data Estimation</h2><table border=""1""><tr><th>Scale</th><th>Description</th>" & _
                                 "<th>Complete</th><th>Estimated</th><th>Missing</th></tr>" & sbScales.ToString & "</table><p><a href=""" & REPORT_PLACEHOLDER_INDEX & """>Back</a></p></body></html>")
            ' Summary rows come from sbRows in the query's SurveyDate, RecordID order.
            IO.File.WriteAllText(sReportFolder & FOLDER_DELIMITER & REPORT_PLACEHOLDER_SUMMARY, sHeader & "<h2>Data Quality Summary</h2><table border=""1""><tr><th>RecordID</th><th>SurveyDate</th>" & _
                                 "<th>Timepoint</th><th>DQE Status</th></tr>" & sbRows.ToString & "</table><p><a href=""" & REPORT_PLACEHOLDER_INDEX & """>Back</a></p></body></html>")
        End If
        ' Progress reaches 100 in either branch, and DisplayDQEReport hides the bar afterwards.
        DQEProgressBar.Value = 100
    End Sub

    ''' <summary>
    ''' Replaces the inner HTML of the element with the given id, and ignores an id that is not in
    ''' the page. It reads WebBrowser1.Document, so a document must already be loaded.
    ''' </summary>
    Private Sub SetDivInnerHtml(ByVal sDivName As String, ByVal sInnerHtml As String)

        Dim oDoc As HtmlDocument = WebBrowser1.Document
        Dim oElem As HtmlElement = oDoc.GetElementById(sDivName)
        If oElem Is Nothing Then
        Else
            oElem.InnerHtml = sInnerHtml
        End If

    End Sub

    ''' <summary>
    ''' Prints the page currently loaded in the browser control.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        WebBrowser1.Print()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every selection change, but acts only after Load has finished setting up the
    ''' dropdown.
    ''' </summary>
    Private Sub cboTimepoint_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTimepoint.SelectedIndexChanged
        If bLookForTimepointDropdownChange Then
            ' Blanks the browser before the pages for the new timepoint are generated.
            WebBrowser1.DocumentText = ""
            DisplayDQEReport()
        End If
    End Sub

    ''' <summary>
    ''' Fires once a load completes, when the page's hidden input fields exist and can be filled.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Dim oDocument As HtmlDocument = WebBrowser1.Document
        'If the page has loaded, then fill out the report with data.
        loadReportElements(oDocument)
    End Sub

    ''' <summary>
    ''' Picks the filler by oAggReport.ReportType. Under Option Compare Text, "Overall" also
    ''' matches, and any other type leaves the page unfilled.
    ''' </summary>
    Private Sub loadReportElements(ByVal oDocument As HtmlDocument)
        Select Case oAggReport.ReportType
            Case "overall"
                loadOverallReportElements(oDocument)
            Case "age"
                loadAgeReportElements(oDocument)
            Case "gender"
                loadGenderReportElements(oDocument)
        End Select
    End Sub

    ''' <summary>
    ''' Fills the overall page's hidden inputs and builds the scale-score, better/same/worse and
    ''' optional medical expenditure strings, then calls RunReport last. Every id set here must
    ''' exist in the page, because GetElementById returns Nothing for a missing id and the
    ''' SetAttribute call then throws.
    ''' </summary>
    Private Sub loadOverallReportElements(ByVal oDocument As HtmlDocument)
        'Populate a javascript array variable with data for our flash charts.
        'The array is populated into a hidden html input field, which will be read by the javacript and loaded into a flash chart.
        'the javascript will loop through each array item, creating a page of charts.

        oDocument.GetElementById("BaseSurveyType").SetAttribute("value", oAggReport.BaseSurveyType)
        oDocument.GetElementById("ReportTitle").SetAttribute("value", oAggReport.ReportTitle)
        oDocument.GetElementById("SurveyName").SetAttribute("value", oCurrentSurvey.SurveyName)
        oDocument.GetElementById("ReportDate").SetAttribute("value", Now.ToShortDateString)
        oDocument.GetElementById("ReportDateRange").SetAttribute("value", oAggReport.ReportDateRange)
        oDocument.GetElementById("Timepoint").SetAttribute("value", oAggReport.GetTimepointDescription)
        oDocument.GetElementById("ConditionBenchmark").SetAttribute("value", oAggReport.ConditionBenchmark)
        oDocument.GetElementById("SampleSize").SetAttribute("value", oAggReport.SampleSize.ToString)
        ' Male and Female take the form percent- (count). For example, 40 percent of 20 people
        ' gives 40- (20).
        oDocument.GetElementById("Male").SetAttribute("value", oAggReport.PercentMale.ToString & "- (" & oAggReport.SampleSizeMale.ToString & ")")
        oDocument.GetElementById("Female").SetAttribute("value", oAggReport.PercentFemale.ToString & "- (" & oAggReport.SampleSizeFemale.ToString & ")")
        oDocument.GetElementById("Mean").SetAttribute("value", oAggReport.AverageAge.ToString)
        oDocument.GetElementById("AgeRange").SetAttribute("value", oAggReport.AgeRange)
        oDocument.GetElementById("OfThoseReportingGender").SetAttribute("value", oAggReport.SampleSizeReportingGender)

        'GIE report showing responses where there were observed differences by gender
        oDocument.GetElementById("OfThoseReportingGender").SetAttribute("value", oAggReport.SampleSizeReportingGender)

        oDocument.GetElementById("Norms").SetAttribute("value", oAggReport.Norms)
        oDocument.GetElementById("Comments").SetAttribute("value", oAggReport.Comments)

        'Set flags for displaying
        Dim sPCSMCSBonoSlopesScoresForSample As String = "^Sample^|"
        ' Each item is scale^score^raw score^norm^raw norm. The formatted parts use
        ' enUS_NumberFormatInfo; the raw parts come from string concatenation in the current
        ' culture. Example: PCS 45.678 against norm 50 gives PCS^45.68^45.678^50.00^50. With no
        ' condition benchmark the norm is the scale's own; otherwise it is the benchmark mean for
        ' that scale, with no gender and an age of -1.
        sPCSMCSBonoSlopesScoresForSample = sPCSMCSBonoSlopesScoresForSample & MakeOverallArrayItem("PCS", oAggReport.ReportTotal.PCSReportScale.AverageScore, If(oAggReport.ConditionBenchmark = "", oAggReport.ReportTotal.PCSReportScale.Norm, colItemBenchmarks.GetConditionBenchmark(colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark), "PCS", Nothing, -1).Mean)) & "|"
        sPCSMCSBonoSlopesScoresForSample = sPCSMCSBonoSlopesScoresForSample & MakeOverallArrayItem("MCS", oAggReport.ReportTotal.MCSReportScale.AverageScore, If(oAggReport.ConditionBenchmark = "", oAggReport.ReportTotal.MCSReportScale.Norm, colItemBenchmarks.GetConditionBenchmark(colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark), "MCS", Nothing, -1).Mean)) & "|"
        sPCSMCSBonoSlopesScoresForSample = sPCSMCSBonoSlopesScoresForSample & MakeOverallArrayItem("PF", oAggReport.ReportTotal.PFReportScale.AverageScore, If(oAggReport.ConditionBenchmark = "", oAggReport.ReportTotal.PFReportScale.Norm, colItemBenchmarks.GetConditionBenchmark(colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark), "PF", Nothing, -1).Mean)) & "|"
        sPCSMCSBonoSlopesScoresForSample = sPCSMCSBonoSlopesScoresForSample & MakeOverallArrayItem("RP", oAggReport.ReportTotal.RPReportScale.AverageScore, If(oAggReport.ConditionBenchmark = "", oAggReport.ReportTotal.RPReportScale.Norm, colItemBenchmarks.GetConditionBenchmark(colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark), "RP", Nothing, -1).Mean)) & "|"
        sPCSMCSBonoSlopesScoresForSample = sPCSMCSBonoSlopesScoresForSample & MakeOverallArrayItem("BP", oAggReport.ReportTotal.BPReportScale.AverageScore, If(oAggReport.ConditionBenchmark = "", oAggReport.ReportTotal.BPReportScale.Norm, colItemBenchmarks.GetConditionBenchmark(colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark), "BP", Nothing, -1).Mean)) & "|"
        sPCSMCSBonoSlopesScoresForSample = sPCSMCSBonoSlopesScoresForSample & MakeOverallArrayItem("GH", oAggReport.ReportTotal.GHReportScale.AverageScore, If(oAggReport.ConditionBenchmark = "", oAggReport.ReportTotal.GHReportScale.Norm, colItemBenchmarks.GetConditionBenchmark(colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark), "GH", Nothing, -1).Mean)) & "|"
        sPCSMCSBonoSlopesScoresForSample = sPCSMCSBonoSlopesScoresForSample & MakeOverallArrayItem("VT", oAggReport.ReportTotal.VTReportScale.AverageScore, If(oAggReport.ConditionBenchmark = "", oAggReport.ReportTotal.VTReportScale.Norm, colItemBenchmarks.GetConditionBenchmark(colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark), "VT", Nothing, -1).Mean)) & "|"
        sPCSMCSBonoSlopesScoresForSample = sPCSMCSBonoSlopesScoresForSample & MakeOverallArrayItem("SF", oAggReport.ReportTotal.SFReportScale.AverageScore, If(oAggReport.ConditionBenchmark = "", oAggReport.ReportTotal.SFReportScale.Norm, colItemBenchmarks.GetConditionBenchmark(colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark), "SF", Nothing, -1).Mean)) & "|"
        sPCSMCSBonoSlopesScoresForSample = sPCSMCSBonoSlopesScoresForSample & MakeOverallArrayItem("RE", oAggReport.ReportTotal.REReportScale.AverageScore, If(oAggReport.ConditionBenchmark = "", oAggReport.ReportTotal.REReportScale.Norm, colItemBenchmarks.GetConditionBenchmark(colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark), "RE", Nothing, -1).Mean)) & "|"
        ' The ten scales go in this fixed order after the ^Sample^ header item, each followed by a
        ' pipe.
        sPCSMCSBonoSlopesScoresForSample = sPCSMCSBonoSlopesScoresForSample & MakeOverallArrayItem("MH", oAggReport.ReportTotal.MHReportScale.AverageScore, If(oAggReport.ConditionBenchmark = "", oAggReport.ReportTotal.MHReportScale.Norm, colItemBenchmarks.GetConditionBenchmark(colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark), "MH", Nothing, -1).Mean)) & "|"

        ' The script splits this value on pipes and carets, so the item order and separators above
        ' must match what the page expects.
        oDocument.GetElementById("ScoresForTotalSample_GraphArray").SetAttribute("value", sPCSMCSBonoSlopesScoresForSample)

        'OVERALL REPORT, PAGE 3
        Dim sAggReportPieSummaryByGender As String = String.Empty

        ' Rows are built in the same ten-scale order and joined by pipes, with none after MH.
        ' Without a condition benchmark, the percentages are each scale's stored better, worse and
        ' same shares. With one, GetBenchmarkBetterWorse supplies them for the whole sample, with
        ' no gender given. MakeOverallPieRow takes them in better, worse, same order.
        If oAggReport.ConditionBenchmark = "" Then
            'This is a general population norm comparison.
            'Build each row of data in the Pie chart summary by gender table.
            '=======================
            'PCS
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.PCSReportBetterSameWorse.PercentBetter, oAggReport.ReportTotal.PCSReportBetterSameWorse.PercentWorse, oAggReport.ReportTotal.PCSReportBetterSameWorse.PercentSame, "PCS") & "|"
            '=======================
            'MCS
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.MCSReportBetterSameWorse.PercentBetter, oAggReport.ReportTotal.MCSReportBetterSameWorse.PercentWorse, oAggReport.ReportTotal.MCSReportBetterSameWorse.PercentSame, "MCS") & "|"
            '=======================
            'PF
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.PFReportBetterSameWorse.PercentBetter, oAggReport.ReportTotal.PFReportBetterSameWorse.PercentWorse, oAggReport.ReportTotal.PFReportBetterSameWorse.PercentSame, "PF") & "|"
            '=======================
            'RP
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.RPReportBetterSameWorse.PercentBetter, oAggReport.ReportTotal.RPReportBetterSameWorse.PercentWorse, oAggReport.ReportTotal.RPReportBetterSameWorse.PercentSame, "RP") & "|"
            '=======================
            'BP
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.BPReportBetterSameWorse.PercentBetter, oAggReport.ReportTotal.BPReportBetterSameWorse.PercentWorse, oAggReport.ReportTotal.BPReportBetterSameWorse.PercentSame, "BP") & "|"
            '=======================
            'GH
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.GHReportBetterSameWorse.PercentBetter, oAggReport.ReportTotal.GHReportBetterSameWorse.PercentWorse, oAggReport.ReportTotal.GHReportBetterSameWorse.PercentSame, "GH") & "|"
            '=======================
            'VT
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.VTReportBetterSameWorse.PercentBetter, oAggReport.ReportTotal.VTReportBetterSameWorse.PercentWorse, oAggReport.ReportTotal.VTReportBetterSameWorse.PercentSame, "VT") & "|"
            '=======================
            'SF
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.SFReportBetterSameWorse.PercentBetter, oAggReport.ReportTotal.SFReportBetterSameWorse.PercentWorse, oAggReport.ReportTotal.SFReportBetterSameWorse.PercentSame, "SF") & "|"
            '=======================
            'RE
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.REReportBetterSameWorse.PercentBetter, oAggReport.ReportTotal.REReportBetterSameWorse.PercentWorse, oAggReport.ReportTotal.REReportBetterSameWorse.PercentSame, "RE") & "|"
            '=======================
            'MH
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.MHReportBetterSameWorse.PercentBetter, oAggReport.ReportTotal.MHReportBetterSameWorse.PercentWorse, oAggReport.ReportTotal.MHReportBetterSameWorse.PercentSame, "MH")
        Else
            '=======================
            'PCS
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "PCS", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "PCS", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "PCS", Nothing), "PCS") & "|"
            '=======================
            'MCS
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "MCS", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "MCS", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "MCS", Nothing), "MCS") & "|"
            '=======================
            'PF
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "PF", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "PF", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "PF", Nothing), "PF") & "|"
            '=======================
            'RP
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "RP", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "RP", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "RP", Nothing), "RP") & "|"
            '=======================
            'BP
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "BP", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "BP", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "BP", Nothing), "BP") & "|"
            '=======================
            'GH
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "GH", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "GH", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "GH", Nothing), "GH") & "|"
            '=======================
            'VT
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "VT", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "VT", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "VT", Nothing), "VT") & "|"
            '=======================
            'SF
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "SF", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "SF", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "SF", Nothing), "SF") & "|"
            '=======================
            'RE
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "RE", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "RE", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "RE", Nothing), "RE") & "|"
            '=======================
            'MH
            '=======================
            sAggReportPieSummaryByGender = sAggReportPieSummaryByGender & MakeOverallPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "MH", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "MH", Nothing), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "MH", Nothing), "MH")
        End If

        'PCS MCS flag section
        oDocument.GetElementById("PCSMCSSummaryByGender_GraphArray").SetAttribute("value", sAggReportPieSummaryByGender)

        'DepressionFlags
        'If the Depression Screen norm existed, then show the Depression screen.
        oDocument.GetElementById("GeneralPopNorm").SetAttribute("value", oAggReport.ReportTotal.DepressionScreen.NormAtRisk.ToString("N", enUS_NumberFormatInfo))
        ' Next to the norm's at-risk share set just above, the sample's at-risk percentage is
        ' written as an N-formatted number using enUS_NumberFormatInfo.
        oDocument.GetElementById("ReportSample").SetAttribute("value", oAggReport.ReportTotal.DepressionScreen.PercentAtRisk.ToString("N", enUS_NumberFormatInfo))

        'SA report showing Medical Expenditure flags
        If oAggReport.ReportTotal.HasMedExpend = True Then
            ' The medical expenditure fields are written only when HasMedExpend is True; otherwise
            ' this method leaves those inputs as they are.
            oDocument.GetElementById("HasMedExpend").SetAttribute("value", "true")
            ' CInt rounds the average to a whole number, with halves going to the even number:
            ' 1234.5 becomes 1234 and 1235.5 becomes 1236.
            oDocument.GetElementById("MedExpendReportSample").SetAttribute("value", CInt(oAggReport.ReportTotal.MedExpendReportSample.AverageScore))
            oDocument.GetElementById("MedExpendReportSamplePercentile").SetAttribute("value", oAggReport.ReportTotal.MedExpendReportSamplePercentile)
            oDocument.GetElementById("MedExpendReportSampleFemale").SetAttribute("value", CInt(oAggReport.ReportTotal.MedExpendReportSampleFemale.AverageScore))
            oDocument.GetElementById("MedExpendReportSamplePercentileFemale").SetAttribute("value", oAggReport.ReportTotal.MedExpendReportSamplePercentileFemale)
            oDocument.GetElementById("MedExpendReportSampleMale").SetAttribute("value", CInt(oAggReport.ReportTotal.MedExpendReportSampleMale.AverageScore))
            oDocument.GetElementById("MedExpendReportSamplePercentileMale").SetAttribute("value", oAggReport.ReportTotal.MedExpendReportSamplePercentileMale)
            oDocument.GetElementById("MedExpendReportSampleGeneral").SetAttribute("value", oAggReport.ReportTotal.MedExpendReportSampleGeneral)

            Dim sAggReportMedicalExpenditure As String = ""
            Dim iLoop As Integer
            ' Male and female age groups are paired by index, so the female list needs at least as
            ' many entries as the male one.
            For iLoop = 0 To oAggReport.ReportTotal.MedExpendMaleAgeGroups.Count - 1
                Dim RM As AggReportAgeGroup = New AggReportAgeGroup
                Dim RF As AggReportAgeGroup = New AggReportAgeGroup

                RM = oAggReport.ReportTotal.MedExpendMaleAgeGroups(iLoop)
                RF = oAggReport.ReportTotal.MedExpendFemaleAgeGroups(iLoop)

                'MedExpend only shows 2 columns
                If sAggReportMedicalExpenditure <> "" Then sAggReportMedicalExpenditure = sAggReportMedicalExpenditure + "|"
                ' Each row is age^male average^male count^female average^female count, and rows
                ' are joined by pipes with none at the end. Example: a male average of 1234.5 over
                ' 12 and a female average of 980 over 15 give label^1,234.50^12^980.00^15, so a
                ' formatted part can contain a thousands comma.
                sAggReportMedicalExpenditure = sAggReportMedicalExpenditure + RM.AgeDescription & "^" & RM.AverageScore.ToString("N", enUS_NumberFormatInfo) & "^" & RM.SampleSize

                sAggReportMedicalExpenditure = sAggReportMedicalExpenditure + "^" & RF.AverageScore.ToString("N", enUS_NumberFormatInfo) & "^" & RF.SampleSize


            Next
            oDocument.GetElementById("MedExpendArray").SetAttribute("value", sAggReportMedicalExpenditure)
            ' The taller movie height is set only together with the expenditure data.
            oDocument.GetElementById("FlashMovieHeight").SetAttribute("value", "1700")
        End If

        ' Runs last, so the script reads every value set above.
        oDocument.InvokeScript("RunReport")

    End Sub

    ''' <summary>
    ''' Returns scale^score^raw score^norm^raw norm with no trailing separator; callers add the
    ''' pipe. Example: a score of 1234.5 gives 1,234.50 followed by 1234.5.
    ''' </summary>
    Private Function MakeOverallArrayItem(ByVal Scale As String, ByVal scoreValue As Double, ByVal normValue As Double) As String
        Dim sArrayItem As String = String.Empty
        sArrayItem = sArrayItem & Scale

        sArrayItem = sArrayItem & "^" & scoreValue.ToString("N", enUS_NumberFormatInfo) & "^" & scoreValue
        sArrayItem = sArrayItem & "^" & normValue.ToString("N", enUS_NumberFormatInfo) & "^" & normValue

        Return sArrayItem
    End Function

    ''' <summary>
    ''' Returns better^better^worse^worse^same^same^scale, with each percentage rounded to a whole
    ''' number and halves going to even. Example: 62.4, 30.5, 7.1 and PF give 62^62^30^30^7^7^PF.
    ''' The rounded values are not rebalanced, so they need not sum to 100.
    ''' </summary>
    Private Function MakeOverallPieRow(ByVal percentAbove As Double, ByVal percentBelow As Double, ByVal percentAt As Double, ByVal Scale As String) As String
        Dim sRowString As String = String.Empty
        sRowString = Math.Round(percentAbove, 0) & "^" & Math.Round(percentAbove, 0) & "^"
        sRowString = sRowString & Math.Round(percentBelow, 0) & "^" & Math.Round(percentBelow, 0) & "^"
        sRowString = sRowString & Math.Round(percentAt, 0) & "^" & Math.Round(percentAt, 0) & "^"

        sRowString = sRowString & Scale

        Return sRowString
    End Function

    ''' <summary>
    ''' Fills the age page's hidden inputs and builds one array per age group for PCS and one for
    ''' MCS, then calls RunReport. Unlike the overall page, it sets no BaseSurveyType.
    ''' </summary>
    Private Sub loadAgeReportElements(ByVal oDocument As HtmlDocument)
        'Populate a javascript array variable with data for our flash charts.
        'The array is populated into a hidden html input field, which will be read by the javacript and loaded into a flash chart.
        'the javascript will loop through each array item, creating a page of charts.
        oDocument.GetElementById("ReportTitle").SetAttribute("value", oAggReport.ReportTitle)
        oDocument.GetElementById("SurveyName").SetAttribute("value", oCurrentSurvey.SurveyName)
        oDocument.GetElementById("ReportDate").SetAttribute("value", Now.ToShortDateString)
        oDocument.GetElementById("ReportDateRange").SetAttribute("value", oAggReport.ReportDateRange)
        oDocument.GetElementById("Timepoint").SetAttribute("value", oAggReport.GetTimepointDescription)
        oDocument.GetElementById("ConditionBenchmark").SetAttribute("value", oAggReport.ConditionBenchmark)
        oDocument.GetElementById("SampleSize").SetAttribute("value", oAggReport.SampleSize.ToString)
        oDocument.GetElementById("Male").SetAttribute("value", oAggReport.PercentMale.ToString & "- (" & oAggReport.SampleSizeMale.ToString & ")")
        oDocument.GetElementById("Female").SetAttribute("value", oAggReport.PercentFemale.ToString & "- (" & oAggReport.SampleSizeFemale.ToString & ")")
        oDocument.GetElementById("Mean").SetAttribute("value", oAggReport.AverageAge.ToString)
        oDocument.GetElementById("AgeRange").SetAttribute("value", oAggReport.AgeRange)
        oDocument.GetElementById("OfThoseReportingGender").SetAttribute("value", oAggReport.SampleSizeReportingGender)

        oDocument.GetElementById("Norms").SetAttribute("value", oAggReport.Norms)
        oDocument.GetElementById("Comments").SetAttribute("value", oAggReport.Comments)

        Dim sAggReportPCSGenBonoArray As String = ""
        Dim sAggReportMCSGenBonoArray As String

        'we want to loop through the tables and load the report data into an array
        'that will eventually be loaded into flash objects


        Dim oBenchmark As Benchmark = Nothing
        ' Both loops share oBenchmark, which is fetched again for each group only when a condition
        ' benchmark is set. Without one, each group's own Norm is used.
        With oAggReport.ReportByAge
            'PCS Bono Slopes
            For Each RG As AggReportAgeGroup In .PCSAgeGroups
                ' A pipe goes before every group except the first, so the string has no trailing
                ' separator.
                If sAggReportPCSGenBonoArray <> "" Then sAggReportPCSGenBonoArray = sAggReportPCSGenBonoArray & "|"
                ' With a condition benchmark, the benchmark is looked up for the group's AgeStart
                ' instead of the -1 used on the overall page.
                If oAggReport.ConditionBenchmark <> "" Then
                    'Retrieve the proper condition benchmark
                    oBenchmark = colItemBenchmarks.GetConditionBenchmark(colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark), "PCS", Nothing, RG.AgeStart)
                End If
                ' Each group gives label^average^raw average^norm^sample size. Example: an average
                ' of 47.25 against a norm of 50 over 30 people gives label^47.25^47.25^50.00^30.
                sAggReportPCSGenBonoArray = sAggReportPCSGenBonoArray & RG.AgeDescription & "^" & RG.AverageScore.ToString("N", enUS_NumberFormatInfo) & "^" & RG.AverageScore & "^" & If(oAggReport.ConditionBenchmark <> "", oBenchmark.Mean.ToString("N", enUS_NumberFormatInfo), RG.Norm.ToString("N", enUS_NumberFormatInfo)) & "^" & RG.SampleSize
            Next

            sAggReportMCSGenBonoArray = ""
            'MCS Bono Slopes
            For Each RG As AggReportAgeGroup In .MCSAgeGroups
                If sAggReportMCSGenBonoArray <> "" Then sAggReportMCSGenBonoArray = sAggReportMCSGenBonoArray & "|"
                ' Same lookup as for PCS, this time for the MCS scale at the group's AgeStart.
                If oAggReport.ConditionBenchmark <> "" Then
                    'Retrieve the proper condition benchmark
                    oBenchmark = colItemBenchmarks.GetConditionBenchmark(colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark), "MCS", Nothing, RG.AgeStart)
                End If
                sAggReportMCSGenBonoArray = sAggReportMCSGenBonoArray & RG.AgeDescription & "^" & RG.AverageScore.ToString("N", enUS_NumberFormatInfo) & "^" & RG.AverageScore & "^" & If(oAggReport.ConditionBenchmark <> "", oBenchmark.Mean.ToString("N", enUS_NumberFormatInfo), RG.Norm.ToString("N", enUS_NumberFormatInfo)) & "^" & RG.SampleSize

            Next


        End With

        ' The header item ^^Sample^^# in Sample comes first. With no age groups, the value is only
        ' that header and a pipe.
        oDocument.GetElementById("PCSArray").SetAttribute("value", "^^Sample^^# in Sample|" & sAggReportPCSGenBonoArray)
        oDocument.GetElementById("MCSArray").SetAttribute("value", "^^Sample^^# in Sample|" & sAggReportMCSGenBonoArray)

        ' Runs after both arrays are in place.
        oDocument.InvokeScript("RunReport")
    End Sub

    ''' <summary>
    ''' Fills the gender page's hidden inputs, four better/same/worse rows, male and female
    ''' ten-scale arrays and per-gender depression screen values, then calls RunReport.
    ''' </summary>
    Private Sub loadGenderReportElements(ByVal oDocument As HtmlDocument)
        'Populate a javascript array variable with data for our flash charts.
        'The array is populated into a hidden html input field, which will be read by the javacript and loaded into a flash chart.
        'the javascript will loop through each array item, creating a page of charts.
        oDocument.GetElementById("ReportTitle").SetAttribute("value", oAggReport.ReportTitle)
        oDocument.GetElementById("SurveyName").SetAttribute("value", oCurrentSurvey.SurveyName)
        oDocument.GetElementById("ReportDate").SetAttribute("value", Now.ToShortDateString)
        oDocument.GetElementById("ReportDateRange").SetAttribute("value", oAggReport.ReportDateRange)
        oDocument.GetElementById("Timepoint").SetAttribute("value", oAggReport.GetTimepointDescription)
        oDocument.GetElementById("ConditionBenchmark").SetAttribute("value", oAggReport.ConditionBenchmark)
        oDocument.GetElementById("SampleSize").SetAttribute("value", oAggReport.SampleSize.ToString)
        oDocument.GetElementById("Male").SetAttribute("value", oAggReport.PercentMale.ToString & "- (" & oAggReport.SampleSizeMale.ToString & ")")
        oDocument.GetElementById("Female").SetAttribute("value", oAggReport.PercentFemale.ToString & "- (" & oAggReport.SampleSizeFemale.ToString & ")")
        oDocument.GetElementById("Mean").SetAttribute("value", oAggReport.AverageAge.ToString)
        oDocument.GetElementById("AgeRange").SetAttribute("value", oAggReport.AgeRange)
        oDocument.GetElementById("OfThoseReportingGender").SetAttribute("value", oAggReport.SampleSizeReportingGender)

        oDocument.GetElementById("Norms").SetAttribute("value", oAggReport.Norms)
        oDocument.GetElementById("Comments").SetAttribute("value", oAggReport.Comments)

        'these are to be used for SF12 BarGraphs
        Dim sPCSMaleBarGraphArray As String = String.Empty
        Dim sMCSMaleBarGraphArray As String = String.Empty

        Dim sPCSFemaleBarGraphArray As String = String.Empty
        Dim sMCSFemaleBarGraphArray As String = String.Empty

        'PCS MCS flag section
        'This is the Summary by gender with Pie charts report
        If oAggReport.ConditionBenchmark = "" Then
            'This is a general population norm comparison.
            'Build each row of data in the Pie chart summary by gender table.
            sPCSMaleBarGraphArray = MakeGenderPieRow(oAggReport.ReportByGender.PCSReportBetterSameWorseMale.PercentBetter, oAggReport.ReportByGender.PCSReportBetterSameWorseMale.PercentSame, oAggReport.ReportByGender.PCSReportBetterSameWorseMale.PercentWorse)
            ' Each row passes the better, same and worse shares from ReportByGender's male or
            ' female comparison. MakeGenderPieRow reorders them to better, worse, same.
            sMCSMaleBarGraphArray = MakeGenderPieRow(oAggReport.ReportByGender.MCSReportBetterSameWorseMale.PercentBetter, oAggReport.ReportByGender.MCSReportBetterSameWorseMale.PercentSame, oAggReport.ReportByGender.MCSReportBetterSameWorseMale.PercentWorse)
            sPCSFemaleBarGraphArray = MakeGenderPieRow(oAggReport.ReportByGender.PCSReportBetterSameWorseFemale.PercentBetter, oAggReport.ReportByGender.PCSReportBetterSameWorseFemale.PercentSame, oAggReport.ReportByGender.PCSReportBetterSameWorseFemale.PercentWorse)
            sMCSFemaleBarGraphArray = MakeGenderPieRow(oAggReport.ReportByGender.MCSReportBetterSameWorseFemale.PercentBetter, oAggReport.ReportByGender.MCSReportBetterSameWorseFemale.PercentSame, oAggReport.ReportByGender.MCSReportBetterSameWorseFemale.PercentWorse)
        Else
            'The This is a condition benchmark norms comparison. Calculate total percent.
            sPCSMaleBarGraphArray = MakeGenderPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "PCS", Benchmarks.Gender.Men), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "PCS", Benchmarks.Gender.Men), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "PCS", Benchmarks.Gender.Men))
            sMCSMaleBarGraphArray = MakeGenderPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "MCS", Benchmarks.Gender.Men), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "MCS", Benchmarks.Gender.Men), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "MCS", Benchmarks.Gender.Men))
            sPCSFemaleBarGraphArray = MakeGenderPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "PCS", Benchmarks.Gender.Women), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "PCS", Benchmarks.Gender.Women), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "PCS", Benchmarks.Gender.Women))
            sMCSFemaleBarGraphArray = MakeGenderPieRow(oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Better, "MCS", Benchmarks.Gender.Women), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Same, "MCS", Benchmarks.Gender.Women), oAggReport.ReportTotal.GetBenchmarkBetterWorse(AggReportTotal.ScoreType.Worse, "MCS", Benchmarks.Gender.Women))
        End If
        ' Each of the four fields holds a single row with no scale name, unlike the overall pie
        ' rows.
        oDocument.GetElementById("PCSMaleArray").SetAttribute("value", sPCSMaleBarGraphArray)
        oDocument.GetElementById("MCSMaleArray").SetAttribute("value", sMCSMaleBarGraphArray)

        oDocument.GetElementById("PCSFemaleArray").SetAttribute("value", sPCSFemaleBarGraphArray)
        oDocument.GetElementById("MCSFemaleArray").SetAttribute("value", sMCSFemaleBarGraphArray)

        ' The pie rows above test for an empty ConditionBenchmark, while the ten-scale arrays
        ' below test this ID against -1 to choose between the benchmark mean and each gender's
        ' Norm.
        Dim iBenchMarkID As Integer = colItemBenchmarks.GetConditionBenchmarkID(oAggReport.ConditionBenchmark)
        'Now we must get a string that has both male and female bar graph arrays
        Dim SF12MaleBarGraphArray As String = "^^Sample^^Norm|"
        ' Items follow the ^^Sample^^Norm header in the same ten-scale order as the overall page,
        ' each followed by a pipe. Benchmark means are fetched for Men with an age of -1.
        SF12MaleBarGraphArray = SF12MaleBarGraphArray & MakeGenderArrayItem("PCS", oAggReport.ReportByGender.PCSReportScaleMale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "PCS", Benchmarks.Gender.Men, -1).Mean, oAggReport.ReportByGender.PCSReportScaleMale.Norm)) & "|"
        SF12MaleBarGraphArray = SF12MaleBarGraphArray & MakeGenderArrayItem("MCS", oAggReport.ReportByGender.MCSReportScaleMale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "MCS", Benchmarks.Gender.Men, -1).Mean, oAggReport.ReportByGender.MCSReportScaleMale.Norm)) & "|"
        SF12MaleBarGraphArray = SF12MaleBarGraphArray & MakeGenderArrayItem("PF", oAggReport.ReportByGender.PFReportScaleMale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "PF", Benchmarks.Gender.Men, -1).Mean, oAggReport.ReportByGender.PFReportScaleMale.Norm)) & "|"
        SF12MaleBarGraphArray = SF12MaleBarGraphArray & MakeGenderArrayItem("RP", oAggReport.ReportByGender.RPReportScaleMale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "RP", Benchmarks.Gender.Men, -1).Mean, oAggReport.ReportByGender.RPReportScaleMale.Norm)) & "|"
        SF12MaleBarGraphArray = SF12MaleBarGraphArray & MakeGenderArrayItem("BP", oAggReport.ReportByGender.BPReportScaleMale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "BP", Benchmarks.Gender.Men, -1).Mean, oAggReport.ReportByGender.BPReportScaleMale.Norm)) & "|"
        SF12MaleBarGraphArray = SF12MaleBarGraphArray & MakeGenderArrayItem("GH", oAggReport.ReportByGender.GHReportScaleMale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "GH", Benchmarks.Gender.Men, -1).Mean, oAggReport.ReportByGender.GHReportScaleMale.Norm)) & "|"
        SF12MaleBarGraphArray = SF12MaleBarGraphArray & MakeGenderArrayItem("VT", oAggReport.ReportByGender.VTReportScaleMale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "VT", Benchmarks.Gender.Men, -1).Mean, oAggReport.ReportByGender.VTReportScaleMale.Norm)) & "|"
        SF12MaleBarGraphArray = SF12MaleBarGraphArray & MakeGenderArrayItem("SF", oAggReport.ReportByGender.SFReportScaleMale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "SF", Benchmarks.Gender.Men, -1).Mean, oAggReport.ReportByGender.SFReportScaleMale.Norm)) & "|"
        SF12MaleBarGraphArray = SF12MaleBarGraphArray & MakeGenderArrayItem("RE", oAggReport.ReportByGender.REReportScaleMale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "RE", Benchmarks.Gender.Men, -1).Mean, oAggReport.ReportByGender.REReportScaleMale.Norm)) & "|"
        SF12MaleBarGraphArray = SF12MaleBarGraphArray & MakeGenderArrayItem("MH", oAggReport.ReportByGender.MHReportScaleMale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "MH", Benchmarks.Gender.Men, -1).Mean, oAggReport.ReportByGender.MHReportScaleMale.Norm)) & "|"
        oDocument.GetElementById("SF12MaleArray").SetAttribute("value", SF12MaleBarGraphArray)

        'Build the female SF12 array
        Dim SF12FemaleBarGraphArray As String = "^^Sample^^Norm|"
        ' The female array mirrors the male one, using Women and the female scale results.
        SF12FemaleBarGraphArray = SF12FemaleBarGraphArray & MakeGenderArrayItem("PCS", oAggReport.ReportByGender.PCSReportScaleFemale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "PCS", Benchmarks.Gender.Women, -1).Mean, oAggReport.ReportByGender.PCSReportScaleFemale.Norm)) & "|"
        SF12FemaleBarGraphArray = SF12FemaleBarGraphArray & MakeGenderArrayItem("MCS", oAggReport.ReportByGender.MCSReportScaleFemale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "MCS", Benchmarks.Gender.Women, -1).Mean, oAggReport.ReportByGender.MCSReportScaleFemale.Norm)) & "|"
        SF12FemaleBarGraphArray = SF12FemaleBarGraphArray & MakeGenderArrayItem("PF", oAggReport.ReportByGender.PFReportScaleFemale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "PF", Benchmarks.Gender.Women, -1).Mean, oAggReport.ReportByGender.PFReportScaleFemale.Norm)) & "|"
        SF12FemaleBarGraphArray = SF12FemaleBarGraphArray & MakeGenderArrayItem("RP", oAggReport.ReportByGender.RPReportScaleFemale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "RP", Benchmarks.Gender.Women, -1).Mean, oAggReport.ReportByGender.RPReportScaleFemale.Norm)) & "|"
        SF12FemaleBarGraphArray = SF12FemaleBarGraphArray & MakeGenderArrayItem("BP", oAggReport.ReportByGender.BPReportScaleFemale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "BP", Benchmarks.Gender.Women, -1).Mean, oAggReport.ReportByGender.BPReportScaleFemale.Norm)) & "|"
        SF12FemaleBarGraphArray = SF12FemaleBarGraphArray & MakeGenderArrayItem("GH", oAggReport.ReportByGender.GHReportScaleFemale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "GH", Benchmarks.Gender.Women, -1).Mean, oAggReport.ReportByGender.GHReportScaleFemale.Norm)) & "|"
        SF12FemaleBarGraphArray = SF12FemaleBarGraphArray & MakeGenderArrayItem("VT", oAggReport.ReportByGender.VTReportScaleFemale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "VT", Benchmarks.Gender.Women, -1).Mean, oAggReport.ReportByGender.VTReportScaleFemale.Norm)) & "|"
        SF12FemaleBarGraphArray = SF12FemaleBarGraphArray & MakeGenderArrayItem("SF", oAggReport.ReportByGender.SFReportScaleFemale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "SF", Benchmarks.Gender.Women, -1).Mean, oAggReport.ReportByGender.SFReportScaleFemale.Norm)) & "|"
        SF12FemaleBarGraphArray = SF12FemaleBarGraphArray & MakeGenderArrayItem("RE", oAggReport.ReportByGender.REReportScaleFemale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "RE", Benchmarks.Gender.Women, -1).Mean, oAggReport.ReportByGender.REReportScaleFemale.Norm)) & "|"
        SF12FemaleBarGraphArray = SF12FemaleBarGraphArray & MakeGenderArrayItem("MH", oAggReport.ReportByGender.MHReportScaleFemale.AverageScore, If(iBenchMarkID <> -1, colItemBenchmarks.GetConditionBenchmark(iBenchMarkID, "MH", Benchmarks.Gender.Women, -1).Mean, oAggReport.ReportByGender.MHReportScaleFemale.Norm)) & "|"
        oDocument.GetElementById("SF12FemaleArray").SetAttribute("value", SF12FemaleBarGraphArray)

        'If the Depression Screen norm existed, then show the Depression screen.
        'This is very similar to a normal general population screening.
        'depression screen male
        oDocument.GetElementById("MaleGeneralPopulationNorm").SetAttribute("value", oAggReport.ReportByGender.DepressionScreenMale.NormAtRisk.ToString("N", enUS_NumberFormatInfo))
        ' Each gender's depression screen provides the norm's and the sample's at-risk shares,
        ' formatted with enUS_NumberFormatInfo.
        oDocument.GetElementById("MaleReportSample").SetAttribute("value", oAggReport.ReportByGender.DepressionScreenMale.PercentAtRisk.ToString("N", enUS_NumberFormatInfo))

        'depression screen female
        oDocument.GetElementById("FemaleGeneralPopulationNorm").SetAttribute("value", oAggReport.ReportByGender.DepressionScreenFemale.NormAtRisk.ToString("N", enUS_NumberFormatInfo))
        ' Written the same way for women as for men.
        oDocument.GetElementById("FemaleReportSample").SetAttribute("value", oAggReport.ReportByGender.DepressionScreenFemale.PercentAtRisk.ToString("N", enUS_NumberFormatInfo))

        ' Called last, once every field above holds its value.
        oDocument.InvokeScript("RunReport")

    End Sub

    ''' <summary>
    ''' Uses the same format as MakeOverallArrayItem: scale^score^raw score^norm^raw norm. Example:
    ''' MCS 52 against a norm of 50 gives MCS^52.00^52^50.00^50.
    ''' </summary>
    Private Function MakeGenderArrayItem(ByVal Scale As String, ByVal scoreValue As Double, ByVal normValue As Double) As String
        Dim sArrayItem As String = String.Empty
        sArrayItem = sArrayItem & Scale

        sArrayItem = sArrayItem & "^" & scoreValue.ToString("N", enUS_NumberFormatInfo) & "^" & scoreValue
        sArrayItem = sArrayItem & "^" & normValue.ToString("N", enUS_NumberFormatInfo) & "^" & normValue

        Return sArrayItem
    End Function

    ''' <summary>
    ''' Takes better, same, worse but emits better, worse, same, each rounded to a whole number and
    ''' written twice, with no scale and no trailing caret. Example: 55.5, 20.2 and 24.3 give
    ''' 56^56^24^24^20^20, since 55.5 rounds to the even 56.
    ''' </summary>
    Private Function MakeGenderPieRow(ByVal percentAbove As Double, ByVal percentAt As Double, ByVal percentBelow As Double) As String
        Dim sRowString As String = String.Empty
        sRowString = Math.Round(percentAbove, 0) & "^" & Math.Round(percentAbove, 0) & "^"
        sRowString = sRowString & Math.Round(percentBelow, 0) & "^" & Math.Round(percentBelow, 0) & "^"
        sRowString = sRowString & Math.Round(percentAt, 0) & "^" & Math.Round(percentAt, 0)
        Return sRowString
    End Function
End Class
