''' <summary>
''' Startup checks, run against the live program: after StartProgram, 18 surveys are available, and
''' the main form is visible inside the MDI parent with a PROJECTS root node. CreateProject returns
''' the path of a database file that exists, and it sets the current project's name.
''' </summary>
Public Class StartupTests

    <Fact>
    Public Sub StartShowsHomeWithTheSurveysLoaded()
        If RanInProgramProcess() Then Return
        StartProgram()
        Assert.Equal(18, colAvailableSurveys.Count)
        Assert.True(modMain.frmMain.Visible)
        Assert.Same(SFScoringSoftwareV5.My.MyProject.Forms.frmMDIMain, modMain.frmMain.MdiParent)
        Assert.Equal("PROJECTS", modMain.frmMain.tvRecentProjects.Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub NewProjectCreatesItsDatabase()
        If RanInProgramProcess() Then Return
        StartProgram()
        Dim sPath As String = CreateProject("Start Test", Surveys.SurveyID.SF36v2)
        Assert.True(IO.File.Exists(sPath))
        Assert.Equal("Start Test", oCurrentProject.ProjectName)
    End Sub

End Class
