' Manages respondent (Member) records in the current project's SQL Server Compact database through
' a search grid, a hidden edit/new panel and a bulk delete. The form runs in one of two modes:
' opened with a calling form, clicking a row's button copies that member into the caller's
' gbMemberInfo controls and closes; opened alone, the button opens the member for editing.
' Searches flow from the filter boxes through BuildRespondentGridSQL, which builds a WHERE
' fragment, into LoadRespondentGrid. The connection opened at load is shared by every Members
' instance here and closed when the form closes, while deletes go through modDBAccess's own
' connection. Option Compare Text makes every string "=" in this file case-insensitive.
Option Compare Text
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Data.SqlServerCe
Imports MedExSoftware
Public Class frmRespondents

#Region " Class Variables "
    ''' <summary>
    ''' Opened in the Load handler and closed in FormClosing, so every method that builds a Members
    ''' object must run between those two events.
    ''' </summary>
    Private cn As SqlCeConnection = Nothing
    Private oCallingForm As Windows.Forms.Form
    ''' <summary>
    ''' Set only by the constructor that takes a caller; it decides the button caption, window
    ''' state, whether New/Delete are shown, what a row click does and whether closing reloads the
    ''' main project.
    ''' </summary>
    Private bHasCallingForm As Boolean = False
    ''' <summary>
    ''' Recomputed on each save from whether the DOB box is blank; both the date validation and the
    ''' "at least one field" check read it.
    ''' </summary>
    Private bIsDateEmpty As Boolean = False
    ''' <summary>
    ''' True only while the Load handler runs, so the first grid fill stays silent when nothing
    ''' matches.
    ''' </summary>
    Private bFormIsLoading As Boolean = False
#End Region

#Region " Respondent Search SQL Operations "

#Region " Form Load Events "
    Private Sub frmRespondents_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bFormIsLoading = True
        cn = New SqlCeConnection("Data Source=" & oCurrentProject.ProjectPath)
        cn.Open()
        ' The search boxes are still blank here, so the grid is filled with an empty filter before
        ' the button column is added.
        BuildRespondentGridSQL()
        If bHasCallingForm Then
            Me.WindowState = FormWindowState.Normal
            Dim SelectButton As New DataGridViewButtonColumn
            With SelectButton
                .HeaderText = ""
                .Name = "SelectRow"
                .Text = "Select"
                .UseColumnTextForButtonValue = True
            End With
            ' The button column always sits at index 0; gvMemberList_CellContentClick reacts only
            ' to clicks in column 0.
            gvMemberList.Columns.Insert(0, SelectButton)
            ' In picker mode the form only selects, so creating and deleting are hidden.
            btnNewRespondent.Visible = False
            btnDelete.Visible = False
        Else
            Me.WindowState = FormWindowState.Maximized
            Dim SelectButton As New DataGridViewButtonColumn
            With SelectButton
                .HeaderText = ""
                .Name = "SelectRow"
                .Text = "Update"
                .UseColumnTextForButtonValue = True
            End With
            gvMemberList.Columns.Insert(0, SelectButton)
            btnNewRespondent.Visible = True
            btnDelete.Visible = True
        End If
        bFormIsLoading = False
    End Sub

    Private Sub frmRespondents_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.cn.Close()
    End Sub
#End Region

#Region " Respondent Top Section Search Form Events"
    ' Events associated with the search section of the form
    ' located towards the top of the window

    'Respondent Search Button 'Click
    Private Sub btnRespondentSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRespondentSearch.Click
        BuildRespondentGridSQL()
    End Sub
#End Region

#Region " Respondent Bottom Section Edit/New Form Events"

    ' Events associated with the edit/new form for a 
    ' Respondent in the grpRespondentInfo section.

    ' Note: This group box is hidden

    ' Respondent Save Button 'Click
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim bSuccess As Boolean = False
        Dim MemberTable As New Members(Me.cn)
        Dim MemberRecord As New Member
        ' The bound Member set up by LoadRespondentData already holds the edited field values, so
        ' it replaces the freshly created object.
        MemberRecord = MemberBindingSource.DataSource
        ' Index 0 maps to "M" and 1 to "F", the same order LoadRespondentData and the caller-copy
        ' code use; no selection (-1) or index 2 stores an empty gender.
        Select Case cmbGender.SelectedIndex
            Case 0
                MemberRecord.Gender = "M"
            Case 1
                MemberRecord.Gender = "F"
            Case -1, 2
                MemberRecord.Gender = ""
        End Select

        Dim dtExists As DataTable

        If dtDOB.Text = "" Then
            bIsDateEmpty = True
        Else
            bIsDateEmpty = False
        End If

        ' Validate
        If Not IsProperDateFormat(Me.dtDOB.Text) And Not bIsDateEmpty Then
            MessageBox.Show("Please enter a valid Date of Birth.")
            bSuccess = False
            dtDOB.Focus()

        ElseIf Not IsProperDateFormat(Me.dtDOB.Text) And bIsDateEmpty Then
            MemberRecord.DOB = String.Empty
            bSuccess = True

        Else
            bSuccess = True
            ' Days from the entered date to the current UTC time; a date one day ahead gives -1
            ' and is rejected, while today gives 0 and passes.
            If DateDiff(DateInterval.Day, CDate(dtDOB.Text), Date.Now.ToUniversalTime) < 0 Then
                MsgBox("Date of Birth cannot be a future date.  Please enter an valid Date of Birth.")
                bSuccess = False
                dtDOB.Focus()
            End If
        End If


        ' A blank DOB with all four text boxes empty is refused; when the DOB box holds anything
        ' this check is skipped and the date rules above decide.
        If bIsDateEmpty And Me.FirstNameTextBox.Text = String.Empty And _
                            Me.MiddleNameTextBox.Text = String.Empty And _
                            Me.LastNameTextBox.Text = String.Empty And _
                            Me.UserIDTextBox.Text = String.Empty Then

            MsgBox("You must enter at least one piece of information for a record to be saved", MsgBoxStyle.Information, "Save Respondent Information")

        Else
            If bSuccess Then

                dtExists = Nothing
                ' Looks for a stored row with the bound record's SystemUserID, doubling any single
                ' quote; zero rows later selects insert, otherwise update.
                dtExists = MemberTable.SelectWhereDataTable("Member.SystemUserID='" + Replace(MemberRecord.SystemUserID.ToString, "'", "''") + "'")
                ' The typed UserID and the record's own SystemUserID are both passed, and a true
                ' result stops the save before any write.
                If modProject.IsExistingMember(Me.UserIDTextBox.Text, MemberRecord.SystemUserID.ToString) Then
                    MsgBox("A Respondent already exists with the specified UserID. Please enter  a unique value.")
                Else

                    ' New record: a fresh GUID replaces whatever ID the bound record carried, and
                    ' both date stamps are set to today.
                    If dtExists.Rows.Count = 0 Then
                        Try
                            MemberRecord.SystemUserID = Guid.NewGuid
                            MemberRecord.CreateDate = Date.Today()
                            MemberRecord.LastUpdated = Date.Today()
                            If Not MemberTable.Insert(MemberRecord) Then
                                MessageBox.Show("Error inserting Respondent Data.", "Respondent Data Error")
                            Else
                                Me.grpRespondentInfo.Visible = False
                                ' The grid is reloaded unfiltered here, then reloaded again from
                                ' the search boxes; those boxes were cleared when the panel
                                ' opened, so both loads are unfiltered unless the user typed new
                                ' criteria.
                                LoadRespondentGrid("")
                            End If
                        Catch eX As Exception
                            MessageBox.Show(eX.Message, "Respondent Data Error")
                        End Try
                    Else
                        Try
                            If Not MemberTable.Update(MemberRecord) Then
                                MessageBox.Show("Error updating Respondent Data.", "Respondent Data Error")
                            Else
                                Me.grpRespondentInfo.Visible = False
                                LoadRespondentGrid("")
                            End If
                        Catch eX As Exception
                            MessageBox.Show(eX.Message, "Respondent Data Error")
                        End Try
                    End If
                End If
                ' Reset System 
                BuildRespondentGridSQL()

                If Not MemberTable Is Nothing Then MemberTable = Nothing
                If Not MemberRecord Is Nothing Then MemberRecord = Nothing
                If Not dtExists Is Nothing Then dtExists = Nothing
            End If
            ' Re-enables the search section that btnNewRespondent disabled; this happens whether
            ' or not validation succeeded.
            grpRespondentSearchForm.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds one WHERE fragment from the filled search boxes, joined with AND in the order last
    ''' name, first name, DOB, UserID, survey RecordID. For example, last name "Sm" and first name
    ''' "Jo" give " Member.LastName LIKE ('%Sm%') AND    Member.FirstName LIKE ('%Jo%')"; all boxes
    ''' empty give "".
    ''' </summary>
    Private Sub BuildRespondentGridSQL()
        Dim sSQLString As String = String.Empty
        Dim sSQLWhere As String = String.Empty

        Try

            ' An invalid date shows a message and leaves the date term empty, so the search still
            ' runs on the other boxes.
            If txtSearchDOB.Text <> "" Then
                If Not IsProperDateFormat(txtSearchDOB.Text.Trim) Then
                    MessageBox.Show("Please enter a valid date for the Respondent Search")
                    With txtSearchDOB
                        .Select()
                        .Focus()
                    End With
                Else
                    ' The "s" format writes the parsed date in sortable form, e.g.
                    ' 1980-03-05T00:00:00, and it is compared with "=".
                    sSQLWhere = " Member.DateOfBirth='" & Date.Parse(txtSearchDOB.Text.Trim).ToString("s") & "' "
                End If
            Else
                sSQLWhere = String.Empty
            End If
        Catch eX As Exception
            MessageBox.Show("Please enter a valid date for the Respondent Search.")
            With txtSearchDOB
                .Select()
                .Focus()
            End With
        End Try

        If txtSearchLastName.Text.Trim.Length > 0 Then
            ' Each text term matches anywhere in the column through the % wildcards, and each
            ' single quote in the input is doubled.
            sSQLString = sSQLString + " Member.LastName LIKE ('%" & Replace(txtSearchLastName.Text.Trim, "'", "''") & "%')"
        End If
        If txtSearchFirstName.Text.Trim.Length > 0 Then
            If sSQLString.Length > 0 Then sSQLString = sSQLString + " AND  "
            sSQLString = sSQLString + "  Member.FirstName LIKE ('%" & Replace(txtSearchFirstName.Text.Trim, "'", "''") & "%')"
        End If

        If sSQLWhere.Length > 0 Then
            If sSQLString.Length > 0 Then sSQLString = sSQLString + " AND  "
            sSQLString = sSQLString + sSQLWhere
        End If
        If txtSearchUserID.Text.Trim.Length > 0 Then
            If sSQLString.Length > 0 Then sSQLString = sSQLString + " AND  "
            sSQLString = sSQLString + "  Member.UserID LIKE ('%" & Replace(txtSearchUserID.Text.Trim, "'", "''") & "%')"
        End If

        If txtSearchSurveyRecordID.Text.Trim.Length > 0 Then
            If sSQLString.Length > 0 Then sSQLString = sSQLString + " AND  "
            ' Filters on the RecordID column of the SurveyData table, not on Member.
            sSQLString = sSQLString + "  SurveyData.RecordID LIKE ('%" & Replace(txtSearchSurveyRecordID.Text.Trim, "'", "''") & "%')"
        End If

        ' Runs even with an empty fragment, so an empty search reloads without filtering.
        LoadRespondentGrid(sSQLString)

    End Sub

#End Region

#Region " Respondent Data Grid Events"
    'Respondent's Data Grid 'Load Data'
    Private Sub LoadRespondentGrid(ByVal sSQLWhere As String)
        ' Fills gvMemberList with the rows matching the given WHERE fragment; no matching rows
        ' clears the grid and shows a message except during form load.
        Dim MemberTable As New Members(Me.cn)
        Dim dtMemberList As DataTable = Nothing
        Try

            dtMemberList = MemberTable.SelectWhereDataTable(sSQLWhere)
            ' Invariant culture keeps the table's string comparisons and sorting independent of
            ' the user's regional settings.
            dtMemberList.Locale = System.Globalization.CultureInfo.InvariantCulture

            If dtMemberList.Rows.Count > 0 Then
                gvMemberList.DataSource = dtMemberList
                gvMemberList.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                gvMemberList.Refresh()
            Else
                gvMemberList.DataSource = Nothing
                ' Suppressed during load so an empty project opens without a "no matching data"
                ' prompt.
                If Not bFormIsLoading Then
                    MessageBox.Show("No matching data was found. Please enter different criteria and try again.", "Respondent Search", MessageBoxButtons.OK)
                End If

            End If

        Catch eX As Exception
            ' Any query failure only shows its message; the grid keeps whatever it showed before.
            MessageBox.Show(eX.Message)
        Finally
            If Not MemberTable Is Nothing Then MemberTable = Nothing
            If Not dtMemberList Is Nothing Then dtMemberList = Nothing
        End Try

    End Sub

    ' Respondents DataGrid Bottom Section Edit/New Form 'Load Data'
    Private Sub LoadRespondentData(ByVal gSystemUserID As Guid)

        ' Fetches one member by GUID and binds it to MemberBindingSource, which is what
        ' btnSave_Click later reads back as the edited record.
        Dim MemberTable As New Members(Me.cn)
        Dim MemberRecord As New Member
        Try
            MemberRecord = MemberTable.SelectOneInfo(gSystemUserID)
            MemberBindingSource.DataSource = MemberRecord
            ' Gender from the record is passed through GetGender and mapped F to index 1, M to
            ' index 0, anything else to no selection.
            Dim sGender As String = modProject.GetGender(MemberRecord.Gender)
            If sGender = "F" Then
                cmbGender.SelectedIndex = 1
            ElseIf sGender = "M" Then
                cmbGender.SelectedIndex = 0
            Else
                cmbGender.SelectedIndex = -1
            End If

        Catch eX As Exception
            MessageBox.Show(eX.Message)
        Finally
            If Not MemberTable Is Nothing Then MemberTable = Nothing
            ' Clears only the local variable; the binding source keeps its own reference to the
            ' record.
            If Not MemberRecord Is Nothing Then MemberRecord = Nothing
        End Try

    End Sub

#End Region

#End Region

#Region " Form Constructors "
    ''' <summary>
    ''' Without a caller the form opens maximized in edit mode.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Keeps the caller so a row click can fill its gbMemberInfo group box.
    ''' </summary>
    Public Sub New(ByVal oCaller As Windows.Forms.Form)
        InitializeComponent()
        oCallingForm = oCaller
        bHasCallingForm = True
    End Sub

    Private Sub gvMemberList_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gvMemberList.CellContentClick
        ' Reacts only to the button column and ignores the header row (-1).
        If e.ColumnIndex = 0 And e.RowIndex <> -1 Then
            Dim MemberTable As New Members(Me.cn)
            Dim MemberRecord As New Member
            oCurrentMember = New Member
            ' The shared current member is replaced by a fresh lookup using the clicked row's
            ' SystemUserID cell.
            oCurrentMember = MemberTable.SelectOneInfo(gvMemberList.Rows(e.RowIndex).Cells("SystemUserID").Value)

            If bHasCallingForm Then

                ' Controls in the caller's group box are matched by name, then filled and locked.
                Dim CB As GroupBox = oCallingForm.Controls("gbMemberInfo")
                Dim ctr As Windows.Forms.Control
                Dim c As String
                For Each ctr In CB.Controls
                    ' Names are lowercased, and with Option Compare Text the comparisons below
                    ' ignore case anyway, which is why the "cboGender" branch still matches.
                    c = ctr.Name.ToLower
                    If c = "txtfirstname" Then
                        ctr.Text = oCurrentMember.FirstName
                        ctr.Enabled = False
                    ElseIf c = "txtuserid" Then
                        ctr.Text = oCurrentMember.UserID
                        ctr.Enabled = False
                    ElseIf c = "txtmiddlename" Then
                        ctr.Text = oCurrentMember.MiddleName
                        ctr.Enabled = False
                    ElseIf c = "txtlastname" Then
                        ctr.Text = oCurrentMember.LastName
                        ctr.Enabled = False
                    ElseIf c = "txtdob" Then
                        ' An empty DOB and a DOB that fails to parse both show as blank; otherwise
                        ' the date is shown in the current culture's short format.
                        If oCurrentMember.DOB = "" Then
                            ctr.Text = ""
                        Else
                            Try
                                ctr.Text = Date.Parse(oCurrentMember.DOB).ToShortDateString
                            Catch eX As Exception
                                ctr.Text = ""
                            End Try
                        End If
                        ctr.Enabled = False
                    ElseIf c = "cboGender" Then

                        Dim cmb As ComboBox = ctr
                        Dim sGender As String = modProject.GetGender(oCurrentMember.Gender)
                        ' Same index order as the edit panel: 0 for M, 1 for F, no selection
                        ' otherwise.
                        If sGender = "M" Then
                            cmb.SelectedIndex = 0
                        ElseIf sGender = "F" Then
                            cmb.SelectedIndex = 1
                        Else
                            cmb.SelectedIndex = -1
                        End If
                        cmb.Enabled = False
                    End If

                Next
                ' Closing hands control back to the caller with its fields already filled.
                Me.Close()
            Else
                ' Edit mode loads the current grid row's member into the hidden panel.
                LoadRespondentData(gvMemberList.Rows(gvMemberList.CurrentRow.Index).Cells("SystemUserID").Value)

                ' Clearing the filters means the search reload after a save shows the unfiltered
                ' grid.
                txtSearchDOB.Text = String.Empty
                txtSearchFirstName.Text = String.Empty
                txtSearchLastName.Text = String.Empty
                txtSearchSurveyRecordID.Text = String.Empty
                txtSearchUserID.Text = String.Empty

                Me.grpRespondentInfo.Visible = True
                FirstNameTextBox.Focus()
            End If
        End If
    End Sub

    Private Sub btnNewRespondent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewRespondent.Click
        ' A new random GUID is loaded as the record's ID; on save a new row is inserted only when
        ' no stored member has the bound record's SystemUserID.
        LoadRespondentData(Guid.NewGuid)
        txtSearchDOB.Text = String.Empty
        txtSearchFirstName.Text = String.Empty
        txtSearchLastName.Text = String.Empty
        txtSearchSurveyRecordID.Text = String.Empty
        txtSearchUserID.Text = String.Empty
        ' Searching stays disabled until Save or Cancel re-enables it.
        grpRespondentSearchForm.Enabled = False
        Me.grpRespondentInfo.Visible = True
        FirstNameTextBox.Focus()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Hides the panel without saving; bound edits already made to the record are not written.
        Me.grpRespondentInfo.Visible = False
        grpRespondentSearchForm.Enabled = True
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' ReloadProjectMain is called only in standalone mode, before closing.
        If Not bHasCallingForm Then ReloadProjectMain()
        Me.Close()
    End Sub

    Private Sub txtRespondentSearch_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearchLastName.KeyUp, txtSearchFirstName.KeyUp, txtSearchUserID.KeyUp, txtSearchSurveyRecordID.KeyUp, txtSearchDOB.KeyUp
        ' Enter in any search box runs the same search as the Search button.
        If e.KeyCode = Keys.Enter Then
            BuildRespondentGridSQL()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the selected members and their survey data. The selected SystemUserIDs become a
    ''' quoted list such as 'id1','id2', which is used first against SURVEYDATA and then against
    ''' Member.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim Rows As Integer
        Dim SelectFlag As MsgBoxResult
        Dim sRowsToDelete As String = ""

        Try
            If gvMemberList.SelectedRows.Count > 0 Then
                ' Only Yes proceeds; No and Cancel leave everything unchanged.
                SelectFlag = MsgBox("Do you wish to delete the selected rows? The Respondent AND Survey Data will be permanently deleted.", MsgBoxStyle.YesNoCancel, "Delete Respondent Data?")
                If SelectFlag = MsgBoxResult.Yes Then
                    For Each r As DataGridViewRow In gvMemberList.SelectedRows
                        If sRowsToDelete = String.Empty Then
                            sRowsToDelete = "'" & r.Cells("SystemUserID").Value.ToString & "'"
                        Else
                            sRowsToDelete = sRowsToDelete + ",'" & r.Cells("SystemUserID").Value.ToString & "'"
                        End If

                    Next

                    ' Deletes use modDBAccess's own connection, opened here and closed once both
                    ' statements have run.
                    OpenConnection(oCurrentProject.ProjectPath)
                    Rows = modDBAccess.ExecuteSQLReturnNothing("DELETE FROM SURVEYDATA WHERE SystemUserID IN " & _
                                                                "(" & sRowsToDelete & ")")

                    ' A result of -1 is treated as failure, and member rows are then not deleted.
                    If Rows = -1 Then
                        MsgBox("One or more rows could not be deleted. Please retry your operation again", MsgBoxStyle.Exclamation, "Delete Survey Data")
                    Else
                        Rows = modDBAccess.ExecuteSQLReturnNothing("DELETE FROM Member WHERE SystemUserID IN " & _
                                                                "(" & sRowsToDelete & ")")

                        If Rows = -1 Then
                            MsgBox("One or more rows could not be deleted. Please retry your operation again", MsgBoxStyle.Exclamation, "Delete Survey Data")
                        Else

                            ' Grid rows are removed only after both deletes succeed, and the
                            ' project's DQE status is then reset to 0.
                            For Each row As DataGridViewRow In gvMemberList.SelectedRows
                                gvMemberList.Rows.RemoveAt(row.Index)
                            Next
                            modProject.UpdateProjectDQEStatus(0)
                        End If
                    End If
                    modDBAccess.CloseConnection()
                End If
            Else
                MsgBox("No rows are selected. Highlight the rows you wish to delete and try again.", MsgBoxStyle.Information, "Delete Respondent Data")
            End If

        Catch eX As Exception
            MsgBox("An error has occured while deleteing your respondent data.  The error encountered was as follows:" & vbCrLf & vbCrLf & eX.Message & vbCrLf & vbCrLf & "Please retry the operation again.", MsgBoxStyle.OkOnly, "Delete Respondent Data")
        End Try

    End Sub

    Private Sub frmRespondents_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the help index from the shared sHelpPath.
                Windows.Forms.Help.ShowHelpIndex(Me, sHelpPath)
        End Select
    End Sub
End Class
