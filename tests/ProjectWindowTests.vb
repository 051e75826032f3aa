''' <summary>
''' What a user changes from the project window and Project Home: survey records, respondents and
''' the project itself.
''' </summary>
Public Class ProjectWindowTests

    ''' <summary>The respondents' User IDs in the rows the project grid shows.</summary>
    Private Function ShownUserIDs(ByVal fProject As frmProjectMain) As String()
        Return fProject.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("UserID").Value.ToString()).ToArray()
    End Function

    ''' <summary>Selects the rows of the respondents whole and presses Delete, answering Yes.</summary>
    Private Sub DeleteRows(ByVal fProject As frmProjectMain, ByVal ParamArray sUserIDs() As String)
        fProject.DataGridView1.ClearSelection()
        For Each oRow As DataGridViewRow In fProject.DataGridView1.Rows
            oRow.Selected = sUserIDs.Contains(oRow.Cells("UserID").Value.ToString())
        Next
        AcceptNextDialog()
        fProject.btnDelete.PerformClick()
    End Sub

    <Fact>
    Public Sub DeletingRecordsLeavesTheOthersInTheGrid()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("Delete", Surveys.SurveyID.SF36v2)
        For Each sUserID As String In {"R1", "R2", "R3", "R4"}
            Assert.True(EnterRecord(ScoringTests.Answers(ScoringTests.SF36_ITEMS, ScoringTests.SF36_BEST), sUserID))
        Next
        ReloadProjectMain()
        Dim fProject As frmProjectMain = CType(modMain.frmProjectMain, frmProjectMain)

        DeleteRows(fProject, "R2", "R4")
        Assert.Equal({"R1", "R3"}, ShownUserIDs(fProject))
        DeleteRows(fProject, "R1")
        Assert.Equal({"R3"}, ShownUserIDs(fProject))
        Assert.Equal("1", fProject.lblTotalSurveys.Text)
        Assert.Equal(ReadSurveyData().Rows(0)("SystemRecordID").ToString(), fProject.DataGridView1.Rows(0).Cells("SystemRecordID").Value.ToString())
    End Sub

    ''' <summary>The Members of the open project, by User ID: User ID, last name and SystemUserID.</summary>
    Private Function StoredMembers() As String()
        Return New DBGeneral().getDBRecords("SELECT UserID, LastName, SystemUserID FROM Member ORDER BY UserID", oCurrentProject.ProjectPath).Rows.Cast(Of DataRow).Select(Function(r) r("UserID").ToString() & " " & r("LastName").ToString() & " " & r("SystemUserID").ToString()).ToArray()
    End Function

    ''' <summary>
    ''' Update on the respondent's row in the Respondents window, new User ID and last name, Save.
    ''' Returns whether the save showed a message, which is answered.
    ''' </summary>
    Private Function EditRespondent(ByVal fRespondents As frmRespondents, ByVal sUserID As String, ByVal sNewUserID As String, ByVal sLastName As String) As Boolean
        Dim oRow As DataGridViewRow = fRespondents.gvMemberList.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("UserID").Value.ToString() = sUserID)
        fRespondents.gvMemberList.CurrentCell = oRow.Cells(0)
        GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(fRespondents.gvMemberList, {New DataGridViewCellEventArgs(0, oRow.Index)})
        fRespondents.UserIDTextBox.Text = sNewUserID
        fRespondents.LastNameTextBox.Text = sLastName
        ' Leaving the boxes, as a user does on the way to Save, writes them to the bound record.
        fRespondents.ValidateChildren()
        Dim oMessage As Timer = AcceptNextDialog()
        fRespondents.btnSave.PerformClick()
        EditRespondent = Not oMessage.Enabled
        oMessage.Stop()
    End Function

    <Fact>
    Public Sub EditingARespondentUpdatesItsOwnRecord()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("Respondents", Surveys.SurveyID.SF36v2)
        Assert.True(EnterRecord(ScoringTests.Answers(ScoringTests.SF36_ITEMS, ScoringTests.SF36_BEST), "A"))
        Assert.True(EnterRecord(ScoringTests.Answers(ScoringTests.SF36_ITEMS, ScoringTests.SF36_BEST), "B"))
        Dim sSystemUserIDs() As String = StoredMembers().Select(Function(m) m.Split(" "c)(2)).ToArray()
        CType(modMain.frmProjectMain, frmProjectMain).btnRespondents.PerformClick()
        Dim fRespondents As frmRespondents = Application.OpenForms.OfType(Of frmRespondents).Single()

        Assert.False(EditRespondent(fRespondents, "A", "A", "Lee"))
        Assert.Equal({"A Lee " & sSystemUserIDs(0), "B B " & sSystemUserIDs(1)}, StoredMembers())
        Assert.False(EditRespondent(fRespondents, "A", "C", "Lee"))
        Assert.Equal({"B B " & sSystemUserIDs(1), "C Lee " & sSystemUserIDs(0)}, StoredMembers())
        ' Another respondent's User ID is refused with the duplicate message.
        Assert.True(EditRespondent(fRespondents, "C", "B", "Kim"))
        Assert.Equal({"B B " & sSystemUserIDs(1), "C Lee " & sSystemUserIDs(0)}, StoredMembers())
    End Sub

    ''' <summary>The projects Home lists, by name, in its order, as it lists them after a restart.</summary>
    Private Function HomeProjects() As String()
        xmlRecentProjectsDoc = LoadXMLFile(sRecentProjectsDoc)
        LoadRecentProjectsTreeview()
        Return modMain.frmMain.tvRecentProjects.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text.Split(" "c)(0)).ToArray()
    End Function

    <Fact>
    Public Sub RenamedProjectSortsUnderItsNewNameOnHome()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("Beta", Surveys.SurveyID.SF36v2)
        CreateProject("Alpha", Surveys.SurveyID.SF36v2)
        Assert.Equal({"Alpha", "Beta"}, HomeProjects())

        CType(modMain.frmProjectMain, frmProjectMain).btnEditProject.PerformClick()
        Dim fEdit As frmNewProject = SFScoringSoftwareV5.My.MyProject.Forms.frmMDIMain.MdiChildren.OfType(Of frmNewProject).Single()
        fEdit.txtProjectName.Text = "Zeta"
        fEdit.btnCreateProject.PerformClick()

        Assert.Equal({"Beta", "Zeta"}, HomeProjects())
    End Sub

    <Fact>
    Public Sub DeletedProjectLeavesTheRecentList()
        If RanInProgramProcess() Then Return
        StartProgram()
        Dim sPath As String = CreateProject("Gone", Surveys.SurveyID.SF36v2)
        CreateProject("Kept", Surveys.SurveyID.SF36v2)
        HomeProjects()

        ' Home: right-click the project, Delete Project, OK.
        modMain.frmMain.tvRecentProjects.SelectedNode = modMain.frmMain.tvRecentProjects.Nodes(0).Nodes(0)
        AcceptNextDialog()
        GetType(frmMain).GetMethod("DeleteProject_Clicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(modMain.frmMain, {Nothing, EventArgs.Empty})

        Assert.False(IO.File.Exists(sPath))
        Assert.DoesNotContain(sPath, IO.File.ReadAllText(sRecentProjectsDoc))
        Assert.Equal({"Kept"}, HomeProjects())
    End Sub

End Class
