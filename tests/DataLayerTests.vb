''' <summary>
''' The program's data code on its project files (SQL Server Compact's place taken by the
''' SQLite stand-in in stubs/SqlServerCe).
''' </summary>
Public Class DataLayerTests

    <Fact>
    Public Sub ProjectFileReloadsWithWhatNewProjectStored()
        If RanInProgramProcess() Then Return
        StartProgram()
        Dim sPath As String = CreateProject("Reload", Surveys.SurveyID.SF12v2)
        Dim gProjectID As Guid = oCurrentProject.ProjectID

        ' A fresh Project replaces the one CreateProject left open, so every value asserted below
        ' must come from LoadProject reading the file.
        oCurrentProject = New Project
        Assert.True(LoadProject(sPath))
        Assert.Equal(gProjectID, oCurrentProject.ProjectID)
        Assert.Equal("Reload", oCurrentProject.ProjectName)
        Assert.Equal(Surveys.SurveyID.SF12v2, CType(oCurrentProject.SurveyID, Surveys.SurveyID))
        Assert.True(oCurrentProject.CollectMemberInfoFlag)
        ' Only the date part is compared, so the time of creation does not matter.
        Assert.Equal(Now.Date, oCurrentProject.CreateDate.Date)

        ' The project row is found again by its GUID given in capitals.
        Dim oProject As New Project
        oProject.Load(gProjectID.ToString.ToUpper, sPath)
        Assert.True(oProject.Loaded)
        Assert.Equal("Reload", oProject.ProjectName)
    End Sub

    <Fact>
    Public Sub RespondentIsFoundByUserIDWhateverItsCase()
        If RanInProgramProcess() Then Return
        StartProgram()
        Dim sPath As String = CreateProject("Members", Surveys.SurveyID.ACT)
        ' The respondent is stored as Abc-1 and looked up below as ABC-1 and as abc-1.
        Assert.True(EnterRecord(ScoringTests.Answers("ACT1,ACT2,ACT3,ACT4,ACT5", "1,2,3,4,5"), "Abc-1", "Female", "03/04/1970"))

        ' Member's lookups run on the connection opened here, which is closed again before the
        ' results are checked.
        OpenConnection(sPath)
        Dim oMember As New Member
        Assert.True(oMember.Exists("ABC-1", sPath))
        oMember.LoadByUserID("abc-1", sPath)
        CloseConnection()
        Assert.True(oMember.Loaded)
        Assert.Equal("Abc-1", oMember.UserID)
        ' A gender entered as Female is stored as F.
        Assert.Equal("F", oMember.Gender)
        Assert.Equal(New Date(1970, 3, 4), CDate(oMember.DOB))
        ' The member's SystemUserID is the one on the survey row, which links the respondent to
        ' the record.
        Assert.Equal(CType(ReadSurveyData().Rows(0)("SystemUserID"), Guid), oMember.SystemUserID)
    End Sub

    <Fact>
    Public Sub FileThatIsNotAProjectIsRefused()
        If RanInProgramProcess() Then Return
        StartProgram()
        Dim sPath As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString & ".sdf")
        ' The random name keeps the path new, and plain text gives the data layer a file it cannot
        ' open as a database.
        IO.File.WriteAllText(sPath, "not a database")
        Dim oProject As New Project
        oProject.Load(Guid.NewGuid().ToString, sPath)
        Assert.False(oProject.Loaded)
        Assert.True(oProject.LoadErrorEncountered)
        Assert.Contains("not a database", oProject.LoadErrorMessage)
    End Sub

End Class
