Imports System.Reflection

''' <summary>
''' Editing and opening projects and entering records in the grid, each met through the forms as a
''' user meets it.
''' </summary>
Public Class ProjectAndGridEntryTests

    <Fact>
    Public Sub EditingAProjectKeepsItsConditionBenchmarks()
        If RanInProgramProcess() Then Return
        StartProgram()
        Dim sPath As String = CreateProject("Benchmarks", Surveys.SurveyID.SF36v2)
        ' The chooser offers only licensed benchmarks and there is no licence here, so the choice
        ' is stored as the New Project form stores it.
        For Each oChoice As ProjectBenchmark In {New ProjectBenchmark With {.Benchmark = "Asthma", .BenchmarkID = 3}, New ProjectBenchmark With {.Benchmark = "COPD", .BenchmarkID = 5}}
            oChoice.ProjectID = oCurrentProject.ProjectID
            oCurrentProject.ProjectBenchmarks.Create(oChoice)
        Next
        LoadProject(sPath)

        CType(modMain.frmProjectMain, frmProjectMain).btnEditProject.PerformClick()
        Dim fEdit As frmNewProject = SFScoringSoftwareV5.My.MyProject.Forms.frmMDIMain.MdiChildren.OfType(Of frmNewProject).Single()
        Assert.Equal("Asthma, COPD", fEdit.txtBenchmarks.Text)
        fEdit.btnCreateProject.PerformClick()

        Assert.Equal("Asthma, COPD", oCurrentProject.ProjectBenchmarks.GetDelimetedBenchmarkList())
        Assert.Equal(Today, oCurrentProject.LastUpdate.Date)
    End Sub

    <Fact>
    Public Sub ProjectGridComparesEachRespondentAtItsOwnAge()
        If RanInProgramProcess() Then Return
        StartProgram()
        Dim sPath As String = CreateProject("Grid", Surveys.SurveyID.SF36v2)
        oCurrentProject.ProjectBenchmarks.Create(New ProjectBenchmark With {.ProjectID = oCurrentProject.ProjectID, .Benchmark = "Asthma", .BenchmarkID = 3})
        ' Every placeholder mean is 50. Known ages from 30 are given another one, so that a
        ' respondent compared at such an age shows it.
        For Each oBenchmark As Benchmark In colItemBenchmarks
            If oBenchmark.BenchmarkID = 3 AndAlso oBenchmark.AgeStart >= 0 Then oBenchmark.Mean = -1000 : oBenchmark.AgeStart = 30
        Next
        Assert.True(EnterRecord(AllAnswered(), "A", "Female", "1/15/1960"))
        Assert.True(EnterRecord(AllAnswered(), "B"))
        ' C turns 30 tomorrow, so is compared at 29 and finds no benchmark.
        Assert.True(EnterRecord(AllAnswered(), "C", "Female", Today.AddYears(-30).AddDays(1).ToString("M/d/yyyy", Globalization.CultureInfo.InvariantCulture)))

        LoadProject(sPath)
        ReloadProjectMain()
        Dim dt As DataTable = CType(CType(CType(modMain.frmProjectMain, frmProjectMain).DataGridView1.DataSource, BindingSource).DataSource, DataTable)
        Assert.Equal({"A", "B", "C"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("UserID").ToString()))
        Assert.Equal({"At or above", "Below", ""}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("Asthma_PCS").ToString()))
    End Sub

    <Fact>
    Public Sub SaveAndAddAnotherFilesTheNextRecordUnderTheNewRespondent()
        If RanInProgramProcess() Then Return
        StartProgram()
        Dim sPath As String = CreateProject("Respondents", Surveys.SurveyID.SF36v2)
        Assert.True(EnterRecord(AllAnswered(), "OLD"))

        ' Add Record, after its credit check; the respondent is picked through Search.
        Dim fGrid As New frmFastDataGrid With {.MdiParent = SFScoringSoftwareV5.My.MyProject.Forms.frmMDIMain}
        fGrid.Show()
        fGrid.btnSearch.PerformClick()
        Dim fSearch As frmRespondents = Application.OpenForms.OfType(Of frmRespondents).Single()
        GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fSearch.gvMemberList, {New DataGridViewCellEventArgs(0, 0)})
        For Each oCell As DataGridViewCell In fGrid.DataGridView1.Rows(0).Cells
            oCell.Value = "1"
        Next
        ' Save and Add Another, after its credit check, saves twice: for the picked respondent, then
        ' for the one typed into the cleared boxes (the answers are typed again as before).
        SaveGridRecord(fGrid)
        fGrid.txtUserID.Text = "NEW"
        fGrid.txtLastName.Text = "NEW"
        SaveGridRecord(fGrid)

        Dim dt As DataTable = New DBGeneral().getDBRecords("SELECT Member.LastName, COUNT(*) AS Records FROM SurveyData, Member WHERE Member.SystemUserID = SurveyData.SystemUserID GROUP BY Member.LastName ORDER BY Member.LastName", sPath)
        Assert.Equal({"NEW 1", "OLD 2"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("LastName").ToString() & " " & r("Records").ToString()))
    End Sub

    <Fact>
    Public Sub OpeningAProjectFileWithoutTimepointAddsTheColumn()
        If RanInProgramProcess() Then Return
        StartProgram()
        Dim sPath As String = CreateProject("Older", Surveys.SurveyID.SF36v2)
        ' A project file from before Timepoint.
        modDBAccess.OpenConnection(sPath)
        modDBAccess.ExecuteSQLReturnNothing("ALTER TABLE SurveyData DROP COLUMN Timepoint")
        modDBAccess.CloseConnection()

        AcceptNextDialog()
        LoadProject(sPath)
        ReloadProjectMain()
        Assert.True(modDBAccess.GetDataTableSchema("SurveyData", sPath).Columns.Contains("Timepoint"))
        Assert.NotNull(CType(modMain.frmProjectMain, frmProjectMain).DataGridView1.Columns("Timepoint"))
    End Sub

    ''' <summary>Answer 1 for every item of the current survey.</summary>
    Private Function AllAnswered() As Dictionary(Of String, String)
        Dim colAnswers As New Dictionary(Of String, String)
        For Each oScale As Scale In oCurrentSurvey.Scales
            For Each oItem As Item In oScale.Items
                colAnswers(oItem.ItemName) = "1"
            Next
        Next
        Return colAnswers
    End Function

    ''' <summary>What the grid's save buttons do once their credit check has passed.</summary>
    Private Sub SaveGridRecord(ByVal fGrid As frmFastDataGrid)
        oCurrentSurvey.SurveyDate = Now
        oCurrentSurvey.InputMethod = "grid"
        AcceptNextDialog()
        GetType(frmFastDataGrid).GetMethod("ProcessSurveyForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fGrid, Nothing)
        Assert.True(CBool(GetType(frmFastDataGrid).GetField("bDataSaved", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fGrid)))
    End Sub

End Class
