' Creates a new scoring project or edits the one already open, working through the shared
' oCurrentProject and oCurrentSurvey objects. On load it either starts a fresh Project with a new
' GUID or fills the controls from the open project and locks the scoring options. Choosing a
' survey runs UpdateSurveyFields, which rebinds the recall, norm and scoring-method lists to that
' survey and picks their defaults. Saving a new project validates the input, copies the controls
' into the project (SetCurrentProject), creates the .sdf file and its tables from the XML
' configuration, then inserts the Project row and benchmarks; an edit issues an UPDATE instead.
' Option Compare Text makes the = comparisons and Select Case on strings here case-insensitive.
Option Compare Text

Imports System.Xml

Public Class frmNewProject
    ''' <summary>
    ''' Set while Load binds cboSurvey so the SelectedIndexChanged raised by the binding exits
    ''' UpdateSurveyFields early, and so the oblique warning is not shown for values set in code.
    ''' </summary>
    Private bFormLoading As Boolean = False
    ''' <summary>
    ''' Becomes True only after the file is created or the update succeeds, and InsertProjectData
    ''' resets it on failure; the button handlers check it before reloading the project and closing,
    ''' so a failed save leaves the form open.
    ''' </summary>
    Private bProjectSaved As Boolean = False
    ''' <summary>
    ''' Decided once in Load: True only when no project was open when the form appeared.
    ''' </summary>
    Private bIsNewProject As Boolean = False

    ''' <summary>
    ''' Sets the form up for create or edit mode, binds the survey list, then restores the project's
    ''' recall, scoring method, norms and benchmarks by display text.
    ''' </summary>
    Private Sub frmNewProject_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iSelectedIndex As Integer
        Dim sSelectedSurveyName As String = String.Empty
        Dim sSelectedRecall As String
        sSelectedRecall = ""
        Dim bEnableOptions As Boolean
        bEnableOptions = True

        bFormLoading = True

        'If there is no project open yet, we're creating a new one.
        If oCurrentProject Is Nothing Then
            bIsNewProject = True
            ' The new Project becomes the global current project right away, before anything is
            ' saved.
            oCurrentProject = New Project
            'Create a new GUID.  We'll use this as the unique ID for the Project.
            oCurrentProject.ProjectID = System.Guid.NewGuid
            txtProjectName.Text = ""
            Me.Text = "New Project"
            'Set the Selected Survey to blank
            iSelectedIndex = 0
        Else
            Me.Text = "Edit Project"
            ' In edit mode bEnableOptions is False, so the recall, scoring-method and norm lists
            ' and the oblique and medical-expenditure radios end up disabled; UpdateProject then
            ' leaves those columns unchanged.
            bEnableOptions = False
            'Load the existing project data if the project is open
            txtProjectName.Text = oCurrentProject.ProjectName
            radCollectMemberInfo_yes.Checked = oCurrentProject.CollectMemberInfoFlag
            txtProjectDescription.Text = oCurrentProject.ProjectDescription
            cboSurvey.Enabled = False
            btnCreateProjectandEnterData.Visible = False

            radMedicalExpenditure_yes.Checked = oCurrentProject.MedicalExpenditureFlag
            ' Both radios are set explicitly so exactly one of the pair shows the stored flag.
            radMedicalExpenditure_no.Checked = (Not oCurrentProject.MedicalExpenditureFlag)
            'Be sure the user can only select this option if the survey can create Medical Expenditure scores
            If oCurrentSurvey.HasMedicalExpenditure And bEnableOptions Then
                radMedicalExpenditure_no.Enabled = True
                radMedicalExpenditure_yes.Enabled = True
            Else
                radMedicalExpenditure_no.Enabled = False
                radMedicalExpenditure_yes.Enabled = False
            End If

            radOblique_yes.Checked = oCurrentProject.IncludeObliqueFlag
            radOblique_no.Checked = (Not oCurrentProject.IncludeObliqueFlag)
            'Be sure that user can only select this if the survey supports it
            If oCurrentSurvey.HasOblique And bEnableOptions Then
                radOblique_yes.Enabled = True
                radOblique_no.Enabled = True
            Else
                radOblique_yes.Enabled = False
                radOblique_no.Enabled = False
            End If
        End If

        If Not bIsNewProject Then
            ' For a new project the name stays empty, which later selects the first survey in the
            ' list.
            sSelectedSurveyName = oCurrentProject.SurveyName
            sSelectedRecall = oCurrentSurvey.RecallPeriodName
        End If


        'Lookup tables
        With cboSurvey
            .DataSource = colItemSurveys
            .ValueMember = "SurveyID"
            .DisplayMember = "SurveyName"
        End With

        ' Sizes the drop-down to show every survey without scrolling.
        cboSurvey.MaxDropDownItems = colItemSurveys.Count

        ' Cleared after binding so the selection set below runs UpdateSurveyFields normally.
        bFormLoading = False

        'Get the index of the current survey user is working in.
        'If there is no survey name, set it to the first record.
        If sSelectedSurveyName <> String.Empty Then
            iSelectedIndex = cboSurvey.FindStringExact(sSelectedSurveyName)

            If iSelectedIndex <> -1 Then
                cboSurvey.SelectedIndex = iSelectedIndex
                ' Called directly as well, so the dependent lists are bound even if the index did
                ' not change and no SelectedIndexChanged was raised.
                UpdateSurveyFields()
            End If
        Else
            cboSurvey.SelectedIndex = 0
        End If

        If Not bIsNewProject Then
            ' UpdateSurveyFields has just selected the survey defaults; these lookups replace them
            ' with the values stored for the project, and any name not found leaves the default in
            ' place.
            iSelectedIndex = cboRecall.FindStringExact(oCurrentSurvey.RecallPeriodName)
            If iSelectedIndex <> -1 Then
                cboRecall.SelectedIndex = iSelectedIndex
            End If

            iSelectedIndex = cboMDEMethod.FindStringExact(oCurrentSurvey.MDELabelText)
            If iSelectedIndex <> -1 Then
                cboMDEMethod.SelectedIndex = iSelectedIndex
            End If

            iSelectedIndex = cboNorms.FindStringExact(oCurrentProject.NormSet)
            If iSelectedIndex <> -1 Then
                cboNorms.SelectedIndex = iSelectedIndex
            End If
            ' Filled last: binding cboRecall clears the box while cboNorms is still empty.
            txtBenchmarks.Text = oCurrentProject.ProjectBenchmarks.GetDelimetedBenchmarkList

            ' PIQ6 projects are held at No for member info with both radios disabled, so
            ' UpdateProject never writes CollectMemberInfoFlag for them.
            If oCurrentProject.SurveyID = Surveys.SurveyID.PIQ6 Then
                radCollectMemberInfo_no.Checked = True
                radCollectMemberInfo_no.Enabled = False
                radCollectMemberInfo_yes.Enabled = False
            Else
                radCollectMemberInfo_no.Enabled = True
                radCollectMemberInfo_yes.Enabled = True
            End If
        End If
        ' For a new project this enables all three lists again after UpdateSurveyFields ran,
        ' including any it disabled for an empty list or missing scoring methods.
        cboRecall.Enabled = bEnableOptions
        cboMDEMethod.Enabled = bEnableOptions
        cboNorms.Enabled = bEnableOptions
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnChooseBenchmarks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChooseBenchmarks.Click
        Dim frmChoose As New frmChooseBenchmarks

        ' The chooser gets this form and the calling-form value; ShowDialog blocks until it is
        ' closed.
        frmChoose.FormCalledFrom = frmChooseBenchmarks.CallingForm.NewProject
        frmChoose.NewProjectForm = Me

        frmChoose.ShowDialog()
    End Sub

    ''' <summary>
    ''' Saves through CreateProject or UpdateProject; on success it refreshes the recent-projects
    ''' tree and reopens the project from its file, so the rest of the application works from what
    ''' was saved.
    ''' </summary>
    Private Sub btnCreateProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateProject.Click
        Me.Cursor = Cursors.WaitCursor

        If bIsNewProject Then
            'New project: call the create routine
            CreateProject()
        Else
            UpdateProject()
        End If

        If bProjectSaved Then
            LoadRecentProjectsTreeview()
            ' ProjectPath was set by CreateProjectDatabase for a new project, or was already the
            ' open file for an edit.
            LoadProject(oCurrentProject.ProjectPath)
            ReloadProjectMain()
            Me.Close()
        End If

        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Shown only for new projects (Load hides it in edit mode), so it always creates; on success
    ''' it opens the data-entry form as a child of the main MDI window instead of reloading the
    ''' project.
    ''' </summary>
    Private Sub btnCreateProjectandEnterData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateProjectandEnterData.Click
        CreateProject()

        If bProjectSaved Then
            LoadRecentProjectsTreeview()
            frmSurveyForm.MdiParent = frmMDIMain
            frmSurveyForm.Show()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only for user changes, not when the list is bound or set in
    ''' code.
    ''' </summary>
    Private Sub cboNorms_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboNorms.SelectionChangeCommitted
        EnableDisableBenchmarkOptions()
    End Sub

    ''' <summary>
    ''' Also raised when UpdateSurveyFields rebinds the list and when Load restores the recall, so
    ''' medical-expenditure and benchmark availability follow every recall change.
    ''' </summary>
    Private Sub cboRecall_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboRecall.SelectedIndexChanged
        UpdateMedExpendFields()
        EnableDisableBenchmarkOptions()
    End Sub

    Private Sub cboSurvey_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSurvey.SelectedIndexChanged
        UpdateSurveyFields()
    End Sub

    Private Sub radOblique_Yes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radOblique_yes.CheckedChanged
        ' The warning appears only when the user switches to Yes, not while Load is filling the
        ' controls.
        If radOblique_yes.Checked And Not bFormLoading Then
            MsgBox("We recommend that the additional component scores are used for comparison purposes only and not as primary outcome measures.", MsgBoxStyle.Information, "Information")
        End If
    End Sub

    ''' <summary>
    ''' Rebinds the recall, norm and scoring-method lists to the selected survey and selects each
    ''' list's default; for a new project it also makes that survey current and resets the option
    ''' radios.
    ''' </summary>
    Sub UpdateSurveyFields()
        Dim oNorm As Norm
        Dim oRecall As Recall
        Dim sDefaultRecall As String
        sDefaultRecall = String.Empty

        Dim sDefaultNorm As String
        sDefaultNorm = String.Empty

        Dim iIndex As Int32

        If bFormLoading Then Exit Sub

        Dim iSelectedSurveyID As Int32
        ' SelectedValue is an Object holding the SurveyID member of the bound item; it is
        ' converted to Int32 implicitly.
        iSelectedSurveyID = cboSurvey.SelectedValue

        ' -1 and 0 are treated as no survey selected, and nothing is rebound.
        If iSelectedSurveyID = -1 Or iSelectedSurveyID = 0 Then Exit Sub

        ' Only a new project switches the current survey; an edit keeps the project's own survey
        ' because the list is disabled.
        If bIsNewProject Then
            SetCurrentProjectSurvey(iSelectedSurveyID)
        End If

        With cboRecall
            ' Assigning the DataSource raises cboRecall.SelectedIndexChanged, which can clear
            ' txtBenchmarks; Load therefore fills the benchmarks after this method has run.
            .DataSource = oCurrentSurvey.Recalls
            .ValueMember = "RecallID"
            .DisplayMember = "RecallName"
            .Enabled = True
        End With

        'Get the default recall.  Assume there will only be one default.
        If cboRecall.Items.Count = 0 Then
            cboRecall.Enabled = False
        Else
            ' The first recall marked IsDefault is selected; with none marked, the list keeps
            ' whatever item the binding selected.
            For Each oRecall In oCurrentSurvey.Recalls
                If oRecall.IsDefault Then
                    sDefaultRecall = oRecall.RecallName
                    Exit For
                End If
            Next

            If sDefaultRecall <> String.Empty Then
                iIndex = cboRecall.FindStringExact(sDefaultRecall)
                If iIndex <> -1 Then
                    cboRecall.SelectedIndex = iIndex
                End If
            End If
        End If

        oRecall = Nothing

        With cboNorms
            .DataSource = oCurrentSurvey.Norms
            ' The norm name serves as both value and display text, so SelectedValue is the same
            ' string that SetCurrentProject stores in NormSet.
            .ValueMember = "Name"
            .DisplayMember = "Name"
            .Enabled = True
        End With

        If cboNorms.Items.Count = 0 Then
            cboNorms.Enabled = False
        Else
            For Each oNorm In oCurrentSurvey.Norms
                If oNorm.IsDefault Then
                    sDefaultNorm = oNorm.Name
                    Exit For
                End If
            Next

            If sDefaultNorm <> String.Empty Then
                iIndex = cboNorms.FindStringExact(sDefaultNorm)
                If iIndex <> -1 Then
                    cboNorms.SelectedIndex = iIndex
                End If
            End If
        End If

        oNorm = Nothing

        ' Run after both recall and norm are selected because the benchmark button depends on the
        ' text of both.
        EnableDisableBenchmarkOptions()

        '-----------------------------------------------------------------
        'MDEMethod ComboBox setup 
        '-----------------------------------------------------------------

        With cboMDEMethod
            .DataSource = oCurrentSurvey.MDEMethods
            .ValueMember = "Value"
            .DisplayMember = "Name"
            .Enabled = True
        End With

        ' Surveys without scoring methods get the list disabled and the value "0", which
        ' SetCurrentProject then stores as ScoringMethodID.
        If Not HasMDEForSurveyID(iSelectedSurveyID) Then
            cboMDEMethod.Enabled = False
            cboMDEMethod.SelectedValue = "0"
        End If

        ' Editing stops here so the oblique, medical-expenditure and member-info radios keep the
        ' values Load read from the project.
        If Not bIsNewProject Then Exit Sub

        If bIsNewProject Then
            '-----------------------------------------------------------------
            'Oblique option setup 
            '-----------------------------------------------------------------
            radOblique_yes.Enabled = oCurrentSurvey.HasOblique
            radOblique_no.Enabled = oCurrentSurvey.HasOblique
            ' A new project starts at No for oblique scores; the yes handler sees no change, so no
            ' warning.
            radOblique_no.Checked = True

            '-----------------------------------------------------------------
            'MedicalExpenditure option setup 
            '-----------------------------------------------------------------
            radMedicalExpenditure_no.Enabled = oCurrentSurvey.HasMedicalExpenditure
            radMedicalExpenditure_yes.Enabled = oCurrentSurvey.HasMedicalExpenditure
            radMedicalExpenditure_no.Checked = True

            'Remove collect member info for PIQ-R
            If oCurrentSurvey.SurveyID = Surveys.SurveyID.PIQ6 Then
                radCollectMemberInfo_no.Checked = True
                radCollectMemberInfo_no.Enabled = False
                radCollectMemberInfo_yes.Enabled = False
            Else
                radCollectMemberInfo_no.Enabled = True
                radCollectMemberInfo_yes.Enabled = True
                radCollectMemberInfo_no.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 or 0 so flags can be written straight into the SQL text.
    ''' </summary>
    Private Function ConvertBoolean(ByVal bBooleanValue As Boolean) As Integer
        If bBooleanValue Then
            ConvertBoolean = 1
        Else
            ConvertBoolean = 0
        End If
    End Function

    ''' <summary>
    ''' Checks in order: name present, survey selected, member info collected when medical
    ''' expenditure is requested; the first failure shows a message and stops with bProjectSaved
    ''' still False.
    ''' </summary>
    Private Sub CreateProject()
        If Trim(txtProjectName.Text) = "" Then
            MsgBox("Please enter a Project Name", MsgBoxStyle.Exclamation, "Incomplete Project Data")
            txtProjectName.Focus()
            Exit Sub
        End If

        If cboSurvey.SelectedValue = -1 Then
            MsgBox("Please select a Survey", MsgBoxStyle.Exclamation, "Incomplete Project Data")
            cboSurvey.Focus()
            Exit Sub
        End If

        If radMedicalExpenditure_yes.Checked Then
            If radCollectMemberInfo_no.Checked Then
                MsgBox("In order to Calculate Medical Expenditure, age and gender data must be collected.  Please select Yes to the Respondent Option question.", MsgBoxStyle.OkOnly, "")
                Exit Sub
            End If
        End If

        ' Copies the controls into oCurrentProject first, because InsertProjectData writes from
        ' those properties.
        SetCurrentProject()

        'Create the project data file.  This will set the new project path, if successful.
        CreateProjectDatabase()
        If bProjectSaved Then
            InsertProjectData()
            ' Runs after the Project row is written; benchmarks go in only after that.
            SetCurrentProjectSurvey(oCurrentProject.SurveyID)
            InsertConditionBenchmarks()
        End If
    End Sub

    ''' <summary>
    ''' Asks where to save, creates the database file, builds its tables from xmlProjectConfigDoc
    ''' and records the project in the recent list.
    ''' </summary>
    Private Sub CreateProjectDatabase()
        'This function creates the actual data file for the project 
        Dim sSQL As String = String.Empty
        Dim sColumnList As String = String.Empty

        'Common file names
        Dim sProjectFileName As String = ReplaceSpecialCharacters(txtProjectName.Text.Trim, "_")

        Dim LsItemDataColumns As String

        'Ensure that the default database folder exists
        CreateDirectory(sDefaultDatabasePath)

        With SaveFileDialog1
            .Filter = "System data file (*.sdf)|*.sdf"
            .FilterIndex = 1
            .DefaultExt = ".sdf"
            .AddExtension = True
            .FileName = sProjectFileName & ".sdf"
            .InitialDirectory = sDefaultDatabasePath
            ' No overwrite prompt, because an existing file is rejected below with this form's own
            ' message.
            .OverwritePrompt = False
        End With

        Try
            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                If My.Computer.FileSystem.FileExists(SaveFileDialog1.FileName) Then
                    ' Leaves bProjectSaved False and ProjectPath unchanged; cancelling the dialog
                    ' does the same.
                    MsgBox("A project file with that name already exists. ", MsgBoxStyle.Critical, "Unable to Create Project")
                    Exit Sub
                Else
                    Dim sNewProjectPath As String = SaveFileDialog1.FileName

                    'create the database file.
                    CreateDatabase(sNewProjectPath)

                    'Open the new database so that the CREATE TABLEs can run against it
                    OpenConnection(sNewProjectPath)
                    ' Every TABLE node flagged always_generate becomes CREATE TABLE name(columns),
                    ' with the columns built by GenerateTableColumnList.
                    For Each oTABLE As XmlNode In xmlProjectConfigDoc.SelectNodes("QMProjectDatabase/TABLE[@always_generate='true']")
                        sSQL = "CREATE TABLE " & GetXmlAttribute(oTABLE, "name") & "(" & GenerateTableColumnList(oTABLE) & " )"
                        ExecuteSQLReturnNothing(sSQL)
                    Next oTABLE

                    Dim oTableNode As XmlNode
                    'We add an extra if for the MHEnhanced norm selected,
                    'Therefore it may add the MHEnhanced column on top of
                    'The existing columns based on the SurveyType

                    Dim oMHEnhancedNode As XmlNode
                    ' SurveyData is built separately because its columns depend on the survey:
                    ' those tagged 'all' or the survey's type, then the MHEnhanced or PIQ6 extras,
                    ' then the item-data columns.
                    oTableNode = xmlProjectConfigDoc.SelectSingleNode("QMProjectDatabase/TABLE[@name='SurveyData']")
                    For Each oColumn As XmlNode In oTableNode.SelectNodes("COLUMN[@survey_type='all' or @survey_type='" & oCurrentSurvey.SurveyType.ToString & "']")
                        ' A comma goes in only before the second and later entries; two nodes (A,
                        ' int) and (B, ntext) give " A int, B ntext".
                        If sColumnList.Length > 0 Then
                            sColumnList = sColumnList & ","
                        End If
                        sColumnList = sColumnList & " " & GetXmlAttribute(oColumn, "name") & " " & GetXmlAttribute(oColumn, "datatype")
                    Next oColumn

                    'Add the extra columns for the MHEnhanced survey
                    If oCurrentSurvey.HasMHEnhanced Then
                        For Each oMHEnhancedNode In oTableNode.SelectNodes("COLUMN[@survey_type='MHEnhanced']")
                            If sColumnList.Length > 0 Then
                                sColumnList = sColumnList & ","
                            End If
                            sColumnList = sColumnList & " " & GetXmlAttribute(oMHEnhancedNode, "name") & " " & GetXmlAttribute(oMHEnhancedNode, "datatype")
                        Next oMHEnhancedNode
                    End If

                    'Add the extra columns for the PainEnhanced survey
                    If oCurrentSurvey.HasPainEnhanced Then
                        ' Pain-enhanced surveys take the columns tagged PIQ6.
                        For Each oMHEnhancedNode In oTableNode.SelectNodes("COLUMN[@survey_type='PIQ6']")
                            If sColumnList.Length > 0 Then
                                sColumnList = sColumnList & ","
                            End If
                            sColumnList = sColumnList & " " & GetXmlAttribute(oMHEnhancedNode, "name") & " " & GetXmlAttribute(oMHEnhancedNode, "datatype")
                        Next oMHEnhancedNode
                    End If

                    LsItemDataColumns = GetItemDataColumnNames(True, False)

                    ' With the example above this runs CREATE TABLE SurveyData( A int, B
                    ' ntext,<item columns> ).
                    sSQL = "CREATE TABLE " & GetXmlAttribute(oTableNode, "name") & "(" & sColumnList & "," & LsItemDataColumns & " )"
                    ExecuteSQLReturnNothing(sSQL)


                    CloseConnection()


                    'Save recent project info
                    UpdateRecentProjectXML(txtProjectName.Text, sNewProjectPath, oCurrentSurvey.SurveyName, Now.ToString)

                    'Set the CurrentProject.Path to the save location
                    'We do this here so that any errors will cause the project to fail to save and leave the current project in tact
                    oCurrentProject.ProjectPath = sNewProjectPath
                    'User can cancel the save dialog if they choose
                    'Callers should check bProjectSaved before trying to populate data.
                    bProjectSaved = True
                End If
            End If
        Catch ex As Exception
            ' Any failure in the dialog, the file or table creation, or the recent-list update
            ' lands here with bProjectSaved still False and ProjectPath unchanged.
            MsgBox("The application was unable to create the Project " & ex.Message, MsgBoxStyle.Critical, "Unable to Create Project")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the single Project row from oCurrentProject into the new file.
    ''' </summary>
    Private Sub InsertProjectData()
        Dim sSQL As New System.Text.StringBuilder

        Try
            ' The column order here must match the order in which values are appended below.
            sSQL.Append("INSERT INTO Project(ProjectID, ProjectName, ProjectDescription,SurveyID, SurveyName, RecallPeriodID, ScoringMethodID, NormSet,CollectMemberInfoFlag,MedicalExpenditureFlag,IncludeObliqueFlag, DQEStatus, CreateDate)")

            sSQL.Append(" VALUES (")
            'ProjectID
            sSQL.Append("'")
            ' Append(Object) writes the GUID's default string form, which is placed inside quotes.
            sSQL.Append(oCurrentProject.ProjectID)
            sSQL.Append("'")

            'ProjectName
            sSQL.Append(",")
            sSQL.Append("'" & EncodeString(oCurrentProject.ProjectName) & "'")

            'ProjectDescription
            sSQL.Append(",")
            sSQL.Append("'" & EncodeString(oCurrentProject.ProjectDescription) & "'")

            'SurveyID
            sSQL.Append(",")
            sSQL.Append(oCurrentProject.SurveyID)

            'SurveyName
            sSQL.Append(",")
            sSQL.Append("'" & oCurrentProject.SurveyName & "'")

            'RecallPeriodID
            sSQL.Append(",")
            sSQL.Append(oCurrentProject.RecallPeriodID)

            'ScoringMethodID
            sSQL.Append(",")
            sSQL.Append(oCurrentProject.ScoringMethodID)

            'NormSet
            sSQL.Append(",")
            sSQL.Append("'" & EncodeString(oCurrentProject.NormSet) & "'")

            'CollectMemberInfoFlag
            sSQL.Append(",")
            sSQL.Append(ConvertBoolean(oCurrentProject.CollectMemberInfoFlag))

            'MedicalExpenditureFlag
            sSQL.Append(",")
            sSQL.Append(ConvertBoolean(oCurrentProject.MedicalExpenditureFlag))

            'IncludeObliqueFlag
            sSQL.Append(",")
            sSQL.Append(ConvertBoolean(oCurrentProject.IncludeObliqueFlag))


            'DQEStatus

            sSQL.Append(",")
            ' DQEStatus is written only here, 0 or 3 depending on whether the survey has DQE;
            ' UpdateProject never changes it.
            If oCurrentProject.Survey.HasDQE Then
                sSQL.Append(0)
            Else
                sSQL.Append(3)
            End If

            sSQL.Append(",")
            ' getdate() is evaluated by the database engine, so CreateDate is the time of
            ' insertion.
            sSQL.Append("getdate()")
            sSQL.Append(")")

            OpenConnection(oCurrentProject.ProjectPath)
            ExecuteSQLReturnNothing(sSQL.ToString)

        Catch ex As Exception
            ' The new file has no Project row, so btnCreateProject_Click must not load it.
            bProjectSaved = False
            MsgBox("Unable to save the Project Data. The message was " & ex.Message, MsgBoxStyle.Exclamation)
        Finally
            ' The connection is closed whether the insert succeeded or not.
            CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Saves edits to the open project; the survey cannot change here, so there is no survey check.
    ''' </summary>
    Private Sub UpdateProject()
        Dim sSQL As New System.Text.StringBuilder

        If Trim(txtProjectName.Text) = "" Then
            MsgBox("Please enter a Project Name", MsgBoxStyle.Exclamation, "Incomplete Project Data")
            txtProjectName.Focus()
            Exit Sub
        End If

        If radMedicalExpenditure_yes.Checked Then
            If radCollectMemberInfo_no.Checked Then
                MsgBox("In order to Calculate Medical Expenditure, age and gender data must be collected.  Please select Yes to the Respondent Option question.", MsgBoxStyle.OkOnly, "")
                Exit Sub
            End If
        End If

        ' No WHERE clause, so the statement rewrites every row of the file's Project table.
        Try
            sSQL.Append("UPDATE Project SET ")

            'Project name
            sSQL.Append("ProjectName='" & EncodeString(txtProjectName.Text) & "'")

            'Project description
            sSQL.Append(",ProjectDescription='" & EncodeString(txtProjectDescription.Text) & "'")

            'Collect member info
            If radCollectMemberInfo_yes.Enabled Then
                sSQL.Append(",CollectMemberInfoFlag=")
                sSQL.Append(ConvertBoolean(radCollectMemberInfo_yes.Checked))
            End If

            'Medical Expenditure scores
            If radMedicalExpenditure_yes.Enabled Then
                sSQL.Append(",MedicalExpenditureFlag=")
                sSQL.Append(ConvertBoolean(radMedicalExpenditure_yes.Checked))
            End If

            If radOblique_yes.Enabled Then
                sSQL.Append(",IncludeObliqueFlag=")
                sSQL.Append(ConvertBoolean(radOblique_yes.Checked))
            End If

            If cboRecall.Enabled Then
                sSQL.Append(",RecallPeriodID=")
                sSQL.Append(cboRecall.SelectedValue)
            End If

            If cboMDEMethod.Enabled Then
                sSQL.Append(",ScoringMethodID=")
                sSQL.Append(cboMDEMethod.SelectedValue)
            End If

            If cboNorms.Enabled Then
                sSQL.Append(",NormSet=")
                sSQL.Append("'" & EncodeString(cboNorms.SelectedValue.ToString) & "'")
            End If


            'the DQEStatus is set at creation time only

            sSQL.Append(",LastUpdated=getdate()")

            OpenConnection(oCurrentProject.ProjectPath)
            ExecuteSQLReturnNothing(sSQL.ToString)
            CloseConnection()

            ' The recent-projects entry keeps the project's CreateDate instead of the current
            ' time.
            UpdateRecentProjectXML(txtProjectName.Text, oCurrentProject.ProjectPath, oCurrentProject.SurveyName, oCurrentProject.CreateDate)

            'Save the condition benchmarks
            UpdateConditionBenchmarks()

            ' Reached only if every step succeeded; an exception leaves it False, and the form
            ' stays open.
            bProjectSaved = True
        Catch ex As Exception
            MsgBox("Unable to update the Project Data. The message was " & ex.Message, MsgBoxStyle.Exclamation)
        End Try


    End Sub

    ''' <summary>
    ''' Copies the form's choices onto oCurrentProject; CreateProject calls it before the database
    ''' exists.
    ''' </summary>
    Private Sub SetCurrentProject()
        'Set the object properties for persistent storage
        oCurrentProject.ProjectName = txtProjectName.Text
        oCurrentProject.ProjectDescription = txtProjectDescription.Text
        oCurrentProject.SurveyID = cboSurvey.SelectedValue

        Try
            ' A failed lookup is swallowed and Survey keeps its earlier value.
            oCurrentProject.Survey = colAvailableSurveys.ItemById(oCurrentProject.SurveyID)
        Catch ex As Exception
            Dim msg As String
            msg = ex.Message()
        End Try
        ' The name comes from oCurrentSurvey, which UpdateSurveyFields made current for a new
        ' project.
        oCurrentProject.SurveyName = oCurrentSurvey.SurveyName
        oCurrentProject.CollectMemberInfoFlag = radCollectMemberInfo_yes.Checked


        oCurrentProject.RecallPeriodID = cboRecall.SelectedValue

        ' With no norms the SelectedValue would be Nothing, so NormSet is left as it was.
        If cboNorms.Items.Count > 0 Then
            oCurrentProject.NormSet = cboNorms.SelectedValue.ToString
        End If

        oCurrentProject.MedicalExpenditureFlag = radMedicalExpenditure_yes.Checked

        oCurrentProject.ScoringMethodID = cboMDEMethod.SelectedValue
        ' The stored name is derived from the ID just read, for example the "0" set when the
        ' survey has no scoring methods.
        oCurrentProject.ScoringMethodName = GetScoringMethodName(oCurrentProject.ScoringMethodID)

        oCurrentProject.IncludeObliqueFlag = radOblique_yes.Checked
    End Sub

    ''' <summary>
    ''' Medical-expenditure scores are offered only with the first recall in the list; choosing any
    ''' later entry forces No and disables both radios.
    ''' </summary>
    Private Sub UpdateMedExpendFields()
        If oCurrentSurvey.HasMedicalExpenditure Then
            If cboRecall.SelectedIndex = 0 Then
                radMedicalExpenditure_no.Enabled = oCurrentSurvey.HasMedicalExpenditure
                radMedicalExpenditure_yes.Enabled = oCurrentSurvey.HasMedicalExpenditure
            Else
                radMedicalExpenditure_no.Enabled = False
                radMedicalExpenditure_yes.Enabled = False
                radMedicalExpenditure_no.Checked = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds one benchmark to the project, with the ID set from its name.
    ''' </summary>
    Private Sub CreateConditionBenchmark(ByVal benchmarkName As String)
        Dim oProjectBenchmark As New ProjectBenchmark

        oProjectBenchmark.ProjectID = oCurrentProject.ProjectID
        ' Trimmed because the comma-separated list can carry spaces: " Asthma" becomes "Asthma"
        ' and gets ID 3.
        oProjectBenchmark.Benchmark = Trim(benchmarkName)

        'Set the benchmark ID

        Select Case oProjectBenchmark.Benchmark
            ' Matching ignores case under Option Compare Text, so "copd" matches "COPD"; a name
            ' not listed keeps BenchmarkID at its default.
            Case "Anxiety"
                oProjectBenchmark.BenchmarkID = 1

            Case "Arthritis"
                oProjectBenchmark.BenchmarkID = 2

            Case "Asthma"
                oProjectBenchmark.BenchmarkID = 3

            Case "Cardio"
                oProjectBenchmark.BenchmarkID = 4

            Case "COPD"
                oProjectBenchmark.BenchmarkID = 5

            Case "Depression"
                oProjectBenchmark.BenchmarkID = 6

            Case "Diabetes"
                oProjectBenchmark.BenchmarkID = 7

            Case "Migraine"
                oProjectBenchmark.BenchmarkID = 8
        End Select

        oCurrentProject.ProjectBenchmarks.Create(oProjectBenchmark)
    End Sub

    Private Sub DeleteConditionBenchmark(ByVal benchmarkID As Int32)
        oCurrentProject.ProjectBenchmarks.Delete(benchmarkID)
    End Sub

    ''' <summary>
    ''' The button is enabled only for the listed SF-36 v2 and SF-12 v2 surveys when the norm text
    ''' contains "2009" and the recall text contains "Standard"; otherwise it is disabled and the
    ''' benchmark list is cleared so none are saved.
    ''' </summary>
    Private Sub EnableDisableBenchmarkOptions()
        'Benchmarks are only available for SF-36 v2 and SF-12 v2.
        'Does the survey attached to the project allow benchmark options?
        Dim selectedSurveyID As Object
        ' SelectedValue is an Object, compared to each enum value by late binding.
        selectedSurveyID = cboSurvey.SelectedValue

        If selectedSurveyID = Surveys.SurveyID.SF36v2 OrElse _
            selectedSurveyID = Surveys.SurveyID.SF36v2MHEnhanced OrElse selectedSurveyID = Surveys.SurveyID.SF36v2PainEnhanced OrElse _
            selectedSurveyID = Surveys.SurveyID.SF12v2 OrElse selectedSurveyID = Surveys.SurveyID.SF12v2MHEnhancedSet OrElse _
            selectedSurveyID = Surveys.SurveyID.SF12v2PainEnhancedSet Then
            'Only allow them to pick benchmarks using the 2009 norms.
            If cboNorms.Text.Contains("2009") And cboRecall.Text.Contains("Standard") Then
                btnChooseBenchmarks.Enabled = True
            Else
                btnChooseBenchmarks.Enabled = False
                txtBenchmarks.Text = ""
            End If
        Else
            btnChooseBenchmarks.Enabled = False
            txtBenchmarks.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Splits txtBenchmarks on commas and creates one benchmark per entry; "Anxiety, Migraine"
    ''' gives IDs 1 and 8.
    ''' </summary>
    Private Sub InsertConditionBenchmarks()
        If txtBenchmarks.Text <> "" Then
            Dim benchmarks() As String
            benchmarks = txtBenchmarks.Text.Split(","c)

            For Each b As String In benchmarks
                CreateConditionBenchmark(b)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Used on update: all existing benchmarks are removed first, so an empty text box leaves the
    ''' project with none.
    ''' </summary>
    Private Sub UpdateConditionBenchmarks()
        Dim existingBenchmarksDeleted As Boolean = False

        'Delete existing benchmarks and add in the brand new set
        oCurrentProject.ProjectBenchmarks.DeleteAll()

        If txtBenchmarks.Text <> "" Then
            Dim benchmarks() As String
            benchmarks = txtBenchmarks.Text.Split(","c)

            For Each b As String In benchmarks
                CreateConditionBenchmark(b)
            Next
        End If
    End Sub
End Class
