Option Compare Text

Imports System.Xml
Imports HealthOutcomesScoring5.modXmlUtil
Imports HealthOutcomesScoring5
Imports HealthOutcomesScoring5.modScoring
Imports HealthOutcomesScoring5.modDBAccess


Public Class frmFastDataGrid
    Private bCanContinue As Boolean = False
    Private bDataSaved As Boolean = False

    '/////////////////////////////////////////////////////////////////////////////////////
    ' To allow doing more work upon form load, put the code in the form load event
    '/////////////////////////////////////////////////////////////////////////////////////

    Private Sub frmFastDataGrid_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Activated fires every time the form regains focus, for example after the search window,
        ' so the form is re-maximized each time.
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
    End Sub

    Private Sub frmFastDataGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            'this will show the help index when the F1 key is pressed.
            Case Keys.F1
                ' KeyPreview is on in the designer, so F1 reaches the form even while the grid has
                ' focus.
                Help.ShowHelpIndex(Me, sHelpPath)
        End Select
    End Sub

    '//////////////////////////////////////////////////////////////////////////////////
    ' Procedure  : Form Load
    ' DateTime   : 3/25/2005
    ' Purpose    : When form loads, sets up form settings
    '//////////////////////////////////////////////////////////////////////////////////
    Private Sub frmFastDataGrid_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeFastDataGrid()
        Me.Text = "Adding New Record for " & oCurrentProject.ProjectName & " - " & oCurrentProject.SurveyName
        If oCurrentProject.CollectMemberInfoFlag Then
            gbMemberInfo.Enabled = True
            oCurrentMember = New Member
        Else
            gbMemberInfo.Enabled = False
        End If
        gbSurveyData.Text = "Enter " & oCurrentSurvey.SurveyName & " Response Data"
        Try
            ' Item(0, 0) throws when the config yields no columns, and that case is ignored.
            DataGridView1.CurrentCell = DataGridView1.Item(0, 0) 'set focus to the first cell
            DataGridView1.Focus()
        Catch ex As Exception
            'do nothing
        End Try

    End Sub
    '////////////////////////////////////////////////////////////////////////////
    ' Procedure  : InitializeFastDataGrid
    ' DateTime   : 3/9/2005
    ' Purpose    : Builds one grid column per survey item from the config file
    '//////////////////////////////////////////////////////////////////////////////////
    Private Sub InitializeFastDataGrid()
        Dim cResponse As Response
        Dim oItem As Item
        Dim sItemStemText As String = String.Empty
        Dim sColumnToolTipText As String = String.Empty
        Dim oColumnTemplate As DataGridViewColumn

        Me.SuspendLayout()
        DataGridView1.Rows.Clear()
        Me.txtUserRecordID.Text = ""
        If oCurrentProject.CollectMemberInfoFlag Then
            Me.txtFirstName.Text = ""
            Me.txtMiddleName.Text = ""
            Me.txtLastName.Text = ""
            Me.txtDOB.Text = ""
            Me.txtUserID.Text = ""
            Me.cboGender.SelectedIndex = -1
            ' Option Compare Text makes this survey-type match case-insensitive.
            If oCurrentSurvey.SurveyType = "SF10" Then
                gbMemberInfo.Text = "Child's Information"
            Else
                gbMemberInfo.Text = "Respondent Information"
            End If
        End If
        oCurrentMember = Nothing
        If oCurrentMember Is Nothing Then oCurrentMember = New Member

        'open the config.xml file to load up items and responses
        '//////////////////////////////////////////////////////
        Dim xmldocScorableItems As New XmlDocument
        xmldocScorableItems.Load(sXMLConfigBasePath & oCurrentSurvey.XMLConfig)
        'will hold each item from xml scoring program
        Dim xmlNodeListItems As XmlNodeList
        'get all the items
        xmlNodeListItems = xmldocScorableItems.SelectNodes("QM_DESKTOP_SETTINGS/SURVEYS/SURVEY/ITEMS/ITEM")
        ' There is one grid column per ITEM node, in config order. Each column's Name is the
        ' ItemName that response reading and validation look up.
        For i As Integer = 0 To xmlNodeListItems.Count - 1

            oItem = New Item
            Dim xmlNodeItem As XmlNode
            xmlNodeItem = xmlNodeListItems.Item(i)  '1 item at a time
            'Set item scoring properties
            '/////////////////////////////////////////
            oItem = GetItemNode(GetXmlAttribute(xmlNodeItem, "name"))

            ' get the item stem
            sItemStemText = String.Empty
            sColumnToolTipText = String.Empty
            sItemStemText = oItem.ItemStem.StemText

            ' Construct the tooltip text
            If oItem.ItemNumber = "0" Then
                sColumnToolTipText = oItem.ItemText
            Else
                sColumnToolTipText = oItem.ItemNumber & ") " & oItem.ItemText
            End If
            ' The stem goes on its own first line above the numbered item text.
            If sItemStemText <> String.Empty Then sColumnToolTipText = sItemStemText & ControlChars.NewLine & sColumnToolTipText

            ' Remove emphasis tags from tooltip
            sColumnToolTipText = sColumnToolTipText.Replace("[EMPHASIZE]", String.Empty)
            sColumnToolTipText = sColumnToolTipText.Replace("[ENDEMPHASIZE]", String.Empty)

            ' Replace tag with recall period text
            sColumnToolTipText = sColumnToolTipText.Replace("[RECALL_TEXT]", oCurrentSurvey.RecallPeriodText)
            sColumnToolTipText = sColumnToolTipText.Replace("[HT_RECALL_TEXT]", oCurrentSurvey.HT_RecallPeriodText)

            ' The blank line separates the item text from the response list that follows.
            sColumnToolTipText = sColumnToolTipText & ControlChars.NewLine & ControlChars.NewLine

            ' Add response texts to the column tooltips
            For Each cResponse In oItem.Responses
                sColumnToolTipText = sColumnToolTipText & "- " & cResponse.ResponseText.Replace("<br/>", " ") & " (Response value " & cResponse.Value & ")" & ControlChars.NewLine
                ' Replace tag with recall period text
                sColumnToolTipText = sColumnToolTipText.Replace("[HT_RECALL_TEXT]", oCurrentSurvey.HT_RecallPeriodText)
                ' This is a single pass, so "a   b" (three spaces) becomes "a  b". It mainly
                ' removes doubles left by the "<br/>" replacement.
                sColumnToolTipText = Replace(sColumnToolTipText, "  ", " ")
            Next

            oColumnTemplate = New DataGridViewColumn
            With oColumnTemplate
                .CellTemplate = New DataGridViewTextBoxCell
                .Name = oItem.ItemName
                .HeaderText = oItem.ItemName
                .ToolTipText = sColumnToolTipText

            End With

            DataGridView1.Columns.Add(oColumnTemplate)
        Next

        ' Add a row to data grid
        DataGridView1.Rows.Add()
        DataGridView1.Refresh()
        Me.ResumeLayout()

    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////
    ' Procedure  : cmdCancel_Click
    ' DateTime   : 3/25/2005
    ' Purpose    : Cancel the survey and close the form; don't want to save data
    ' Params     :
    '/////////////////////////////////////////////////////////////////////////////////////////////
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The main project view is reloaded even though nothing is saved, and then this form
        ' closes.
        ReloadProjectMain()
        Me.Close()
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////
    ' Procedure  : cmdSave_Click
    ' DateTime   : 3/9/2005
    ' Purpose    : Score the survey and save data
    ' Params     :
    '/////////////////////////////////////////////////////////////////////////////////////////////
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        If CheckCredits() Then
            ' ProcessSurveyForm overwrites this with the picker value once the date passes
            ' validation.
            oCurrentSurvey.SurveyDate = Now
            oCurrentSurvey.InputMethod = "grid"
            Cursor.Current = Cursors.WaitCursor
            ProcessSurveyForm()
            ' This is only True after SaveSurveyData returns -1. Any validation stop, declined
            ' prompt or exception leaves the form open with the entries intact.
            If bDataSaved Then
                ReloadProjectMain()
                Me.Close()
            End If
        Else
            MsgBox("Out of credits")
        End If
    End Sub
    '':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
    ' Subroutine    : ProcessSurveyForm()
    '  Created      : 11/17/2004
    '  Revised      : 11/17/2004
    '  Purpose      : Get data out of form, score survey and save data
    '''::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::

    Private Sub ProcessSurveyForm()

        ' This is reset on every attempt so that an earlier successful save cannot make the caller
        ' close or clear the form this time.
        bDataSaved = False

        'VALIDATE SURVEY FORM FIELDS
        If Not IsProperDateFormat(Me.txtSurveyData.Value) Then
            MsgBox("Please enter a valid Survey Date.")
            Exit Sub
        End If

        'populate survey date from date time picker
        oCurrentSurvey.SurveyDate = Me.txtSurveyData.Value
        oCurrentSurvey.RecordID = Me.txtUserRecordID.Text 'could be blank
        oCurrentSurvey.Timepoint = Me.txtTimepoint.Text

        ' The duplicate UserID check only applies to new members. A respondent picked through
        ' Search is not checked again.
        If (Me.gbMemberInfo.Visible) And (oCurrentMember.IsNewMember) Then
            'validate DOB if entered on the form
            If CheckMemberDOBField(txtDOB.Text, True) = False Then
                Exit Sub
            End If
            'verify that no user already exists with this userID
            If IsExistingMember(txtUserID.Text, "") Then
                MessageBox.Show("A Respondent already exists with the specified UserID.  " & ControlChars.NewLine & _
                "Please enter a unique UserID or use the Search function to find the Respondent", "Respondent Exists")
                Exit Sub
            End If
        End If

        'GET RESPONSES FROM DATA GRID

        'scoring should begin here
        '/////////////////////////////////////////////////////////////////////////////

        'If selected responses are missing
        Cursor.Current = Cursors.WaitCursor
        CheckMissingData()
        ' bCanContinue is set by CheckMissingData from the user's answers to the missing and
        ' out-of-range prompts.
        If bCanContinue Then
            Try
                ' The Finally block closes the connection on every path out of the Try, including
                ' the Exit Sub calls for a bad DOB and for the age/gender prompt.
                OpenConnection(oCurrentProject.ProjectPath)

                ' Without member info, every save generates a new SystemUserID for this survey.
                If oCurrentProject.CollectMemberInfoFlag Then
                    'save respondent Info
                    '////////////////////////////////////////////////////////////
                    oCurrentMember.FirstName = Me.txtFirstName.Text
                    oCurrentMember.MiddleName = Me.txtMiddleName.Text
                    oCurrentMember.LastName = Me.txtLastName.Text
                    ' Existing members keep their SystemUserID, and only new ones get a fresh
                    ' GUID.
                    If oCurrentMember.IsNewMember Then oCurrentMember.SystemUserID = System.Guid.NewGuid()
                    If cboGender.SelectedIndex <> -1 Then 'they made a selection
                        oCurrentMember.Gender = GetGender(cboGender.Items(cboGender.SelectedIndex).ToString())
                    Else
                        oCurrentMember.Gender = String.Empty
                    End If
                    If CheckMemberDOBField(txtDOB.Text, True) = False Then
                        Exit Sub
                    End If
                    oCurrentMember.UserID = Me.txtUserID.Text
                Else
                    'generate a system ID to replace a userid
                    oCurrentMember.SystemUserID = Guid.NewGuid()
                End If

                If oCurrentProject.MedicalExpenditureFlag Then
                    'Need age and gender for Medical Expenditure
                    If oCurrentMember.Gender = String.Empty Or oCurrentMember.DOB = String.Empty Then
                        Dim TheResponse As MsgBoxResult = MsgBox("In order to calculate Medical Expenditure, the Age and Gender of the Respondent must be known." & ControlChars.NewLine & "Do you wish to enter Age and Gender for this Respondent?  If you answer ""No"", Medical Expenditure will not be calculated.", vbYesNo, "Missing Age and/or Gender")
                        ' Yes returns the user to the empty field without saving. No continues and
                        ' scores without those values.
                        If TheResponse = MsgBoxResult.Yes Then
                            If oCurrentMember.DOB = String.Empty Then
                                Me.txtDOB.Focus()
                            Else
                                Me.cboGender.Focus()
                            End If
                            ' This keeps the form open so the user can supply DOB or gender.
                            bDataSaved = False
                            Exit Sub
                        End If
                    End If
                End If

                GetSurveyResponses()
                'verifies that scoring is needed, calls scoring dll, saves item scores to item objects

                ScoreSurvey(False, True, True)
                If oCurrentMember.IsNewMember Then
                    SaveMemberInfo()
                End If

                'save survey data
                Dim i As Integer = SaveSurveyData()
                If i = -1 Then '-1 = success
                    UpdateProjectDQEStatus(0)
                    ' Item response values are cleared after a successful save so the next entry
                    ' starts from empty items, and a new Member starts the next respondent.
                    ClearItemResponseData()
                    oCurrentMember = New Member
                    bDataSaved = True
                End If

            Catch ex As Exception
                MsgBox("Unable to Score the Survey. The error returned was:  " & ex.Message, MsgBoxStyle.Exclamation, "Error Processing Survey")
            Finally
                CloseConnection()
            End Try
        End If

    End Sub


    '/////////////////////////////////////////////////////////////////////////////////////////////
    ' Procedure  : GetSurveyResponses
    ' DateTime   : 3/25/2005
    ' Purpose    : Loop through data grid, getting survey responses and storing in collection
    ' Params     :
    '/////////////////////////////////////////////////////////////////////////////////////////////

    Private Sub GetSurveyResponses()

        Dim sItemName As String = String.Empty
        Dim sResponse As String = String.Empty

        ' Rows(0) is the single row added at load. AllowUserToAddRows is off, so there is no extra
        ' placeholder row.
        For Each cell As DataGridViewCell In DataGridView1.Rows(0).Cells
            sItemName = DataGridView1.Columns(cell.ColumnIndex).Name
            For Each oScale As Scale In oCurrentSurvey.Scales
                For Each oItem As Item In oScale.Items
                    ' Option Compare Text makes this column-to-item match case-insensitive. Column
                    ' names are the ItemName values set in InitializeFastDataGrid.
                    If sItemName = oItem.ItemName Then
                        sResponse = cell.Value
                        ' store the response value in the matching Item object
                        Call SetResponseValue(sItemName, sResponse)
                        ' This leaves only the item loop. The scale loop goes on, so an item name
                        ' found in several scales gets the response stored once per scale.
                        Exit For
                    End If
                Next
            Next
        Next


    End Sub

    Private Sub CheckMissingData()

        Dim sItemName As String = String.Empty
        Dim sMissingList As String = String.Empty
        Dim sInvalidList As String = String.Empty
        Dim bResponseValueFound As Boolean = False
        Dim bOnlyGeneralMissing As Boolean = False
        Dim bInvalidData As Boolean = False

        bInvalidData = False
        bOnlyGeneralMissing = False

        For Each cell As DataGridViewCell In DataGridView1.Rows(0).Cells
            sItemName = DataGridView1.Columns(cell.ColumnIndex).Name
            For Each oScale As Scale In oCurrentSurvey.Scales
                For Each oItem As Item In oScale.Items
                    If sItemName = oItem.ItemName Then
                        bResponseValueFound = False
                        If Not cell.Value Is Nothing Then

                            ' VB Or does not short-circuit, so all four tests run. The enclosing
                            ' Nothing check is what keeps ToString from being called on Nothing.
                            ' An empty cell, DBNull, a missing-data mask or a typed "-1" all count
                            ' as missing.
                            If cell.Value Is System.DBNull.Value Or cell.Value.ToString.Equals(String.Empty) Or IsInMissingDataMasks(cell.Value.ToString()) Or cell.Value.ToString = "-1" Then
                                bOnlyGeneralMissing = True 'actually, the item is completely empty, not just a little wrong

                                'item is required but empty
                                sMissingList = sMissingList & sItemName & ", "
                                'we need to set a missing data value within the item i.e. responsevalue to -1 (missing)
                                With oItem
                                    .FoundInDataSet = True
                                    .ResponseValue = "-1"
                                End With
                            Else ' here we want to analyze existing response value for validity
                                ' A non-numeric entry is always listed as invalid. ResponseValue
                                ' becomes -1 only if some configured response value matches the
                                ' entry as a string.
                                If Not IsNumeric(cell.Value) Then '' the response value is invalid
                                    bInvalidData = True
                                    sInvalidList = sInvalidList & sItemName & ", "
                                    ' checking the validity of the response values for each Item
                                    For Each oResponse As Response In oItem.Responses
                                        If oResponse.Value.ToString = cell.Value.ToString() Then
                                            bResponseValueFound = True
                                            With oItem
                                                .FoundInDataSet = True
                                                .ResponseValue = "-1"
                                            End With
                                            Exit For
                                        End If
                                    Next

                                ElseIf IsNumeric(cell.Value) = True Then
                                    If oItem.ResponseIsInRange(cell.Value) = False Then 'None of the valid response values was chosen
                                        bInvalidData = True
                                        sInvalidList = sInvalidList & sItemName & ", "
                                        For Each oResponse As Response In oItem.Responses
                                            If oResponse.Value.ToString = cell.Value.ToString() Then
                                                bResponseValueFound = True
                                                With oItem
                                                    .FoundInDataSet = True
                                                    .ResponseValue = "-1"
                                                End With
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        ' The value is stored only when a configured response
                                        ' value matches it as text. For example, "01" passes
                                        ' IsNumeric but does not equal "1", so that item's
                                        ' ResponseValue is left unchanged.
                                        For Each oResponse As Response In oItem.Responses
                                            If oResponse.Value.ToString = cell.Value.ToString() Then
                                                bResponseValueFound = True
                                                With oItem
                                                    .FoundInDataSet = True
                                                    .ResponseValue = cell.Value
                                                End With
                                                Exit For
                                            End If
                                            bResponseValueFound = False
                                        Next
                                    End If
                                End If
                            End If
                        Else 'there is no value for the cell (no binding for e.g.)
                            'item is required but empty
                            bOnlyGeneralMissing = True
                            sMissingList = sMissingList & sItemName & ", "
                            'we need to set a missing data value within the item i.e. responsevalue to -1 (missing)
                            With oItem
                                .FoundInDataSet = True
                                .ResponseValue = "-1"
                            End With
                        End If
                    End If
                Next
            Next
        Next

        ' Both lists are built as "name, name, " and are trimmed at the last comma before display,
        ' e.g. "Q1, Q4, " becomes "Q1, Q4". The trim is only reached when at least one name was
        ' appended.
        If bOnlyGeneralMissing = False Then
            'all the essential items have responses
            bCanContinue = True
        Else
            'handle any essential items missing responses
            sMissingList = sMissingList.Substring(0, sMissingList.LastIndexOf(","))

            If MsgBox("A response was not entered for the following item(s): " & Environment.NewLine & _
                                Environment.NewLine & sMissingList & _
                                Environment.NewLine & Environment.NewLine & _
                                "Do you wish to treat this as missing data and continue?", _
                                vbYesNo, "Incomplete Survey Data") = vbYes Then
                ' Accepting here does not end the check. The out-of-range prompt below still runs
                ' and can set bCanContinue back to False.
                bCanContinue = True
            Else
                bCanContinue = False
                SetFocusToInvalidData(sMissingList)
                ' Declining stops here, so the out-of-range prompt is not shown and focus goes to
                ' the first missing item.
                Exit Sub
            End If
        End If

        'ask the user whether to treat this as missing 
        '(from list of valid response values in config file)

        If bInvalidData = False Then
            'all values entered are in the correct response
            'range from the config file.
            bCanContinue = True

        Else
            ' remove the trailing comma from the sInvalidList
            sInvalidList = sInvalidList.Substring(0, sInvalidList.LastIndexOf(","))

            If MsgBox("Out of range or invalid Response value(s) found for the following item(s): " & Environment.NewLine & Environment.NewLine & sInvalidList & Environment.NewLine & Environment.NewLine & "Do you wish to treat this as missing data and continue?", MsgBoxStyle.YesNo, "Incomplete Survey Data") = MsgBoxResult.Yes Then
                bCanContinue = True
            Else
                bCanContinue = False
                SetFocusToInvalidData(sInvalidList)
            End If
        End If

    End Sub
    '///////////////////////////////////////////////////////////////////////////////////////////////////////////
    ' Purpose    : Moves the grid focus to the first item
    '              named in the list of invalid or missing items
    '//////////////////////////////////////////////////////////////////////////////////////////////////////
    ' sList is a string formated as follows: sItemname1,sItemName2...
    Public Sub SetFocusToInvalidData(ByVal sList As String)
        ' if it is only one Item in the sList then
        ' assign it to the variable p_sInvalidData

        Dim p_sInvalidData As String
        Dim iCommaIndex As Integer
        ' Only the first name in the list is used. For example, "Q3, Q7" focuses column Q3.
        iCommaIndex = sList.IndexOf(",") 'zero based

        If iCommaIndex = -1 Then
            p_sInvalidData = sList
        Else
            p_sInvalidData = sList.Substring(0, iCommaIndex)
        End If

        Try
            ' This looks up the column by name in row 0. An unknown name throws, and focus is then
            ' left where it was.
            DataGridView1.CurrentCell = DataGridView1.Item(p_sInvalidData, 0)
        Catch ex As Exception
            'do nothing
        End Try

    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////
    ' Procedure  : SaveAndAdd
    ' DateTime   : 3/25/2005
    ' Purpose    : Score survey, save data, add new row to grid
    ' Params     :
    '/////////////////////////////////////////////////////////////////////////////////////////////

    Private Sub cmdSaveAndAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveAndAdd.Click
        'score the survey, save the data, add a new row to grid
        If CheckCredits() Then
            oCurrentSurvey.SurveyDate = Now
            oCurrentSurvey.InputMethod = "grid"
            Cursor.Current = Cursors.WaitCursor
            ProcessSurveyForm()

            If bDataSaved Then
                'replace the saved row with a new empty row
                DataGridView1.Rows.RemoveAt(0)
                DataGridView1.Rows.Add()
                Me.txtUserRecordID.Text = ""
                Me.txtFirstName.Text = ""
                Me.txtMiddleName.Text = ""
                Me.txtLastName.Text = ""
                Me.txtDOB.Text = ""
                Me.txtUserID.Text = ""
                Me.cboGender.SelectedIndex = -1
                Me.txtUserRecordID.Enabled = True
                Me.txtFirstName.Enabled = True
                Me.txtMiddleName.Enabled = True
                Me.txtLastName.Enabled = True
                Me.txtDOB.Enabled = True
                Me.txtUserID.Enabled = True
                Me.cboGender.Enabled = True
                DataGridView1.Focus()
                DataGridView1.CurrentCell = DataGridView1.Item(0, 0) 'set focus to the first cell

                ' The survey date is reset to the current time for the next entry.
                Me.txtSurveyData.Value = Now
            End If
            Cursor.Current = Cursors.Default
        Else
            MsgBox("Out of credits")
        End If

    End Sub
    '////////////////////////////////////////////////////////////////////////////
    ' Procedure  : btnSearch_Click
    ' DateTime   : 3/1/2006
    ' Purpose    : Search for existing respondent
    '//////////////////////////////////////////////////////////////////////////////////
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' The search window is shown modeless and kept on top. This form drops TopMost so it does
        ' not cover the search window.
        Me.TopMost = False
        Dim frmRespNeeded As New frmRespondents(Me)
        frmRespNeeded.WindowState = System.Windows.Forms.FormWindowState.Normal
        frmRespNeeded.TopMost = True
        frmRespNeeded.Show()
    End Sub

    '////////////////////////////////////////////////////////////////////////////
    ' Procedure  : btnClear_Click
    ' DateTime   : 3/1/2006
    ' Purpose    : Clear all fields so new user can be entered
    '//////////////////////////////////////////////////////////////////////////////////
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' A new Member flagged as new makes ProcessSurveyForm run the DOB and duplicate-UserID
        ' checks and save the member.
        oCurrentMember = New Member
        oCurrentMember.IsNewMember = True
        Me.txtUserRecordID.Text = ""
        Me.txtFirstName.Text = ""
        Me.txtMiddleName.Text = ""
        Me.txtLastName.Text = ""
        Me.txtDOB.Text = ""
        Me.txtUserID.Text = ""
        Me.cboGender.SelectedIndex = -1
        Me.txtUserRecordID.Enabled = True
        Me.txtFirstName.Enabled = True
        Me.txtMiddleName.Enabled = True
        Me.txtLastName.Enabled = True
        Me.txtDOB.Enabled = True
        Me.txtUserID.Enabled = True
        Me.cboGender.Enabled = True

    End Sub

    ''' <summary>
    ''' This runs before every save. A False result skips processing and only shows the
    ''' out-of-credits message.
    ''' </summary>
    Private Function CheckCredits() As Boolean
        Dim bEnoughCredits As Boolean = False
        'get number of remaining credits available
        bEnoughCredits = HasCreditsForSurveyID(oCurrentProject.SurveyID, 1, False)
        Return bEnoughCredits
    End Function

End Class
