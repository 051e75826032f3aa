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
    ''' Presses the accept button of the next modal dialog the program shows within 20 seconds, as
    ''' a user answering it unchanged; with a count, of that many dialogs one after another (a save
    ''' dialog and the message that follows it). Returns the timer, which the caller may stop.
    ''' </summary>
    Public Function AcceptNextDialog(Optional ByVal iDialogs As Integer = 1) As Timer
        Return AnswerDialogs(New String(iDialogs - 1) {})
    End Function

    ''' <summary>
    ''' Answers the program's next modal dialogs in turn within 20 seconds: a file dialog gets its
    ''' answer typed in as the file name, an answer of Nothing accepts the dialog as it is.
    ''' Returns the timer, which the caller may stop.
    ''' </summary>
    Public Function AnswerDialogs(ByVal ParamArray sAnswers() As String) As Timer
        Dim colAnswered As New List(Of Form)
        Dim oTimer As New Timer With {.Interval = 300}
        Dim dtUntil As Date = Now.AddSeconds(20)
        AddHandler oTimer.Tick, Sub()
                                    If Now > dtUntil Then oTimer.Stop()
                                    For Each f As Form In Application.OpenForms
                                        If f.Visible AndAlso f.Modal AndAlso f.AcceptButton IsNot Nothing AndAlso Not colAnswered.Contains(f) Then
                                            If sAnswers(colAnswered.Count) IsNot Nothing Then FileNameBox(f).Text = sAnswers(colAnswered.Count)
                                            colAnswered.Add(f)
                                            If colAnswered.Count = sAnswers.Length Then oTimer.Stop()
                                            f.AcceptButton.PerformClick()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
        Return oTimer
    End Function

    ''' <summary>
    ''' The file name box of a file dialog: its editable drop-down.
    ''' </summary>
    Private Function FileNameBox(ByVal oParent As Control) As ComboBox
        For Each c As Control In oParent.Controls
            If TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then Return CType(c, ComboBox)
            FileNameBox = FileNameBox(c)
            If FileNameBox IsNot Nothing Then Exit Function
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Enters one record in the project's data grid, as Add Record opens it once the credit check
    ''' has passed, and saves it as the grid's Save does after its own credit check: the answers by
    ''' item name (an item left out stays blank), the respondent when the project collects one.
    ''' A prompt about blank or invalid answers is answered Yes. Returns whether it was saved.
    ''' </summary>
    Public Function EnterRecord(ByVal colAnswers As Dictionary(Of String, String), Optional ByVal sUserID As String = "", Optional ByVal sGender As String = "", _
                                Optional ByVal sDOB As String = "", Optional ByVal dtSurveyDate As Date = Nothing, Optional ByVal sTimepoint As String = "") As Boolean
        Dim fGrid As New frmFastDataGrid
        Dim tGrid As Type = GetType(frmFastDataGrid)
        With fGrid
            .MdiParent = SFScoringSoftwareV5.My.MyProject.Forms.frmMDIMain
            .Show()
            Application.DoEvents()
            For Each oCell As DataGridViewCell In .DataGridView1.Rows(0).Cells
                Dim sItemName As String = .DataGridView1.Columns(oCell.ColumnIndex).Name
                If colAnswers.ContainsKey(sItemName) Then oCell.Value = colAnswers(sItemName)
            Next
            If oCurrentProject.CollectMemberInfoFlag Then
                .txtUserID.Text = sUserID
                .txtLastName.Text = sUserID
                .txtDOB.Text = sDOB
                If sGender <> "" Then .cboGender.SelectedIndex = .cboGender.FindString(sGender)
            End If
            If dtSurveyDate <> Nothing Then .txtSurveyData.Value = dtSurveyDate
            .txtTimepoint.Text = sTimepoint
        End With
        oCurrentSurvey.SurveyDate = Now
        oCurrentSurvey.InputMethod = "grid"
        Dim oPrompt As Timer = AcceptNextDialog()
        tGrid.GetMethod("ProcessSurveyForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(fGrid, Nothing)
        oPrompt.Stop()
        EnterRecord = CBool(tGrid.GetField("bDataSaved", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(fGrid))
        fGrid.Close()
    End Function

    ''' <summary>
    ''' The current project's stored records, as the program's data layer reads them.
    ''' </summary>
    Public Function ReadSurveyData() As DataTable
        Return New DBGeneral().getDBRecords("SELECT * FROM SurveyData ORDER BY CreateDate", oCurrentProject.ProjectPath)
    End Function

End Module
