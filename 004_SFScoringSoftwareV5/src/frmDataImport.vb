' Imports a delimited text file of survey responses, shows it in a grid, and then scores each row
' and saves it to the project database. Browse runs OpenDataFile. It takes the delimiter through
' the shared iFileFormat, builds oInputDataTable from the header line and the data lines, blanks
' unusable item values, and binds the table to dgDataGrid. Save runs SaveData, which first checks
' credits. For each grid row it then creates or loads oCurrentMember, fills oCurrentSurvey from
' the row's cells, scores it and saves it. The bDataScored and bDataSaved flags decide whether
' Browse and Quit ask about unsaved data. Option Compare Text makes the string = and <>
' comparisons here case-insensitive, so a header "q1" matches an item named "Q1".
Option Compare Text

Imports System.IO

Public Class frmDataImport
    Inherits System.Windows.Forms.Form

    Protected oDataRow As DataRow
    Protected oDataColumn As DataColumn
    Protected oDataColumns As DataColumnCollection
    Protected oInputDataTable As DataTable
    ''' <summary>
    ''' Set False by InitializeFormControls and at the start of a save, and set True together with
    ''' bDataSaved once a save finishes; ConfirmSaveData and cmdQuit_Click prompt only when this is
    ''' True and bDataSaved is False.
    ''' </summary>
    Protected bDataScored As Boolean
    Protected bDataSaved As Boolean
    Protected sDataFileNameNoExt As String = String.Empty
    Protected sDataFileName As String = String.Empty
    ''' <summary>
    ''' Trimmed full path from the open dialog; OpenDataFile reopens it to count lines after
    ''' parsing.
    ''' </summary>
    Protected sDataFileNamePath As String = String.Empty
    Protected sDataPath As String = String.Empty
    Protected sDataFileExtension As String = String.Empty
    ''' <summary>
    ''' Number of lines that contain the chosen delimiter, header included, so the progress label
    ''' shows one less as the record total.
    ''' </summary>
    Protected iLineCount As Integer
    Protected iColumnCount As Integer


#Region " Windows Form Designer generated code "

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        'Clear out any data grid
        With dgDataGrid
            ' OpenDataFile also resets the grid through InitializeFormControls, but only after the
            ' save prompt, so a cancelled prompt still finds the grid cleared here.
            .DataBindings.Clear()
            .Refresh()
            .ResetText()
        End With
        'Open file, parse data and display data
        Call OpenDataFile()
    End Sub

    ''' <summary>
    ''' Loads the chosen file into oInputDataTable: one text column per header field and one row
    ''' per non-blank line. In an item column a missing-data mask, and with Validate Input on a
    ''' value outside the item's responses, becomes an empty cell, which SaveData stores as missing.
    ''' </summary>
    Private Sub OpenDataFile()
        Dim readFile As StreamReader
        Dim sRecord As String
        Dim sHeaderArray() As String = Nothing
        Dim sValueArray() As String = Nothing
        Dim sValue As String
        Dim sInvalidRecords As String = String.Empty
        Dim bRecordInvalid As Boolean
        Dim iRecord As Integer = 0
        Dim iColumn As Integer
        Dim oFrmDelimiter As New frmDelimiter

        ' Asked before anything is reset: Yes saves the grid that is still loaded, Cancel leaves
        ' the current data and flags untouched, and No discards it.
        Select Case ConfirmSaveData()
            Case MsgBoxResult.Yes
                SaveData()
            Case MsgBoxResult.Cancel
                Exit Sub
        End Select
        ' Clears the flags and disables Save, so Save stays off on every early exit below until a
        ' file loads successfully.
        InitializeFormControls()

        OpenFileDialog1.Filter = "Comma-Separated files (*.csv)|*.csv|Text files (.txt, .tab)|*.txt; *.tab|All files (*.*)|*.*"
        OpenFileDialog1.FileName = String.Empty
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        sDataFileNamePath = OpenFileDialog1.FileName.Trim

        ' frmDelimiter's Cancel sets no code, so 0 left here means no delimiter was chosen.
        iFileFormat = 0
        ' The dialog is modal and reports the user's choice only by setting the shared
        ' iFileFormat.
        oFrmDelimiter.ShowDialog()
        If iFileFormat = 0 Then
            Exit Sub
        End If

        Try
            ' A failed open exits before the wait cursor is set, so no cursor reset is needed on
            ' this path.
            readFile = File.OpenText(sDataFileNamePath)
        Catch exc As Exception
            MsgBox("Unable to open file: " & sDataFileNamePath & ".  The error encountered was as follows:" & vbCrLf & vbCrLf & exc.Message & vbCrLf & vbCrLf & "Please check the file and try again.", MsgBoxStyle.OkOnly, "Unable to open file")
            Exit Sub
        End Try
        Cursor = Cursors.WaitCursor

        ' The first line read is used both to detect the format and as the first record of the
        ' loop. If it is blank, it holds no tab or comma, so an "unknown" file is read as
        ' space-delimited.
        sRecord = readFile.ReadLine
        ' "I am not sure": a tab in the header means tab-delimited, else a comma means
        ' comma-delimited, else the file is read as space-delimited.
        If iFileFormat = FileFormats.Unknown And Not sRecord Is Nothing Then
            If InStr(sRecord, TAB_DELIMITER) > 0 Then
                iFileFormat = FileFormats.Tab
            ElseIf InStr(sRecord, COMMA_DELIMITER) > 0 Then
                iFileFormat = FileFormats.Comma
            Else
                iFileFormat = FileFormats.Space
            End If
        End If

        oInputDataTable = New DataTable
        Do While Not sRecord Is Nothing
            ' Whitespace-only lines are skipped entirely and do not advance iRecord, so record
            ' numbers in the messages count only non-blank data lines.
            If sRecord.Trim <> String.Empty Then
                Select Case iFileFormat
                    Case FileFormats.Comma
                        sValueArray = sRecord.Split(COMMA_DELIMITER.ToCharArray)
                    Case FileFormats.Tab
                        sValueArray = sRecord.Split(TAB_DELIMITER.ToCharArray)
                    Case FileFormats.Space
                        sValueArray = SplitOnSpace(sRecord)
                End Select
                ' SplitOnSpace returns Nothing for a line without a space: one field.
                If sValueArray Is Nothing Then sValueArray = New String() {sRecord}
                ' Trimming makes " 5 " compare as "5" in the mask and range checks, and makes
                ' header names match item names exactly.
                For iColumn = 0 To sValueArray.Length - 1
                    sValueArray(iColumn) = sValueArray(iColumn).Trim
                Next

                ' The first non-blank line defines the columns; every later line is data.
                If sHeaderArray Is Nothing Then
                    sHeaderArray = sValueArray
                    For Each sValue In sHeaderArray
                        Try
                            oInputDataTable.Columns.Add(sValue)
                        Catch exc As DuplicateNameException
                            ' Closes the reader and resets the form, which also restores the
                            ' cursor, before abandoning the whole load.
                            MsgBox("The Datafile specified (" & sDataFileNamePath & ") has more than one column header named " & """" & sValue & """.  Please correct your data file and try again.", MsgBoxStyle.OkOnly, "Duplicate Column Header")
                            readFile.Close()
                            InitializeFormControls()
                            Exit Sub
                        End Try
                    Next
                Else
                    iRecord += 1
                    ' Only a longer record aborts the load. A shorter one is kept: with 5 headers
                    ' and 4 values, the fifth cell is left empty.
                    If sValueArray.Length > sHeaderArray.Length Then
                        MsgBox("The Datafile specified (" & sDataFileNamePath & ") has more values than column headers in " & RECORD_HEADER & " " & iRecord.ToString & ".  Please correct your data file and try again.", MsgBoxStyle.OkOnly, "Invalid Data File")
                        readFile.Close()
                        InitializeFormControls()
                        Exit Sub
                    End If
                    ' Rows.Add returns the new row, so the checks below edit the stored cells in
                    ' place.
                    oDataRow = oInputDataTable.Rows.Add(sValueArray)

                    ' The record is loaded into the items of its columns to test them: a short
                    ' record's missing values are Nothing. FoundInDataSet is False where the
                    ' text does not convert to a number.
                    ReDim Preserve sValueArray(sHeaderArray.Length - 1)
                    ' Loads this record into oCurrentSurvey so that FoundInDataSet and
                    ' ResponseValue reflect it for the checks below.
                    Call GetSurveyResponses(sHeaderArray, sValueArray)
                    bRecordInvalid = False
                    For Each oScale As Scale In oCurrentSurvey.Scales
                        For Each oItem As Item In oScale.Items
                            ' Items with no matching column are skipped, and non-item columns are
                            ' never checked.
                            If oInputDataTable.Columns.Contains(oItem.ItemName) Then
                                ' An empty cell from a short record gives "" here, so it is
                                ' neither masked nor reported.
                                sValue = oDataRow(oItem.ItemName).ToString
                                ' Masked values are cleared whether or not validation is on, and
                                ' they do not mark the record invalid.
                                If IsInMissingDataMasks(sValue) Then
                                    oDataRow(oItem.ItemName) = String.Empty
                                ElseIf bValidateInput And sValue <> String.Empty AndAlso (Not oItem.FoundInDataSet OrElse Not oItem.ResponseIsInRange(oItem.ResponseValue)) Then
                                    oDataRow(oItem.ItemName) = String.Empty
                                    bRecordInvalid = True
                                End If
                            End If
                        Next
                    Next
                    If bRecordInvalid Then
                        ' Builds a list such as "2, 5, ", whose trailing ", " is cut off in the
                        ' final message.
                        sInvalidRecords &= iRecord.ToString & ", "
                    End If
                End If
            End If
            sRecord = readFile.ReadLine
        Loop
        readFile.Close()

        ' A file holding only a header, or only blank lines, ends here with the form reset.
        If oInputDataTable.Rows.Count = 0 Then
            MsgBox("File has no data")
            InitializeFormControls()
            Exit Sub
        End If

        ' From here the grid rows, not the table, are what SaveData iterates.
        dgDataGrid.DataSource = oInputDataTable
        ' The count includes the header line; SaveData shows it less one.
        readFile = File.OpenText(sDataFileNamePath)
        ' The first reader is already consumed, so a second one is opened for the counting pass.
        iLineCount = GetNumberOfLines(readFile, iFileFormat)
        readFile.Close()
        lblDatafile.Text = sDataFileNamePath
        ' The cursor is restored here only on success; the error exits rely on
        ' InitializeFormControls.
        Cursor = Cursors.Default
        cmdSave.Enabled = True

        If sInvalidRecords <> String.Empty Then
            ' Substring drops the trailing separator: "2, 5, " becomes "2, 5".
            MsgBox("Response values that are not valid for their items will be treated as missing in " & RECORD_HEADER & "(s) " & sInvalidRecords.Substring(0, sInvalidRecords.Length - 2) & ".", MsgBoxStyle.OkOnly, "Invalid Response Values")
        End If
    End Sub

    ''' <summary>
    ''' Yes means save first, Cancel means stop, and No is also returned when no scored and unsaved
    ''' data is pending, so callers just continue.
    ''' </summary>
    Private Function ConfirmSaveData() As MsgBoxResult
        If bDataScored = True And bDataSaved = False Then
            Dim box = MsgBox("Do you wish to Save your Scored Data?", vbYesNoCancel, "Save Scored Data?")
            Return box
        Else
            Return MsgBoxResult.No
        End If
    End Function

    ''' <summary>
    ''' Returns the form to its empty state: flags off, grid unbound, Save disabled and Browse
    ''' enabled.
    ''' </summary>
    Private Sub InitializeFormControls()
        bDataScored = False
        bDataSaved = False
        Cursor = Cursors.Default
        lblDatafile.Text = String.Empty
        With dgDataGrid
            .DataSource = Nothing
            .DataBindings.Clear()
            .Refresh()
            .ResetText()
        End With
        cmdSave.Enabled = False
        lblProgress.Text = String.Empty
        cmdBrowse.Enabled = True
    End Sub
    Private Sub SaveData()
        Dim sLastUserID As String = String.Empty
        Dim dgRow As DataGridViewRow = New DataGridViewRow
        Dim dRowDate As Date = Date.Now
        Dim sUserID As String = String.Empty
        Dim bDataRowSaved As Boolean = False
        Dim bAllRowsSaved As Boolean = True
        Dim iSavedRowNumber As Integer
        Dim dgCellCollection As DataGridViewCellCollection

        ' An empty grid does nothing, not even the credit prompt.
        If dgDataGrid.RowCount = 0 Then
            Exit Sub
        End If
        ' The user may decline here, or accept scoring only the records that the credits cover.
        If CheckCreditsAndContinue() = False Then
            Exit Sub
        End If
        ' Both buttons are off during the loop so that another save or load cannot start midway;
        ' Browse is re-enabled in Finally.
        cmdSave.Enabled = False
        cmdBrowse.Enabled = False
        bDataScored = False
        bDataSaved = False

        'Set status
        Cursor = Cursors.WaitCursor
        iSavedRowNumber = 0
        sLastUserID = String.Empty
        lblProgress.Text = "Saving data..."
        ' The maximum is the table's row count, and the bar advances once per grid row.
        With ProgressBar1
            .Value = 0
            .Maximum = oInputDataTable.Rows.Count
            .Minimum = 0
            .Step = 1
            .Visible = True
        End With
        lblProgress.Visible = True

        ' One connection serves the whole loop, and Finally closes it even if a row throws.
        Call OpenConnection(oCurrentProject.ProjectPath)
        Try

            ' Rows are taken in the grid's current order.
            For Each dgRow In dgDataGrid.Rows
                iSavedRowNumber += 1
                ' Progress display errors are ignored so that they never stop the import.
                Try
                    ' With a header and 10 data lines, iLineCount is 11 and the label reads "of
                    ' 10".
                    lblProgress.Text = "Processing and Saving Record " & iSavedRowNumber.ToString & " of " & (iLineCount - 1).ToString & " for Project " & oCurrentProject.ProjectName & "."
                    lblProgress.Refresh()
                    ProgressBar1.Increment(1)
                    ProgressBar1.Refresh()
                Catch ex As Exception
                End Try
                'CollectMemberInfoFlag determines if each record represents a different person or not
                If oCurrentProject.CollectMemberInfoFlag = True Then
                    'Check if each person record already exists
                    sUserID = GetDataGridColumnValue(dgRow, "UserID")
                    'Try to load an existing person
                    oCurrentMember.Initialize()
                    ' Members are matched by the UserID column. A missing column yields "", which
                    ' is then looked up as an ID.
                    If oCurrentMember.Exists(sUserID, oCurrentProject.ProjectPath) = False Then
                        oCurrentMember = New Member
                        oCurrentMember.UserID = sUserID
                        oCurrentMember.FirstName = GetDataGridColumnValue(dgRow, "FirstName")
                        oCurrentMember.MiddleName = GetDataGridColumnValue(dgRow, "MiddleName")
                        oCurrentMember.LastName = GetDataGridColumnValue(dgRow, "LastName")
                        oCurrentMember.Gender = GetGender(GetDataGridColumnValue(dgRow, "Gender"))
                        Try
                            ' An empty or unparseable DateOfBirth makes CDate throw, so DOB is
                            ' blanked and Age set to 0 instead of failing the row.
                            oCurrentMember.DOB = CDate(GetDataGridColumnValue(dgRow, "DateOfBirth"))
                            oCurrentMember.Age = Age(oCurrentMember.DOB, Now.ToShortDateString)
                        Catch ex As Exception
                            oCurrentMember.DOB = String.Empty
                            oCurrentMember.Age = 0
                        End Try
                        ' Each newly created member gets its own GUID before it is saved.
                        oCurrentMember.SystemUserID = Guid.NewGuid
                        Try
                            ' A failure saving the member skips the row, which is then reported as
                            ' not saved.
                            SaveMemberInfo()
                        Catch ex As Exception
                            bAllRowsSaved = False
                            Continue For
                        End Try
                    Else
                        ' An existing member is loaded so that the survey saved below is linked to
                        ' that person.
                        oCurrentMember.LoadByUserID(sUserID, oCurrentProject.ProjectPath)
                    End If
                Else
                    'Save survey without associating a Member record.
                    'This will prevent an extra member record from being created.
                    oCurrentMember = New Member()
                    ' Every row gets a fresh member with a new GUID, and a failure to save it is
                    ' ignored; the survey is still scored and saved.
                    oCurrentMember.SystemUserID = Guid.NewGuid
                    Try
                        SaveMemberInfo()
                    Catch ex As Exception
                    End Try
                End If
                Try
                    ' A missing or empty SurveyDate column uses dRowDate, the same save start time
                    ' for every row. A value that cannot be assigned as a date throws and also
                    ' falls back to it.
                    oCurrentSurvey.SurveyDate = IIf(GetDataGridColumnValue(dgRow, "SurveyDate") = "", dRowDate, GetDataGridColumnValue(dgRow, "SurveyDate"))
                Catch ex As Exception
                    oCurrentSurvey.SurveyDate = dRowDate
                End Try
                ' RecordID wins when it is present; otherwise the PID column is used, and "" if
                ' neither exists.
                If GetDataGridColumnValue(dgRow, "RecordID") <> String.Empty Then
                    oCurrentSurvey.RecordID = GetDataGridColumnValue(dgRow, "RecordID")
                Else
                    oCurrentSurvey.RecordID = GetDataGridColumnValue(dgRow, "PID")
                End If
                ' Reset on each row so that one row's Timepoint never carries over to the next.
                oCurrentSurvey.Timepoint = ""
                If GetDataGridColumnValue(dgRow, "Timepoint") <> String.Empty Then
                    oCurrentSurvey.Timepoint = GetDataGridColumnValue(dgRow, "Timepoint")
                End If
                oCurrentSurvey.InputMethod = "import"
                dgCellCollection = New DataGridViewCellCollection(dgRow)
                ' The row's own cells are what the grid overload of GetSurveyResponses reads.
                dgCellCollection = dgRow.Cells
                ' Cleared first so that items with no column in the file keep no value from the
                ' previous row.
                oCurrentSurvey.ClearResponses()
                Call GetSurveyResponses(dgCellCollection)
                'Check that there are enough credits to score the survey
                If HasCreditsForSurveyID(oCurrentProject.SurveyID, 1, False) Then
                    Call ScoreSurvey(False, True, True)
                    ' A zero result from SaveSurveyData counts as a failed row.
                    bDataRowSaved = (SaveSurveyData() <> 0)
                Else
                    bDataRowSaved = False
                    ' Rows skipped for lack of credits are taken back out of the saved count; rows
                    ' skipped because a member save failed stay counted.
                    iSavedRowNumber -= 1
                End If
                If bDataRowSaved = False Then
                    bAllRowsSaved = False
                End If
            Next

            Try
                ' Runs once after all rows, and its errors are ignored.
                UpdateProjectDQEStatus(0)
            Catch ex As Exception
            End Try

        Finally
            ' Also runs when a row throws; the exception then leaves SaveData after the cursor and
            ' Browse are restored, and the messages below are skipped.
            CloseConnection()
            Cursor = Cursors.Default
            cmdBrowse.Enabled = True
        End Try
        ' A single failed row switches the message to the warning.
        If bAllRowsSaved = True Then
            MsgBox("Data successfully imported, scored, and saved to project database.", , "Data Import Successful")
        Else
            MsgBox("One or more rows was not successfully imported, scored, and saved to project database.", , "Data Import Warning")
        End If
        Try
            ' The grid is unbound after saving, so the same rows cannot be saved twice.
            With dgDataGrid
                .DataSource = Nothing
                .DataBindings.Clear()
                .Refresh()
                .ResetText()
            End With
        Catch ex As Exception
        End Try

        ' Both flags are True together, so neither ConfirmSaveData nor cmdQuit_Click will prompt
        ' until the next load resets them.
        bDataScored = True
        bDataSaved = True
        lblProgress.Text = iSavedRowNumber.ToString & " records imported, scored, and saved for Project: " & oCurrentProject.ProjectName & "."
        ProgressBar1.Visible = False
        lblDatafile.Text = String.Empty
        Cursor = Cursors.Default
        cmdSave.Enabled = False
        cmdBrowse.Enabled = True
        Me.TopMost = True
    End Sub
    ''' <summary>
    ''' Pairs headers with values by position, so Values must be at least as long as Headers;
    ''' OpenDataFile pads it first. Each header that matches an item name gets its value written
    ''' through SetResponseValue.
    ''' </summary>
    Private Sub GetSurveyResponses(ByVal Headers() As String, ByVal Values() As String)
        Dim sColumnName As String = String.Empty
        Dim sHeader As String
        Dim sValue As String = String.Empty
        Dim iColumn As Integer
        iColumn = 0
        For Each sHeader In Headers
            sColumnName = sHeader
            'SetResponseValue writes a value to the current survey data in the oCurrentSurvey object.
            For Each oScale As Scale In oCurrentSurvey.Scales
                For Each oItem As Item In oScale.Items
                    If sColumnName = oItem.ItemName Then
                        ' A padded position for a short record holds Nothing.
                        sValue = Values(iColumn)
                        SetResponseValue(sColumnName, sValue)
                        ' Only the item loop is left, so the same name in another scale is matched
                        ' and set again.
                        Exit For
                    End If
                Next
            Next
            iColumn += 1
        Next
    End Sub
    ''' <summary>
    ''' Reads a grid row's cells by the grid column name. Unlike the array overload, it writes every
    ''' matching item in every scale without stopping.
    ''' </summary>
    Private Sub GetSurveyResponses(ByVal DataGridViewCells As DataGridViewCellCollection)
        Dim oCell As DataGridViewCell
        Dim sColumnName As String
        Dim sValue As String = String.Empty
        Dim iColumn As Integer
        iColumn = 0

        For Each oCell In DataGridViewCells
            sColumnName = dgDataGrid.Columns(oCell.ColumnIndex).Name
            'SetResponseValue writes a value to the current survey data in the oCurrentSurvey object.
            For Each oScale As Scale In oCurrentSurvey.Scales
                For Each oItem As Item In oScale.Items
                    If sColumnName = oItem.ItemName Then
                        ' Null cells become "", so an item left empty by the load checks is passed
                        ' to scoring as an empty response.
                        If oCell.Value Is DBNull.Value Or oCell.Value Is Nothing Then
                            sValue = String.Empty
                        Else
                            sValue = oCell.Value.ToString
                        End If
                        SetResponseValue(sColumnName, sValue)
                    End If
                Next
            Next
            iColumn += 1
        Next
    End Sub

    ''' <summary>
    ''' With unsaved scored data, Yes saves and keeps the form open, and No closes without saving.
    ''' Otherwise the main view is reloaded and the form closes.
    ''' </summary>
    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        If (bDataScored = True) And (bDataSaved = False) Then
            Dim box = MsgBox("Your data has not yet been saved to the Project database.  Do you wish to save your scored data before closing?", vbYesNo, "Save Scored Data?")
            If box = MsgBoxResult.Yes Then
                SaveData()
            Else
                Call ReloadProjectMain()
                Me.Close()
            End If
        Else
            Call ReloadProjectMain()
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' A missing column or a null value makes the lookup throw, so the function returns "" instead.
    ''' Callers therefore treat an absent column the same as an empty one.
    ''' </summary>
    Private Function GetDataGridColumnValue(ByVal dgRow As DataGridViewRow, ByVal sColumnName As String) As String
        Dim sValue As String = String.Empty
        Try
            sValue = dgRow.Cells(sColumnName).Value.ToString
        Catch ex As Exception
        End Try
        Return sValue
    End Function
    ''' <summary>
    ''' Queries survey credits and, when the project flag is set, the same product credit that the
    ''' Medical Expenditure branch of CheckCreditsAndContinue checks. It shows nothing and returns
    ''' nothing.
    ''' </summary>
    Private Sub CheckCredits()
        Dim bHasCredits As Boolean = False
        bHasCredits = HasCreditsForSurveyID(oCurrentProject.SurveyID, 1, False)
        If bHasCredits = False Then
            'Do nothing - no error message.
            Exit Sub
        End If
        'Report if Medical Expenditure Credit is insufficient
        If oCurrentProject.MedicalExpenditureFlag Then
            bHasCredits = HasCreditsForProductID(7, 1, False)
        End If
        If bHasCredits = False Then
            'Do nothing - no error message for Medical Expenditure
        End If
    End Sub
    ''' <summary>
    ''' Compares the available credits with the grid's row count and offers to continue with a
    ''' partial file. When survey credits fall short, only that prompt is shown; the add-on credit
    ''' checks run only when survey credits cover every row. Cancel on any prompt returns False. For
    ''' example, 10 rows and 4 survey credits gives the "first 4 record(s)" prompt, and OK returns
    ''' True.
    ''' </summary>
    Private Function CheckCreditsAndContinue() As Boolean
        Dim bContinue As Boolean = True
        Dim iMaxRecordsToCheck As Integer = 0
        Dim iCreditsAvailable As Integer = 0
        Dim box As MsgBoxResult

        iMaxRecordsToCheck = dgDataGrid.RowCount

        If iMaxRecordsToCheck < 0 Then
            'Can't score an empty file
            MsgBox("File has no data")
            Return False
        End If

        'Report if Survey Credits are insufficient
        iCreditsAvailable = NumberCreditsForSurveyID(oCurrentProject.SurveyID)
        If iCreditsAvailable < iMaxRecordsToCheck Then
            box = MsgBox("You do not have enough credits to score the entire file.  You have " & iCreditsAvailable.ToString & " credit(s) and the file has " & iMaxRecordsToCheck.ToString & " record(s)." & vbNewLine & "Would you like to score and save the first " & iCreditsAvailable.ToString & " record(s) only?", vbOKCancel, "Unable to score entire datafile")
            If box = MsgBoxResult.Cancel Then
                bContinue = False
                Return bContinue
            End If
        Else
            'Report if Medical Expenditure Credit is insufficient
            If oCurrentProject.MedicalExpenditureFlag Then
                iCreditsAvailable = NumberCreditsForProductID(7)
                If iCreditsAvailable < iMaxRecordsToCheck Then
                    ' A partial credit balance offers a partial run, while zero credits gets a
                    ' different message that offers to score without this add-on.
                    If iCreditsAvailable > 0 Then
                        box = MsgBox("You do not have enough credits to score Medical Expenditure for the entire file.  You have " & iCreditsAvailable.ToString & " credit(s) and the file has " & iMaxRecordsToCheck.ToString & " record(s)." & vbNewLine & "Would you like to score Medical Expenditure for the first " & iCreditsAvailable.ToString & " record(s) only?", vbOKCancel, "Unable to score Medical Expenditure for entire datafile")
                        If box = MsgBoxResult.Cancel Then
                            bContinue = False
                            Return bContinue
                        End If
                    Else
                        box = MsgBox("You have no remaining Medical Expenditure credits, so you will not get Medical Expenditure scores for this datafile. Click 'OK' if you wish to score your records only.", vbOKCancel, "Unable to score Medical Expenditure for datafile")
                        If box = MsgBoxResult.Cancel Then
                            bContinue = False
                            Return bContinue
                        End If
                    End If
                End If
            End If
            'Report if MHEnhanced Credit is insufficient
            If oCurrentSurvey.HasMHEnhanced Then
                iCreditsAvailable = NumberCreditsForProductID(8)
                If iCreditsAvailable < iMaxRecordsToCheck Then
                    If iCreditsAvailable > 0 Then
                        box = MsgBox("You do not have enough credits to score MHEnhanced for the entire file.  You have " & iCreditsAvailable.ToString & " credit(s) and the file has " & iMaxRecordsToCheck.ToString & " record(s)." & vbNewLine & "Would you like to score MHEnhanced for the first " & iCreditsAvailable.ToString & " record(s) only?", vbOKCancel, "Unable to score MHEnhanced for entire datafile")
                        If box = MsgBoxResult.Cancel Then
                            bContinue = False
                            Return bContinue
                        End If
                    Else
                        box = MsgBox("You have no remaining MHEnhanced credits, so you will not get MHEnhanced scores for this datafile. Click 'OK' if you wish to score your records only.", vbOKCancel, "Unable to score MHEnhanced for datafile")
                        If box = MsgBoxResult.Cancel Then
                            bContinue = False
                            Return bContinue
                        End If
                    End If
                End If
            End If
            'Report if PainEnhanced Credit is insufficient
            If oCurrentSurvey.HasPainEnhanced Then
                iCreditsAvailable = NumberCreditsForProductID(9)
                If iCreditsAvailable < iMaxRecordsToCheck Then
                    If iCreditsAvailable > 0 Then
                        box = MsgBox("You do not have enough credits to score PainEnhanced for the entire file.  You have " & iCreditsAvailable.ToString & " credit(s) and the file has " & iMaxRecordsToCheck.ToString & " record(s)." & vbNewLine & "Would you like to score PainEnhanced for the first " & iCreditsAvailable.ToString & " record(s) only?", vbOKCancel, "Unable to score PainEnhanced for entire datafile")
                        If box = MsgBoxResult.Cancel Then
                            bContinue = False
                            Return bContinue
                        End If
                    Else
                        box = MsgBox("You have no remaining PainEnhanced credits, so you will not get PainEnhanced scores for this datafile. Click 'OK' if you wish to score your records only.", vbOKCancel, "Unable to score PainEnhanced for datafile")
                        If box = MsgBoxResult.Cancel Then
                            bContinue = False
                            Return bContinue
                        End If
                    End If
                End If
            End If
        End If
        Return bContinue
    End Function
    ''' <summary>
    ''' Counts the lines that contain the delimiter for the given format code: 1 is a comma, 2 a tab
    ''' and 3 a space. Blank lines and lines without that delimiter are not counted. For example,
    ''' the header "a,b", three data lines and a blank line give 4.
    ''' </summary>
    Private Function GetNumberOfLines(ByVal fileContent As StreamReader, ByVal fileFormat As Integer) As Integer
        Dim iResult As Integer = 0
        Dim sDelimiter As String = String.Empty
        Dim sText As String = String.Empty
        Select Case fileFormat
            Case 1
                sDelimiter = ","
            Case 3
                sDelimiter = " "
            Case 2
                sDelimiter = Chr(9)
            Case 4
        End Select
        sText = fileContent.ReadLine
        Do While Not sText Is Nothing
            If InStr(sText, sDelimiter) > 0 Then
                iResult += 1
            End If
            sText = fileContent.ReadLine
        Loop
        Return iResult
    End Function

#End Region

    Private Sub frmDataImport_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Re-maximizes the form each time it is activated.
        Me.WindowState = FormWindowState.Maximized
    End Sub
    Private Sub frmDataImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Save stays off until a file has loaded.
        cmdSave.Enabled = False
    End Sub
End Class
