' Lets the user choose a report type, a date range, an optional timepoint and a benchmark, then
' builds the shared oAggReport object and runs it against the open project's survey data. On load,
' the timepoint dropdown is filled first because it sets the flag that controls timepoint options.
' The report types offered depend on the project. When OK is clicked, the choices are copied onto
' a fresh AggregateReport, its data is loaded and the sample sizes are checked. Tabular types save
' a CSV export; the others show the HTML report template in the web browser form. Option Compare
' Text makes the string Select Case matches below case-insensitive.
Option Compare Text

Public Class frmAggReport

    ''' <summary>
    ''' Set to True by PopulateTimepointDropdown only when the data holds more than one distinct
    ''' timepoint, with empty and null counted as one value. It decides whether the timepoint combo
    ''' is enabled, whether "Tabular Data By Timepoint" is offered, and whether the title gets a
    ''' timepoint suffix.
    ''' </summary>
    Private bShowTimepointDropdown As Boolean = False

    ''' <summary>
    ''' The timepoint dropdown must be populated before the flag is read a few lines below.
    ''' </summary>
    Private Sub frmAggReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtMinDate As Date, dtMaxDate As Date

        'Fill the Timepoint combo box
        PopulateTimepointDropdown()
        If (bShowTimepointDropdown = False) Then
            cboTimepoint.Enabled = False
            txtTimepoint.Enabled = False
        End If

        'Get the min and max survey dates from the database
        modDBAccess.OpenConnection(oCurrentProject.ProjectPath)
        ' If the query fails or returns no usable date, such as on an empty table, the catch falls
        ' back to today's date.
        Try
            dtMinDate = modDBAccess.ExecuteSQLReturnScalar("SELECT Min(SurveyDate) FROM SurveyData")
        Catch ex As Exception
            dtMinDate = Date.Now
        End Try
        Try
            dtMaxDate = modDBAccess.ExecuteSQLReturnScalar("SELECT Max(SurveyDate) FROM SurveyData")
        Catch ex As Exception
            dtMaxDate = Date.Now
        End Try

        'Populate the Benchmark Dropdown
        PopulateBenchmarkDropdown()
        DetermineBenchmarkDropdownVisibility()

        ' The pickers start at the full span of survey dates in the project.
        dtStartDate.Value = dtMinDate
        dtEndDate.Value = dtMaxDate

        lblDateRange.Text = FormatDateTime(dtMinDate, DateFormat.ShortDate).ToString & " - " & FormatDateTime(dtMaxDate, DateFormat.ShortDate).ToString

        'Determine whether to display all the reporting options or just the data table option...
        'based on the CollectMemberInfoFlag in the project
        If oCurrentProject.CollectMemberInfoFlag = True Then
            ' Age and gender reports are offered only when the project collects member
            ' information.
            cboReportType.Items.AddRange(New Object() {"SF Comparison for Total Sample", "Scores By Age Group", "Scores By Gender", "Tabular Data"})
        Else
            cboReportType.Items.AddRange(New Object() {"SF Comparison for Total Sample", "Tabular Data"})
        End If

        If bShowTimepointDropdown = True Then
            cboReportType.Items.AddRange(New Object() {"Tabular Data By Timepoint"})
        End If

        ' Setting SelectedIndex raises cboReportType_SelectedIndexChanged, which fills the title
        ' and sets the timepoint and benchmark control states.
        cboReportType.SelectedIndex = 0

        modDBAccess.CloseConnection()

        FillInReportTitle()
    End Sub

    Private Sub frmAggReport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the "The_Main_Menu" topic in the help file at sHelpPath.
                System.Windows.Forms.Help.ShowHelp(Me, sHelpPath, HelpNavigator.Topic, "The_Main_Menu")
        End Select
    End Sub

    ''' <summary>
    ''' The benchmark panel is shown only for the listed survey IDs, and only when the project has
    ''' at least one benchmark.
    ''' </summary>
    Private Sub DetermineBenchmarkDropdownVisibility()
        Select Case oCurrentProject.SurveyID
            Case 2, 4, 11, 12, 13, 14 'For Condition Specific instruments with a benchmark, only show benchmark dropdown if there are benchmarks in the project
                If oCurrentProject.ProjectBenchmarks.Count > 0 Then
                    pnlConditionBenchmarks.Show()
                Else
                    pnlConditionBenchmarks.Hide()
                End If
            Case Else 'For Generic instruments, and the instruments that we're not committing to doing CMS on, don't show the benchmark dropdown
                pnlConditionBenchmarks.Hide()
        End Select

    End Sub

    ''' <summary>
    ''' timepointValue of Nothing means all timepoints. Any exception during loading, export or
    ''' display is caught at the end and shown in a message box.
    ''' </summary>
    Private Sub GenerateAggregateReport(Optional ByVal timepointValue As String = Nothing)
        Dim xmlDoc As New Xml.XmlDocument
        Dim strXMLExport As String, fsOutput As System.IO.FileStream = Nothing, sTemp As String = String.Empty
        Dim sReportType As String, sSampleSize As String = "N/A", sAgeSampleSize As String = "N/A", sMaleSampleSize As String = "N/A"
        Dim sFinalFileName As String = String.Empty, sSubFolder As String = String.Empty
        Dim sProjectName As String = "", sFinalFilePath As String = ""

        oAggReport.StartDate = dtStartDate.Value.ToShortDateString
        oAggReport.EndDate = dtEndDate.Value.ToShortDateString
        oAggReport.ReportTitle = txtReportTitle.Text

        ' This overwrites the raw comments set in btnOK_Click with URL-encoded text in which line
        ' breaks become <br/>, so "a" CRLF "b" becomes "a%3cbr%2f%3eb". Empty comments keep the
        ' raw value.
        If txtComments.Text <> "" Then oAggReport.Comments = System.Web.HttpUtility.UrlEncode(Replace(txtComments.Text, vbCrLf, "<br/>"))
        If InStr(UCase(oCurrentSurvey.ScoringModule), "SF36") > 0 Then
            oAggReport.BaseSurveyType = "SF36"
        End If

        oAggReport.Norms = oCurrentProject.NormSet

        'Populate the datasets for selected records
        Try
            oAggReport.LoadData(timepointValue)
            sSampleSize = oAggReport.SampleSize

            ' SampleSize is compared as text, so only the exact string "0" stops here.
            If sSampleSize = "0" Then
                MsgBox("The Report Criteria you selected resulted in no data found. Ensure that you have entered the correct date range and try again.", MsgBoxStyle.Information, "Unable to generate report")
                Exit Sub
            End If

            ' Age and gender reports check their own subset counts, because the total can be
            ' positive while no record has a known age or gender.
            Select Case oAggReport.ReportType
                Case "age"
                    sAgeSampleSize = oAggReport.SampleSizeAge
                    ' CInt throws on non-numeric text; the outer Catch reports it.
                    If CInt(sAgeSampleSize) < 1 Then
                        MsgBox("The number of records in which age is known is too low to produce an aggregate report.", MsgBoxStyle.Information, "Unable to generate report")
                        Exit Sub
                    End If
                Case "gender"
                    sMaleSampleSize = oAggReport.SampleSizeReportingGender
                    If CInt(sMaleSampleSize) < 1 Then
                        MsgBox("The number of records in which gender is known is too low to produce an aggregate report.", MsgBoxStyle.Information, "Unable to generate report")
                        Exit Sub
                    End If
                Case Else 'Table
                    If CInt(sSampleSize) < 1 Then
                        MsgBox("The report criteria must generate at least " & (1).ToString & " record(s) in order to generate a report.", MsgBoxStyle.Information, "Unable to generate report")
                        Exit Sub
                    End If
            End Select

            'For reportType 'Table' or 'Timepoint Table', output the data in the table as XML, and jump into saving it to a data file
            'For the other report types, fill in the XML and HTML templates with the aggregated data

            Select Case oAggReport.ReportType
                Case "overall"
                    oAggReport.ReportTotal.MakeReport()
                Case "age"
                    oAggReport.ReportByAge.MakeReport()
                Case "gender"
                    oAggReport.ReportByGender.MakeReport()
                Case "table"
                    oAggReport.TabularData.MakeReport()
                    ' The MakeExport text is written unchanged into the .csv file.
                    strXMLExport = oAggReport.TabularData.MakeExport

                    'Save the exported file 
                    sProjectName = ReplaceSpecialCharacters(oCurrentProject.ProjectName, "_")
                    ' The default folder is a per-project folder under the user's Documents, named
                    ' with special characters in the project name replaced by underscores.
                    sSubFolder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\DraleTra Incorporated\Health Outcomes Scoring Software 5.0\" & sProjectName & "\"

                    With SaveFileDialog1
                        .Filter = "Comma seperated files (*.csv)|*.csv"
                        .FilterIndex = 1
                        .DefaultExt = ".csv"
                        .AddExtension = True
                        .FileName = sProjectName & "_TabledData.csv"
                        .InitialDirectory = sSubFolder
                    End With

                    ' Cancelling the dialog skips the save without any message.
                    If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' False overwrites an existing file instead of appending to it.
                        My.Computer.FileSystem.WriteAllText(SaveFileDialog1.FileName, strXMLExport, False)
                        MsgBox("Your data file has successfully been saved to """ & SaveFileDialog1.FileName & """.", MsgBoxStyle.OkOnly, "Data File Saved")
                    End If
                Case "timepointtable"
                    oAggReport.TimepointTabularData.MakeReport()
                    strXMLExport = oAggReport.TimepointTabularData.MakeExport

                    'Save the exported file 
                    sProjectName = ReplaceSpecialCharacters(oCurrentProject.ProjectName, "_")
                    sSubFolder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\DraleTra Incorporated\Health Outcomes Scoring Software 5.0\" & sProjectName & "\"

                    With SaveFileDialog1
                        .Filter = "Comma seperated files (*.csv)|*.csv"
                        .FilterIndex = 1
                        .DefaultExt = ".csv"
                        .AddExtension = True
                        .FileName = sProjectName & "_TimepointTabledData.csv"
                        .InitialDirectory = sSubFolder
                    End With

                    If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        My.Computer.FileSystem.WriteAllText(SaveFileDialog1.FileName, strXMLExport, False)
                        MsgBox("Your data file has successfully been saved to """ & SaveFileDialog1.FileName & """.", MsgBoxStyle.OkOnly, "Data File Saved")
                    End If
            End Select

            'Save the report template file and diaply the HTML report template file for age, gender and total
            'table reporting options handled earlier
            Select Case oAggReport.ReportType
                ' Tabular types stop here because their output was already saved above.
                Case "table", "timepointtable"
                Case Else
                    oCurrentProject.ProjectAction = "Aggregate"

                    frmWebBrowser.WindowState = FormWindowState.Maximized
                    frmWebBrowser.WebBrowser1.Navigate(oAggReport.ReportTemplate)
                    ' The form becomes an MDI child of the main window and is shown alongside the
                    ' maximized browser.
                    Me.MdiParent = frmMDIMain

                    Me.Show()
                    frmWebBrowser.Show()
            End Select

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' A new AggregateReport on each click keeps settings and data from an earlier run from
        ' carrying over.
        oAggReport = New AggregateReport

        Cursor.Current = Cursors.WaitCursor

        ' The display text is mapped to the internal keys that GenerateAggregateReport's Select
        ' Case blocks test, so both must stay in step.
        Select Case cboReportType.Items(cboReportType.SelectedIndex).ToString
            Case "SF Comparison for Total Sample"
                oAggReport.ReportType = "overall"
            Case "Scores By Age Group"
                oAggReport.ReportType = "age"
            Case "Scores By Gender"
                oAggReport.ReportType = "gender"
            Case "Tabular Data"
                oAggReport.ReportType = "table"
            Case "Tabular Data By Timepoint"
                oAggReport.ReportType = "timepointtable"
        End Select

        oAggReport.StartDate = dtStartDate.Value.ToShortDateString
        oAggReport.EndDate = dtEndDate.Value.ToShortDateString
        oAggReport.ReportTitle = txtReportTitle.Text
        oAggReport.Comments = txtComments.Text
        oAggReport.ConditionBenchmark = cboBenchmarks.Text

        ' Index 0 is the "All Timepoint Values" entry. A chosen "No Timepoint Defined" row passes
        ' "" rather than Nothing, so it loads only records without a timepoint.
        If cboTimepoint.SelectedIndex > 0 Then
            ' Determine whether this is a Timepoint report OR an All Timepoints table report
            Dim aggReportTimepointValue As String = CType(cboTimepoint.SelectedValue, String)
            oAggReport.Timepoint = aggReportTimepointValue
            GenerateAggregateReport(aggReportTimepointValue)
        Else
            GenerateAggregateReport()
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub cboReportType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboReportType.SelectedIndexChanged
        Dim sReportType As String = cboReportType.Items(cboReportType.SelectedIndex).ToString

        FillInReportTitle()

        Select Case sReportType
            ' This report covers every timepoint, so the combo is reset to the "all" entry and
            ' locked. The branch exists only when the flag is True, so the combo has a bound list.
            Case "Tabular Data By Timepoint"
                cboTimepoint.Enabled = False
                txtTimepoint.Enabled = False
                ' Changing the index raises cboTimepoint_SelectedIndexChanged, which rebuilds the
                ' title.
                cboTimepoint.SelectedIndex = 0
            Case Else
                If (bShowTimepointDropdown = True) Then
                    cboTimepoint.Enabled = True
                    txtTimepoint.Enabled = True
                End If
        End Select

        ' Tabular reports always hide the benchmark panel; the others apply the survey and
        ' benchmark rule.
        If Not sReportType.ToLower.Contains("tabular data") Then
            DetermineBenchmarkDropdownVisibility()
        Else
            pnlConditionBenchmarks.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Builds "project - report type", with " - timepoint" added when timepoints are in use; for
    ''' example "Clinic - Scores By Gender - Baseline".
    ''' </summary>
    Private Sub FillInReportTitle()
        Dim sTimepointDescription As String = String.Empty

        ' Binding the timepoint list during load raises SelectedIndexChanged before any report
        ' type exists, so this guard avoids an invalid index.
        If Me.cboReportType.SelectedIndex < 0 Then
            Exit Sub
        End If


        txtReportTitle.Text = oCurrentProject.ProjectName & " - " & cboReportType.Items(cboReportType.SelectedIndex).ToString


        If (bShowTimepointDropdown = True) Then
            If cboTimepoint.SelectedIndex > 0 Then
                sTimepointDescription = CType(cboTimepoint.SelectedValue, String)
            Else
                sTimepointDescription = "All Timepoint Values"
            End If
            ' An entry with an empty value is the row for records that have no timepoint.
            If Trim(sTimepointDescription) = "" Then
                sTimepointDescription = "No Timepoint Defined"
            End If

            txtReportTitle.Text += " - " & sTimepointDescription
        End If
    End Sub

    Private Sub PopulateBenchmarkDropdown()
        ' The blank first entry lets the user pick no benchmark; cboBenchmarks.Text is passed on
        ' as ConditionBenchmark.
        cboBenchmarks.Items.Add("")

        For Each benchmarkItem As ProjectBenchmark In oCurrentProject.ProjectBenchmarks
            cboBenchmarks.Items.Add(benchmarkItem.Benchmark)
        Next

    End Sub


    ''' <summary>
    ''' Builds the list with a leading "all" entry and then one entry per distinct timepoint.
    ''' COALESCE merges nulls with empty strings into one "No Timepoint Defined" row, and because it
    ''' sorts first, that row comes right after "all".
    ''' </summary>
    Private Sub PopulateTimepointDropdown()
        Dim oDr As Data.SqlServerCe.SqlCeDataReader
        Dim iRowCount As Integer = 0

        Dim timepointList As New ArrayList()
        timepointList.Add(New ValueDescriptionPair("", "--- All Timepoint Values ---"))

        modDBAccess.OpenConnection(oCurrentProject.ProjectPath)

        oDr = modDBAccess.ExecuteSQLReturnDataReader("SELECT DISTINCT COALESCE(Timepoint, '') as Timepoint from SurveyData order by COALESCE(Timepoint, '') ")

        Do While oDr.Read()
            Dim timepointValue As String = String.Empty
            Dim timepointDescription As String = String.Empty
            timepointValue = oDr.Item("Timepoint")
            If Trim(timepointValue) = "" Then
                timepointDescription = "No Timepoint Defined"
            Else
                timepointDescription = timepointValue
            End If
            timepointList.Add(New ValueDescriptionPair(timepointValue, timepointDescription))
            iRowCount = iRowCount + 1

            ' A second row is required, so when every record shares one timepoint, or none has
            ' one, the count stays at 1 and the dropdown stays disabled.
            If iRowCount > 1 Then
                bShowTimepointDropdown = True
            End If
        Loop

        ' Errors while closing the reader are ignored.
        Try
            oDr.Close()
            oDr.Dispose()
        Catch ex As Exception
            'do nothing it just didn't work
        End Try

        ' The combo is bound only when the dropdown is in use; otherwise it stays empty and
        ' disabled.
        If bShowTimepointDropdown = True Then
            With cboTimepoint
                .DisplayMember = "Description"
                .ValueMember = "Value"
                .DataSource = timepointList
            End With
        End If
    End Sub

    ''' <summary>
    ''' Keeps the report title in step with the chosen timepoint.
    ''' </summary>
    Private Sub cboTimepoint_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTimepoint.SelectedIndexChanged

        FillInReportTitle()

    End Sub

    ''' <summary>
    ''' Opens the benchmark chooser modally, passing this form so the chooser can refer back to it.
    ''' </summary>
    Private Sub btnSelectBenchmark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New frmChooseBenchmarks

        frm.FormCalledFrom = frmChooseBenchmarks.CallingForm.AggregateReport
        frm.AggregateReportForm = Me

        frm.ShowDialog()
    End Sub
End Class
