''' <summary>
''' Every survey of the configuration makes a project whose grid opens.
''' </summary>
Public Class ProjectTests

    ''' <summary>
    ''' Runs once for each value of Surveys.SurveyID, all in one program process. The third argument
    ''' to CreateProject is False only for PIQ6.
    ''' </summary>
    <Fact>
    Public Sub EverySurveyMakesAProjectThatOpens()
        If RanInProgramProcess() Then Return
        StartProgram()
        For Each iSurveyID As Integer In [Enum].GetValues(GetType(Surveys.SurveyID))
            CreateProject("Survey " & iSurveyID, iSurveyID, iSurveyID <> Surveys.SurveyID.PIQ6)
            ' Single() fails the test unless exactly one project window is an MDI child after each
            ' CreateProject.
            Dim fProjectMain As frmProjectMain = SFScoringSoftwareV5.My.MyProject.Forms.frmMDIMain.MdiChildren.OfType(Of frmProjectMain).Single()
            Assert.Equal(iSurveyID, oCurrentProject.SurveyID)
            Assert.True(fProjectMain.DataGridView1.Columns.Contains("SurveyDate"), "Survey " & iSurveyID)
            ' A project just made holds no records, so its count label reads 0.
            Assert.Equal("0", fProjectMain.lblTotalSurveys.Text)
        Next
    End Sub

End Class
