Imports System.IO

Public Class ReportTests

    ''' <summary>
    ''' Saves one record of the open project as the data grid does after its checks: every item
    ''' answered with its first response, except the items named as missing.
    ''' </summary>
    Private Sub SaveRecord(ByVal sRecordID As String, ByVal dSurveyDate As Date, ByVal sTimepoint As String, ByVal ParamArray sMissingItems() As String)
        ' Each call makes a new respondent with a fresh GUID and an empty DOB and gender. Records
        ' saved through this overload therefore never share a member.
        SaveRecord(New Member With {.SystemUserID = Guid.NewGuid(), .DOB = "", .Gender = ""}, sRecordID, dSurveyDate, sTimepoint, sMissingItems)
    End Sub

    ''' <summary>
    ''' Sets every item of the current survey to its first response, or to -1 for the names in
    ''' sMissingItems. The save calls take no arguments, so everything they store is set first on
    ''' oCurrentSurvey and oCurrentMember. Scoring runs before the two saves, inside one open
    ''' connection, and the test fails unless SaveSurveyData returns -1.
    ''' </summary>
    Private Sub SaveRecord(ByVal oMember As Member, ByVal sRecordID As String, ByVal dSurveyDate As Date, ByVal sTimepoint As String, ByVal ParamArray sMissingItems() As String)
        For Each oScale As Scale In oCurrentSurvey.Scales
            For Each oItem As Item In oScale.Items
                oItem.ResponseValue = If(sMissingItems.Contains(oItem.ItemName), -1, oItem.Responses(0).Value)
            Next
        Next
        oCurrentSurvey.RecordID = sRecordID
        oCurrentSurvey.SurveyDate = dSurveyDate
        oCurrentSurvey.Timepoint = sTimepoint
        oCurrentMember = oMember
        OpenConnection(oCurrentProject.ProjectPath)
        ScoreSurvey(False, True, False)
        SaveMemberInfo()
        Assert.Equal(-1, SaveSurveyData())
        CloseConnection()
    End Sub

    Private Function ReadReportPage(ByVal sFolder As String, ByVal sPage As String) As String
        ' Reads a page from the report folder named after the project, under My Documents. sFolder
        ' is either empty or ends in a backslash. The process is started with MONO_IOMAP=all,
        ' which lets these backslash paths resolve.
        Return File.ReadAllText(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\DraleTra Incorporated\Health Outcomes Scoring Software 5.0\DQE Test\" & sFolder & sPage)
    End Function

    <Fact>
    Public Sub DQEReportCountsScalesAndRatesRecordsPerTimepoint()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("DQE Test", Surveys.SurveyID.SF36v2, False)
        ' Missing data estimation of one item per scale, as a licence with MDE allows.
        oCurrentProject.ScoringMethodID = 1
        ' R1 (T1) and R2 (T2) are complete. R3 (T2) lacks one RP item. R4 has no timepoint and
        ' lacks both BP and both SF items.
        SaveRecord("R1", #1/10/2024#, "T1")
        SaveRecord("R2", #2/10/2024#, "T2")
        SaveRecord("R3", #3/10/2024#, "T2", "RP02")
        ' Two scales unscored leave the summary scores unestimated.
        SaveRecord("R4", #4/10/2024#, Nothing, "BP01", "BP02", "SF01", "SF02")

        GenerateMDEDQEReport()
        ' Processes pending window messages before the status and the report files are checked.
        Application.DoEvents()

        Assert.Equal(DQE_STATUS.FAILED, CType(oCurrentProject.DQEStatusID, DQE_STATUS))
        Assert.Contains(RALDAFEN.Common.DQE_FULL_WARNING_MSG, ReadReportPage("", "index.html"))
        Dim sMDE As String = ReadReportPage("", "mde.html")
        ' The counts match the records saved above. For RP, R1, R2 and R4 are complete (3) and R3
        ' lacks one item (1). For BP, R1 to R3 are complete (3) and R4 lacks both items (1).
        Assert.Contains("<tr><td>RP</td><td>Role Physical</td><td>3</td><td>1</td><td>0</td></tr>", sMDE)
        Assert.Contains("<tr><td>BP</td><td>Bodily Pain</td><td>3</td><td>0</td><td>1</td></tr>", sMDE)
        Assert.DoesNotContain("<td>HT</td>", sMDE)
        Dim sSummary As String = ReadReportPage("", "summary.html")
        ' R3 still passes with one item missing, while R4 is rated Poor. R4's Nothing timepoint
        ' shows as an empty cell.
        Assert.Contains("<tr><td>R3</td><td>" & #3/10/2024#.ToShortDateString & "</td><td>T2</td><td>Passed</td></tr>", sSummary)
        Assert.Contains("<tr><td>R4</td><td>" & #4/10/2024#.ToShortDateString & "</td><td></td><td>Poor</td></tr>", sSummary)

        ' The timepoints are "", T1 and T2 after the all-timepoints entry.
        Dim fWebBrowser As frmWebBrowser = SFScoringSoftwareV5.My.MyProject.Forms.frmWebBrowser
        ' No other call is made before the Timepoint_T2 pages are read, so changing the selection
        ' alone must write them.
        fWebBrowser.cboTimepoint.SelectedIndex = 3
        ' T2 holds only R2 and R3. Its RP row therefore counts R2 as complete and R3 as missing
        ' one item.
        Assert.Contains(RALDAFEN.Common.DQE_SATISFACTORY_MSG, ReadReportPage("Timepoint_T2\", "index.html"))
        Assert.Contains("<tr><td>RP</td><td>Role Physical</td><td>1</td><td>1</td><td>0</td></tr>", ReadReportPage("Timepoint_T2\", "mde.html"))
        Assert.DoesNotContain("<td>R1</td>", ReadReportPage("Timepoint_T2\", "summary.html"))

        ' A record saved without a timepoint is found by the "No Timepoint Defined" entry.
        fWebBrowser.cboTimepoint.SelectedIndex = 1
        ' The Timepoint_ folder has an empty suffix and holds only R4, so BP is unscored once and
        ' counted nowhere else.
        Assert.Contains("<tr><td>BP</td><td>Bodily Pain</td><td>0</td><td>0</td><td>1</td></tr>", ReadReportPage("Timepoint_\", "mde.html"))
    End Sub

    <Fact>
    Public Sub SFReportModelReadsAStoredSF36v2Record()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("Model Test", Surveys.SurveyID.SF36v2)
        ' Age is worked out at the survey date. 2024 - 1970 = 54, less one because 10 January
        ' comes before the 4 March birthday, giving 53.
        SaveRecord(New Member With {.SystemUserID = Guid.NewGuid(), .DOB = "3/4/1970", .Gender = "M", .FirstName = "Ann", .LastName = "Lee", .UserID = "U1"}, "R1", #1/10/2024#, "")

        Dim oReport As New SFSurveyReport
        oReport.LoadReport(oCurrentProject.ProjectID.ToString, oCurrentSurvey.SystemRecordID.ToString, oCurrentProject.ProjectPath, "respondent")

        Assert.True(oReport.Loaded, oReport.LoadErrorMessage)
        ' First-response answers score PCS 40.73 and MCS 31.35 (see the sessions test), which this
        ' report shows rounded as 41 and 31.
        Assert.Equal(41, oReport.CurrentPhysicalHealthSummary)
        Assert.Equal(31, oReport.CurrentMentalHealthSummary)
        Assert.Equal("R1", oReport.RecordID)
        Assert.Equal("53", oReport.Age)
        Assert.Equal("Your physical health score is below average, taking into account the margin of error.", oReport.PhysicalHealthChartSummaryText)
    End Sub

    <Fact>
    Public Sub SFReportComparesSummaryScoresWithTheChosenBenchmark()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("Benchmark Test", Surveys.SurveyID.SF36v2)
        SaveRecord(New Member With {.SystemUserID = Guid.NewGuid(), .DOB = "3/4/1970", .Gender = "M", .UserID = "U1"}, "R1", #1/10/2024#, "")

        Dim oReport As New SFSurveyReport
        ' The extra "Arthritis" argument picks the benchmark that the chart texts are worded
        ' against.
        oReport.LoadReport(oCurrentProject.ProjectID.ToString, oCurrentSurvey.SystemRecordID.ToString, oCurrentProject.ProjectPath, "respondent", "Arthritis")

        ' PCS 41 and MCS 31 against the benchmark means of 50.
        Assert.Equal("Your physical health score is below average for arthritis patients, taking into account the margin of error.", oReport.PhysicalHealthChartSummaryText)
        ' MCS at 31 gets "far below", while PCS at 41 gets only "below", against the same means.
        Assert.Equal("Your mental health score is far below average for arthritis patients, taking into account the margin of error.", oReport.MentalHealthChartSummaryText)
    End Sub

    <Fact>
    Public Sub SFReportOfALaterSurveyKeepsThatSurveyAndTakesTheEarlierAsPrevious()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("Sessions Test", Surveys.SurveyID.SF36v2)
        Dim oMember As New Member With {.SystemUserID = Guid.NewGuid(), .DOB = "3/4/1970", .Gender = "M", .UserID = "U1"}
        ' Missing data estimation of one item per scale, as a licence with MDE allows.
        oCurrentProject.ScoringMethodID = 1
        SaveRecord(oMember, "R1", #1/10/2024#, "", "RP01", "VT01")
        SaveRecord(oMember, "R2", #2/10/2024#, "")

        Dim oReport As New SFSurveyReport
        ' SystemRecordID still holds the last saved record, R2, so the report is built for R2, and
        ' R1 of the same member becomes its previous survey.
        oReport.LoadReport(oCurrentProject.ProjectID.ToString, oCurrentSurvey.SystemRecordID.ToString, oCurrentProject.ProjectPath, "respondent")

        Assert.Equal("R2", oReport.SurveyData.RecordID)
        Assert.Equal(40.73, Math.Round(oReport.SurveyData.PCS, 2))
        Assert.Equal(31.35, Math.Round(oReport.SurveyData.MCS, 2))
        Assert.Equal(#1/10/2024#, oReport.PreviousSurveyDate.Date)
        Assert.Equal(41, oReport.PreviousPhysicalHealthSummary)
        ' R1 was scored with RP01 and VT01 estimated, giving previous values of 41 and 29, against
        ' R2's 41 and 31.
        Assert.Equal(29, oReport.PreviousMentalHealthSummary)
    End Sub

    <Fact>
    Public Sub ACTReportShownAgainShowsOnlyTheRespondentsSessions()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("ACT Test", Surveys.SurveyID.ACT)
        Dim oMember As New Member With {.SystemUserID = Guid.NewGuid(), .DOB = "3/4/1970", .Gender = "M", .UserID = "U1"}
        SaveRecord(oMember, "R1", #1/10/2024#, "")
        SaveRecord(oMember, "R2", #2/10/2024#, "")

        ' The report window, still open, shows the report a second time.
        Dim fReport As frmRespondentReportWebBrowser = SFScoringSoftwareV5.My.MyProject.Forms.frmRespondentReportWebBrowser
        For i As Integer = 1 To 2
            ' Calls loadDisplayReport twice on the same open form instance.
            fReport.loadDisplayReport(oCurrentProject.ProjectID.ToString, oCurrentSurvey.SystemRecordID.ToString, oCurrentProject.ProjectPath, "respondent")
        Next
        Dim oReport As ACTSurveyReport = CType(GetType(frmRespondentReportWebBrowser).GetField("_ACTSurveyReport", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(fReport), ACTSurveyReport)

        ' ColData must list the member's two sessions once each. Sessions collected on the first
        ' load must not be added again on the second.
        Assert.Equal("5," & #1/10/2024#.ToShortDateString & "|5," & #2/10/2024#.ToShortDateString, oReport.ColData)
    End Sub

    <Fact>
    Public Sub RespondentReportButtonOpensTheReportOfItsOwnRow()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("Report Rows", Surveys.SurveyID.SF36v2)
        SaveRecord(New Member With {.SystemUserID = Guid.NewGuid(), .DOB = "3/4/1970", .Gender = "M", .UserID = "U1"}, "R1", #1/10/2024#, "")
        SaveRecord(New Member With {.SystemUserID = Guid.NewGuid(), .DOB = "3/4/1970", .Gender = "M", .UserID = "U2"}, "R2", #2/10/2024#, "")
        ReloadProjectMain()
        ' The button shows the default frmReport instance, whose grid lists one row per record.
        CType(modMain.frmProjectMain, frmProjectMain).btnRespondentReports.PerformClick()
        Dim oGrid As DataGridView = SFScoringSoftwareV5.My.MyProject.Forms.frmReport.DataGridView1
        Dim oRow1 As DataGridViewRow = oGrid.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("RecordID").Value.ToString() = "R1")
        Dim oRow2 As DataGridViewRow = oGrid.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("RecordID").Value.ToString() = "R2")

        ' R1's row is selected while R2's report button is clicked.
        oGrid.ClearSelection()
        oRow1.Cells("RecordID").Selected = True
        ' Raises a content click on R2's ViewReport cell through DataGridView's non-public
        ' handler, while R1's cell remains the selected one.
        GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oGrid, {New DataGridViewCellEventArgs(oGrid.Columns("ViewReport").Index, oRow2.Index)})

        Dim oReport As SFSurveyReport = CType(GetType(frmRespondentReportWebBrowser).GetField("_SFSurveyReport", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(SFScoringSoftwareV5.My.MyProject.Forms.frmRespondentReportWebBrowser), SFSurveyReport)
        ' The report follows the row that was clicked, not the selection.
        Assert.Equal("R2", oReport.RecordID)
    End Sub

    <Fact>
    Public Sub MOSSleepReportNamesTheProblemAreaOfTheLowScale()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("MOS Report", Surveys.SurveyID.MOSSleep12Revised2010, False)
        ' Disturbance answers that score below 45, adequacy answers that score well above it.
        Assert.True(EnterRecord(ScoringTests.Answers(ScoringTests.MOS12_ITEMS, "2,7,1,1,3,1,2,2,2,3,2,1")))

        Dim oReport As New MOSSleepRevised2010SurveyReport
        oReport.LoadReport(oCurrentProject.ProjectID.ToString, ReadSurveyData().Rows(0)("SystemRecordID").ToString, oCurrentProject.ProjectPath, "respondent")

        ' The interpretation must name the disturbance problem and leave out the adequacy wording.
        Assert.Contains("<li>awakening during your sleep time and having trouble falling asleep again</li>", oReport.InterpText)
        Assert.DoesNotContain("feel rested", oReport.InterpText)
    End Sub

End Class
