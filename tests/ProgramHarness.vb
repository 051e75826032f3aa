Imports System.IO

''' <summary>
''' What the tests of the program do as a user would: start the program and create projects
''' through its own forms. Used in a program process (ProgramProcess).
''' </summary>
Public Module ProgramHarness

    ''' <summary>
    ''' Starts the program as its start routine does: frmMDIMain loads the settings, surveys,
    ''' benchmarks, norms and recent projects, and shows Project Home.
    ''' </summary>
    Public Sub StartProgram()
        SFScoringSoftwareV5.My.MyProject.Forms.frmMDIMain.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Creates a project of the survey through the New Project menu, as a user does, and leaves it open in
    ''' the project window. The save dialog is answered with the file name the form offers, in the
    ''' program's default project folder. Returns the project file.
    ''' </summary>
    Public Function CreateProject(ByVal sProjectName As String, ByVal iSurveyID As Integer, Optional ByVal bCollectMemberInfo As Boolean = True) As String
        Dim fNewProject As frmNewProject
        SFScoringSoftwareV5.My.MyProject.Forms.frmMDIMain.mnuNewProject.PerformClick()
        Application.DoEvents()
        fNewProject = SFScoringSoftwareV5.My.MyProject.Forms.frmMDIMain.MdiChildren.OfType(Of frmNewProject).Single()
        With fNewProject
            .txtProjectName.Text = sProjectName
            .cboSurvey.SelectedValue = iSurveyID
            .radCollectMemberInfo_yes.Checked = bCollectMemberInfo
            .radCollectMemberInfo_no.Checked = Not bCollectMemberInfo
            AcceptNextDialog()
            .btnCreateProject.PerformClick()
        End With
        Application.DoEvents()
        Return oCurrentProject.ProjectPath
    End Function

    ''' <summary>
    ''' Presses the accept button of the next modal dialog the program shows, as a user answering
    ''' it unchanged.
    ''' </summary>
    Public Sub AcceptNextDialog()
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If f.Modal AndAlso f.AcceptButton IsNot Nothing Then
                                            oTimer.Stop()
                                            f.AcceptButton.PerformClick()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
    End Sub

End Module
