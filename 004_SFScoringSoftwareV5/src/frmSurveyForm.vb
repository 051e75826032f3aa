Option Compare Text

Imports System.Xml

''' <summary>
''' Administers the current project's survey on screen: the introduction, every item of the survey
''' config in order with one choice per response, the respondent block and the survey details. Submit
''' scores and saves the record as frmFastDataGrid does, with InputMethod "form".
''' </summary>
Public Class frmSurveyForm
    ''' <summary>
    ''' ProcessSurveyForm sets this flag to False at its start and to True only after a successful
    ''' save. SubmitSurvey reads it to decide whether the after-survey action runs.
    ''' </summary>
    Private bDataSaved As Boolean = False
    ' One panel per page. In the one-page format there is a single page.
    Private colPages As New List(Of FlowLayoutPanel)
    ''' <summary>
    ''' Index into colPages of the visible page. Only ShowPage sets it.
    ''' </summary>
    Private iCurrentPage As Integer = 0
    ' The choice control of each item by item name, in config order: a panel of radio buttons, or
    ' a drop-down for an hours item.
    Private colChoices As New Dictionary(Of String, Control)

    Private Sub frmSurveyForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Survey Form for " & oCurrentProject.ProjectName & " - " & oCurrentSurvey.SurveyName
        lblIntroduction.Text = oCurrentSurvey.SurveyIntroduction
        lblCopyright.Text = oCurrentSurvey.SurveyCopyright
        lblTrademark.Text = oCurrentSurvey.SurveyTrademark
        gbMemberInfo.Visible = oCurrentProject.CollectMemberInfoFlag
        If oCurrentSurvey.SurveyType = "SF10" Then gbMemberInfo.Text = "Child's Information"
        ' Pages must exist before NewSurvey, because NewSurvey ends with ShowPage(0).
        InitializeSurveyForm()
        NewSurvey()
    End Sub

    '////////////////////////////////////////////////////////////////////////////
    ' Purpose    : Builds the pages from the ITEM nodes of the survey config. With the
    '              several-pages format a new page starts where the item stem changes.
    '//////////////////////////////////////////////////////////////////////////////////
    Private Sub InitializeSurveyForm()
        Dim oItem As Item
        Dim pnlPage As FlowLayoutPanel = Nothing
        ' -1 makes the first item's stem count as new.
        Dim iLastStem As Integer = -1
        Dim sItemText As String
        Dim xmldocScorableItems As New XmlDocument
        xmldocScorableItems.Load(sXMLConfigBasePath & oCurrentSurvey.XMLConfig)

        Me.SuspendLayout()
        For Each xmlNodeItem As XmlNode In xmldocScorableItems.SelectNodes("QM_DESKTOP_SETTINGS/SURVEYS/SURVEY/ITEMS/ITEM")
            oItem = GetItemNode(GetXmlAttribute(xmlNodeItem, "name"))

            ' In the several-pages format, stems 1, 1, 2 give two pages: the first with two items
            ' and the second with one. In any other format, every item goes onto the first page.
            If pnlPage Is Nothing Or (sDefaultSurveyFormPageFormat = CStr(SURVEY_FORM_PAGE_FORMAT.MultiPage) And oItem.ItemStem.Number <> iLastStem) Then
                pnlPage = New FlowLayoutPanel
                pnlPage.Name = "pnlPage" & (colPages.Count + 1)
                pnlPage.Dock = DockStyle.Fill
                pnlPage.FlowDirection = FlowDirection.TopDown
                pnlPage.WrapContents = False
                pnlPage.AutoScroll = True
                pnlPage.Padding = New Padding(6)
                ' Every page starts hidden, and ShowPage makes one visible.
                pnlPage.Visible = False
                colPages.Add(pnlPage)
                pnlItems.Controls.Add(pnlPage)
            End If

            ' The stem is shown once, above the first item of its group on the page.
            If oItem.ItemStem.StemText <> String.Empty And (oItem.ItemStem.Number <> iLastStem Or pnlPage.Controls.Count = 0) Then
                pnlPage.Controls.Add(NewTextLine(oItem.ItemStem.StemText))
            End If
            ' iLastStem is updated even when the stem has no text, so the next item is compared
            ' with this one.
            iLastStem = oItem.ItemStem.Number

            sItemText = oItem.ItemText
            ' A question number of "3" gives "3. " before the text. An empty number or "0" adds no
            ' prefix.
            If oItem.QuestionNumber <> String.Empty And oItem.QuestionNumber <> "0" Then sItemText = oItem.QuestionNumber & ". " & sItemText
            pnlPage.Controls.Add(NewTextLine(sItemText))

            Dim ctlChoice As Control
            ' Items with an hours DROPDOWN get a drop-down list. Every other item gets radio
            ' buttons in config order.
            If xmlNodeItem.SelectNodes("DROPDOWN[@type='hours']").Count > 0 Then
                Dim cboHours As New ComboBox
                cboHours.DropDownStyle = ComboBoxStyle.DropDownList
                Dim colResponses As New List(Of Response)
                For Each oResponse As Response In oItem.Responses
                    colResponses.Add(oResponse)
                Next
                ' The hours list is ordered by the responses' Value, using Value's own CompareTo.
                colResponses.Sort(Function(a, b) a.Value.CompareTo(b.Value))
                For Each oResponse As Response In colResponses
                    ' GetChoiceValue reads the value back from the selected ValueDescriptionPair.
                    cboHours.Items.Add(New ValueDescriptionPair(oResponse.Value, ResponseText(oResponse)))
                Next
                ctlChoice = cboHours
            Else
                Dim pnlChoices As New FlowLayoutPanel
                pnlChoices.AutoSize = True
                For Each oResponse As Response In oItem.Responses
                    Dim rbResponse As New RadioButton
                    rbResponse.AutoSize = True
                    rbResponse.Text = ResponseText(oResponse)
                    ' Tag holds the response value, which GetChoiceValue returns for the checked
                    ' button.
                    rbResponse.Tag = oResponse.Value
                    pnlChoices.Controls.Add(rbResponse)
                Next
                ctlChoice = pnlChoices
            End If
            ctlChoice.Name = oItem.ItemName
            ctlChoice.Margin = New Padding(24, 0, 3, 12)
            pnlPage.Controls.Add(ctlChoice)
            ' The dictionary is keyed by item name, so a name repeated in the config makes Add
            ' throw ArgumentException.
            colChoices.Add(oItem.ItemName, ctlChoice)
        Next
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' One line of stem or item text with the recall masks replaced. Text between [EMPHASIZE] and
    ''' [ENDEMPHASIZE] is shown bold.
    ''' </summary>
    Private Function NewTextLine(ByVal sText As String) As FlowLayoutPanel
        Dim pnlLine As New FlowLayoutPanel
        Dim bEmphasize As Boolean = False
        pnlLine.AutoSize = True
        pnlLine.Margin = New Padding(3, 6, 3, 3)
        sText = sText.Replace(RECALL_TEXT_MASK, oCurrentSurvey.RecallPeriodText).Replace(HT_RECALL_TEXT_MASK, oCurrentSurvey.HT_RecallPeriodText)
        ' Both markers become one separator, so the split parts alternate between normal and bold.
        ' bEmphasize flips even for blank parts, which keeps that alternation. For "a
        ' [EMPHASIZE]b[ENDEMPHASIZE] c" the parts are "a ", "b" and " c", which come out normal,
        ' bold and normal.
        For Each sPart As String In sText.Replace(END_EMPHASIZE_TEXT_MASK, EMPHASIZE_TEXT_MASK).Split(New String() {EMPHASIZE_TEXT_MASK}, StringSplitOptions.None)
            If sPart.Trim <> String.Empty Then
                Dim lblPart As New Label
                lblPart.AutoSize = True
                lblPart.Margin = New Padding(0, 0, 4, 0)
                ' Labels wrap at the width pnlItems has when the form is built. A height of 0
                ' leaves the height free.
                lblPart.MaximumSize = New Size(pnlItems.Width - 40, 0)
                lblPart.Text = sPart.Trim
                If bEmphasize Then lblPart.Font = New Font(lblPart.Font, FontStyle.Bold)
                pnlLine.Controls.Add(lblPart)
            End If
            bEmphasize = Not bEmphasize
        Next
        Return pnlLine
    End Function

    Private Function ResponseText(ByVal oResponse As Response) As String
        ' A line break in a response becomes a space because each choice is shown on one line.
        Return oResponse.ResponseText.Replace("<br/>", " ").Replace(HT_RECALL_TEXT_MASK, oCurrentSurvey.HT_RecallPeriodText)
    End Function

    ''' <summary>
    ''' The chosen response value of an item, or Nothing when no choice was made.
    ''' </summary>
    Private Function GetChoiceValue(ByVal ctlChoice As Control) As String
        If TypeOf ctlChoice Is ComboBox Then
            Dim cboHours As ComboBox = ctlChoice
            If cboHours.SelectedItem Is Nothing Then Return Nothing
            ' SelectedItem is an Object, so .Value is resolved at run time from the
            ' ValueDescriptionPair.
            Return cboHours.SelectedItem.Value
        End If
        ' Every child is a RadioButton, because InitializeSurveyForm puts only radio buttons in
        ' these panels.
        For Each rbResponse As RadioButton In ctlChoice.Controls
            If rbResponse.Checked Then Return rbResponse.Tag
        Next
        Return Nothing
    End Function

    Private Sub ShowPage(ByVal iPage As Integer)
        iCurrentPage = iPage
        For i As Integer = 0 To colPages.Count - 1
            ' Exactly one page is visible at a time.
            colPages(i).Visible = (i = iPage)
        Next
        cmdBack.Visible = colPages.Count > 1
        cmdNext.Visible = colPages.Count > 1
        ' Back is enabled only above page 0 and Next only below the last page. This keeps the
        ' click handlers' iCurrentPage - 1 and + 1 inside colPages.
        cmdBack.Enabled = iPage > 0
        cmdNext.Enabled = iPage < colPages.Count - 1
        If colPages.Count > 1 Then lblPage.Text = "Page " & (iPage + 1) & " of " & colPages.Count
    End Sub

    ''' <summary>
    ''' Starts a survey: a new respondent, empty answers and the start time.
    ''' </summary>
    Private Sub NewSurvey()
        ClearMemberInfo()
        Me.txtUserRecordID.Text = ""
        Me.txtSurveyDate.Value = Now
        For Each ctlChoice As Control In colChoices.Values
            If TypeOf ctlChoice Is ComboBox Then
                ' SelectedIndex -1 leaves no selection, so GetChoiceValue returns Nothing for this
                ' item.
                CType(ctlChoice, ComboBox).SelectedIndex = -1
            Else
                For Each rbResponse As RadioButton In ctlChoice.Controls
                    rbResponse.Checked = False
                Next
            End If
        Next
        ShowPage(0)
        ' The start time is set after the reset, so it is measured from the moment a blank form is
        ' shown. ProcessSurveyForm sets EndDateTime.
        oCurrentSurvey.StartDateTime = Now
    End Sub

    Private Sub ClearMemberInfo()
        ' A new Member flagged as new makes ProcessSurveyForm check its DOB and UserID, give it a
        ' new SystemUserID and save it.
        oCurrentMember = New Member
        oCurrentMember.IsNewMember = True
        Me.txtFirstName.Text = ""
        Me.txtMiddleName.Text = ""
        Me.txtLastName.Text = ""
        Me.txtDOB.Text = ""
        Me.txtUserID.Text = ""
        Me.cboGender.SelectedIndex = -1
        Me.txtFirstName.Enabled = True
        Me.txtMiddleName.Enabled = True
        Me.txtLastName.Enabled = True
        Me.txtDOB.Enabled = True
        Me.txtUserID.Enabled = True
        Me.cboGender.Enabled = True
    End Sub

    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        ShowPage(iCurrentPage - 1)
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        ShowPage(iCurrentPage + 1)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ReloadProjectMain()
        Me.Close()
    End Sub

    Private Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSubmit.Click
        ' A credit for the project's survey must be available, or nothing is scored or saved.
        If HasCreditsForSurveyID(oCurrentProject.SurveyID, 1, False) Then
            SubmitSurvey()
        Else
            MsgBox("Out of credits")
        End If
    End Sub

    ''' <summary>
    ''' Scores and saves the answers, then does the after-survey action of the options.
    ''' </summary>
    Friend Sub SubmitSurvey()
        ' InputMethod is set before scoring and saving, so the saved record shows that it came
        ' from this form.
        oCurrentSurvey.InputMethod = "form"
        Cursor.Current = Cursors.WaitCursor
        ProcessSurveyForm()
        Cursor.Current = Cursors.Default
        ' When processing stopped or failed, the form stays open with its answers.
        If Not bDataSaved Then Exit Sub

        ' DisplayReport shows the respondent report of the record just saved and closes.
        ' TakeSurvey resets the form for the next respondent and stays open. Any other setting
        ' closes the form.
        Select Case sDefaultSurveyFormAction
            Case CStr(SURVEY_FORM_ACTION.DisplayReport)
                ReloadProjectMain()
                frmRespondentReportWebBrowser.loadDisplayReport(oCurrentProject.ProjectID.ToString, oCurrentSurvey.SystemRecordID.ToString, oCurrentProject.ProjectPath, "respondent")
                frmRespondentReportWebBrowser.BringToFront()
                Me.Close()
            Case CStr(SURVEY_FORM_ACTION.TakeSurvey)
                NewSurvey()
            Case Else
                ReloadProjectMain()
                Me.Close()
        End Select
    End Sub

    '':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
    '  Purpose      : Get data out of form, score survey and save data
    '                 (as frmFastDataGrid.ProcessSurveyForm)
    '''::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
    Private Sub ProcessSurveyForm()
        bDataSaved = False

        If Not IsProperDateFormat(Me.txtSurveyDate.Value) Then
            MsgBox("Please enter a valid Survey Date.")
            Exit Sub
        End If
        oCurrentSurvey.SurveyDate = Me.txtSurveyDate.Value
        oCurrentSurvey.RecordID = Me.txtUserRecordID.Text
        oCurrentSurvey.Timepoint = Me.txtTimepoint.Text

        ' These checks run before anything is written: the DOB must pass and the UserID must not
        ' be in use. An existing member skips both.
        If oCurrentProject.CollectMemberInfoFlag And oCurrentMember.IsNewMember Then
            If CheckMemberDOBField(txtDOB.Text, True) = False Then
                Exit Sub
            End If
            If IsExistingMember(txtUserID.Text, "") Then
                MessageBox.Show("A Respondent already exists with the specified UserID.  " & ControlChars.NewLine & _
                "Please enter a unique UserID or use the Search function to find the Respondent", "Respondent Exists")
                Exit Sub
            End If
        End If

        ' If the user declines to save the missing items as missing, processing stops with nothing
        ' saved.
        If Not CheckMissingData() Then Exit Sub

        Try
            ' The Finally block closes this connection however the Try ends, including through the
            ' Exit Sub statements inside it.
            OpenConnection(oCurrentProject.ProjectPath)

            If oCurrentProject.CollectMemberInfoFlag Then
                oCurrentMember.FirstName = Me.txtFirstName.Text
                oCurrentMember.MiddleName = Me.txtMiddleName.Text
                oCurrentMember.LastName = Me.txtLastName.Text
                ' Only a new member gets a new GUID. An existing member keeps its SystemUserID.
                If oCurrentMember.IsNewMember Then oCurrentMember.SystemUserID = System.Guid.NewGuid()
                If cboGender.SelectedIndex <> -1 Then
                    oCurrentMember.Gender = GetGender(cboGender.Items(cboGender.SelectedIndex).ToString())
                Else
                    oCurrentMember.Gender = String.Empty
                End If
                If CheckMemberDOBField(txtDOB.Text, True) = False Then
                    Exit Sub
                End If
                oCurrentMember.UserID = Me.txtUserID.Text
            Else
                ' Without member information, each record gets its own new SystemUserID.
                oCurrentMember.SystemUserID = Guid.NewGuid()
            End If

            If oCurrentProject.MedicalExpenditureFlag Then
                ' Medical Expenditure needs both gender and DOB. Yes moves the focus to the DOB if
                ' it is missing, otherwise to gender, and stops without saving. No goes on and
                ' saves.
                If oCurrentMember.Gender = String.Empty Or oCurrentMember.DOB = String.Empty Then
                    Dim TheResponse As MsgBoxResult = MsgBox("In order to calculate Medical Expenditure, the Age and Gender of the Respondent must be known." & ControlChars.NewLine & "Do you wish to enter Age and Gender for this Respondent?  If you answer ""No"", Medical Expenditure will not be calculated.", vbYesNo, "Missing Age and/or Gender")
                    If TheResponse = MsgBoxResult.Yes Then
                        If oCurrentMember.DOB = String.Empty Then
                            Me.txtDOB.Focus()
                        Else
                            Me.cboGender.Focus()
                        End If
                        Exit Sub
                    End If
                End If
            End If

            For Each sItemName As String In colChoices.Keys
                ' An item with no choice passes Nothing to SetResponseValue.
                SetResponseValue(sItemName, GetChoiceValue(colChoices(sItemName)))
            Next
            oCurrentSurvey.EndDateTime = Now

            ScoreSurvey(False, True, True)
            If oCurrentMember.IsNewMember Then
                SaveMemberInfo()
            End If

            If SaveSurveyData() = -1 Then '-1 = success
                UpdateProjectDQEStatus(0)
                ClearItemResponseData()
                ' bDataSaved stays False if SaveSurveyData returns any value other than -1.
                bDataSaved = True
            End If

        Catch ex As Exception
            ' Any exception lands here, so bDataSaved stays False and the form stays open.
            MsgBox("Unable to Score the Survey. The error returned was:  " & ex.Message, MsgBoxStyle.Exclamation, "Error Processing Survey")
        Finally
            CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Lists the items left without a choice and asks whether to save them as missing. Declining
    ''' shows the page of the first one.
    ''' </summary>
    Private Function CheckMissingData() As Boolean
        Dim sMissingList As String = String.Empty
        Dim ctlFirstMissing As Control = Nothing

        For Each sItemName As String In colChoices.Keys
            If GetChoiceValue(colChoices(sItemName)) Is Nothing Then
                sMissingList = sMissingList & sItemName & ", "
                If ctlFirstMissing Is Nothing Then ctlFirstMissing = colChoices(sItemName)
            End If
        Next
        If ctlFirstMissing Is Nothing Then Return True

        ' The trailing ", " is cut at the last comma, so "Q1, Q2, " becomes "Q1, Q2".
        sMissingList = sMissingList.Substring(0, sMissingList.LastIndexOf(","))
        If MsgBox("A response was not entered for the following item(s): " & Environment.NewLine & _
                            Environment.NewLine & sMissingList & _
                            Environment.NewLine & Environment.NewLine & _
                            "Do you wish to treat this as missing data and continue?", _
                            vbYesNo, "Incomplete Survey Data") = vbYes Then
            Return True
        End If
        ' The choice control's Parent is its page panel, because InitializeSurveyForm adds it to
        ' the page directly.
        ShowPage(colPages.IndexOf(ctlFirstMissing.Parent))
        ctlFirstMissing.Focus()
        Return False
    End Function

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' The search window is kept on top and fills gbMemberInfo of this form.
        Me.TopMost = False
        Dim frmRespNeeded As New frmRespondents(Me)
        frmRespNeeded.WindowState = System.Windows.Forms.FormWindowState.Normal
        frmRespNeeded.TopMost = True
        frmRespNeeded.Show()
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ClearMemberInfo()
    End Sub

End Class
