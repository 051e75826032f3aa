' Lets the user load a delimited text file of scale values, check it against the scales of the
' survey picked in cboSurvey, convert each row with SF36Class or SF36V2Class, and export the
' result as comma-separated text. cmdBrowse_Click reads the file into oInputDataTable and marks
' each Scale with the column it came from (DataOrder, FoundInDataSet). ScoreData relies on those
' marks, copies the input into oDataTable with the converted columns added, and SaveData writes
' oDataTable out. A survey must be chosen first: Load selects the first entry, and the change
' handler sets oSF36Survey and builds the scoring-method radio buttons that ScoreData reads back.
' Option Compare Text makes every string = and Select Case comparison here ignore case.
Option Compare Text

Imports System.IO
Imports System.Text
Imports System.Data.DataTable
Imports System.Data.DataColumn
Imports Microsoft.Win32


Partial Public Class frmNBSCalculator

    ''' <summary>
    ''' The form passed to the second constructor; the parameterless constructor leaves it Nothing.
    ''' </summary>
    Dim oCallingForm As System.Windows.Forms.Form

    ''' <summary>
    ''' Set when Escape is pressed and polled by the import loop, which calls Application.DoEvents
    ''' so the key press can be handled while the file is being read; cleared each time a file is
    ''' chosen.
    ''' </summary>
    Protected bScoreCancelled As Boolean
    ''' <summary>
    ''' SaveData uses oDataRow and oDataColumn as its For Each variables while writing rows and
    ''' columns.
    ''' </summary>
    Protected oDataRow As DataRow
    Protected oDataColumn As DataColumn
    Protected oDataColumns As DataColumnCollection
    ''' <summary>
    ''' Scored output: ScoreData replaces it with a copy of oInputDataTable plus one Double column
    ''' per scale, SaveData exports it, and the right-click handler reads its column names.
    ''' </summary>
    Protected oDataTable As DataTable = New DataTable
    ''' <summary>
    ''' Counts every line read from the current file, header included, so a data record's number is
    ''' iLineCount - 1.
    ''' </summary>
    Protected iLineCount As Integer
    Protected sDataFileName As String = String.Empty
    Protected sDataFileNamePath As String = String.Empty
    Protected sDataPath As String = String.Empty
    Protected sDataFileExtension As String = String.Empty
    Protected sDataFileNameNoExt As String = String.Empty
    ''' <summary>
    ''' bDataScored becomes True after ScoreData and bDataSaved after a completed SaveData;
    ''' ConfirmSaveData asks only when the first is True and the second False, and a new import or
    ''' survey change resets both.
    ''' </summary>
    Protected bDataScored As Boolean
    Protected bDataSaved As Boolean
    Protected bSendToMainMenu As Boolean = False
    ''' <summary>
    ''' Raw imported table with one untyped column per header field and rows as read; ScoreData
    ''' reads each scale's input from it at index DataOrder - 1.
    ''' </summary>
    Protected oInputDataTable As DataTable

    ''' <summary>
    ''' The survey picked in cboSurvey; its Scales carry DataOrder and FoundInDataSet from the
    ''' import to scoring, so it must be set before Browse or Score runs.
    ''' </summary>
    Protected oSF36Survey As Survey

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Same as the parameterless constructor, but also keeps the caller in oCallingForm.
    ''' </summary>
    Public Sub New(ByVal oCaller As System.Windows.Forms.Form)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        oCallingForm = oCaller

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " eventHandlers"

    Private Sub frmNBSCalculator_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        'Ensures that the nested form is maximized and consistent with the parent application
        'form.
        Me.WindowState = FormWindowState.Maximized

    End Sub

    ''' <summary>
    ''' Setting the index raises cboSurvey_SelectedIndexChanged, which assigns oSF36Survey and
    ''' builds the method buttons; cmdBrowse_Click reads oSF36Survey.Scales, so it needs this to
    ''' have run.
    ''' </summary>
    Private Sub frmScaleScores_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'SF-36 is always first in the list of Survey Types.
        cboSurvey.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' cmdBrowse_Click enables this button at the end of an import that passed its checks, so
    ''' ScoreData can expect oInputDataTable and the scales' DataOrder values to be filled.
    ''' </summary>
    Private Sub cmdScore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdScore.Click
        ScoreData()
    End Sub


    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        'PURPOSE: Reads and validates the selected data file and displays it in the grid

        Dim iColumnCount As Integer = 0
        Dim iColumn As Integer
        ' These hold how many fields the header would split into with a comma, a tab or spaces;
        ' the largest count picks the delimiter.
        Dim iCommaCount As Integer = 0
        Dim iTabCount As Integer = 0
        Dim iSpaceCount As Integer = 0
        Dim readFile As System.IO.StreamReader
        Dim sHeaderArray() As String = Nothing
        Dim stArrayMember As String = String.Empty
        'interim Record string
        Dim sInterimArray() As String = Nothing
        Dim stItem As String = String.Empty
        ' Each header field that matches a scale adds one. The total is compared with
        ' NumRequiredScales after the file has been read.
        Dim iItemCount As Integer  'Keep track of number of scales found
        Dim sHeaderRecord As String = String.Empty
        ' colMissingRecords keeps up to ten distinct data-record numbers, as strings, that have a
        ' value that does not parse; bIsTooManyMissing is set when another distinct record turns
        ' up after ten are held.
        Dim bIsOneMissingRecord As Boolean = False
        Dim colMissingRecords As Collection
        Dim bIsTooManyMissing As Boolean = False
        Dim sScaleName As String
        Dim sCommaDelimitedHeader() As String
        Dim sTabDelimitedHeader() As String
        Dim sSpaceDelimitedHeader() As String
        Dim sMessage As String
        Dim iReply As MsgBoxResult
        Dim oScale As Scale

        colMissingRecords = New Collection

        Dim oFrmDelimiter As New frmDelimiter

        ' The grid is cleared first, so the previous file is not left on screen while the dialog
        ' is open.
        Dim oDataGrid As DataGrid = dgDataGrid
        With oDataGrid
            .DataBindings.Clear()
            .ResetText()
            .Refresh()
        End With
        oDataGrid = Nothing

        Me.Refresh()

        'Reset control flags for each survey object
        For Each oScale In oSF36Survey.Scales
            oScale.FoundInDataSet = False
        Next

        'RESET CONTROLS AND VALUES...
        bDataScored = False
        bDataSaved = False
        cmdSave.Enabled = False

        'Determine Starting Data Path from Registry
        sDataPath = ReadRegistryKey("Software\\DraleTra Incorporated\\Health Outcomes Scoring Software 5.0\\Default Settings", RegistryHive.LocalMachine, "Data Directory")

        'Can not find path in Registry, default to the demo folder
        If sDataPath = String.Empty Then
            sDataPath = System.Windows.Forms.Application.StartupPath & "\demo\"
        End If

        If Not sDataPath = String.Empty Then
            'Sets initial and current data directory to value set in the Registry
            Try
                ' The assignment is wrapped so that a bad stored directory still lets the dialog
                ' open.
                OpenFileDialog1.InitialDirectory = sDataPath
            Catch exc As Exception

            End Try
        End If

        'Filter file display to text files only
        OpenFileDialog1.Filter = "Comma-Separated files (*.csv)|*.csv|Text files (.txt, .tab)|*.txt; *.tab|All files (*.*)|*.*"

        OpenFileDialog1.FilterIndex = 0
        OpenFileDialog1.FileName = String.Empty

        'Initialize these settings at each invocation. Could have
        'changed due to user going to other windows as this is a
        'application-modal window
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            'Set record count
            bScoreCancelled = False
            ' The header line is counted too, so after the loop iLineCount equals the number of
            ' lines read.
            iLineCount = 0

            lblProgress.Text = String.Empty

            'Set the sInputRecord to the return value
            sDataFileNamePath = OpenFileDialog1.FileName.Trim

            'Get the sDataFile name from the sDataPath
            sDataFileName = sDataFileNamePath.Substring(sDataFileNamePath.LastIndexOf(Path.DirectorySeparatorChar) + 1).Trim

            'Set data path
            sDataPath = sDataFileNamePath.Substring(0, sDataFileNamePath.LastIndexOf(Path.DirectorySeparatorChar)).Trim

            ' Example: a path ending in \data\study.one.csv gives sDataFileName study.one.csv,
            ' sDataPath ending in \data, extension csv and base name study.one. The split uses the
            ' last dot, and SaveData reuses the base name for the default output file.
            If sDataFileName.LastIndexOf(".") >= 0 Then
                sDataFileExtension = sDataFileName.Substring(sDataFileName.LastIndexOf(".") + 1).Trim
                sDataFileNameNoExt = sDataFileName.Substring(0, sDataFileName.LastIndexOf(".")).Trim
            Else
                ' With no dot in the name, the whole name is the base name and the extension is
                ' empty.
                sDataFileExtension = String.Empty
                sDataFileNameNoExt = sDataFileName
            End If

            'Ensure file is not Excel
            If sDataFileExtension.ToUpper() = "XLS" Then
                ' Only an extension equal to XLS, in any case, is refused here; every other
                ' extension goes on to the text parser.
                MsgBox("This application currently does not support Microsoft Excel files.  Currently supported file types are .csv and .txt files.  For assistance in formating your Data File, please review the Help Files.", , "Unable to open file")
                Me.cmdBrowse.Focus()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            'Open the datafile
            If File.Exists(sDataFileNamePath) Then
                lblDatafile.Text = "Reading and Validating Datafile..."

                'Set cursor to hourglass in the application
                Me.Cursor = Cursors.WaitCursor

                'Determine length of data file and set progress bar
                Dim lngFileSize As Long = FileLen(sDataFileNamePath)
                ' lngBytesRead adds up the character count of each line read, without line breaks,
                ' and is set against the file length on the progress bar, so the bar can stop
                ' short of its maximum.
                Dim lngBytesRead As Long = 0

                'Update Registry entry for Data Directory
                Try
                    'Record the paths to the registry...
                    SetRegistryKey("Software\\DraleTra Incorporated\\Health Outcomes Scoring Software 5.0\\Default Settings", "Data Directory", sDataPath, RegistryHive.LocalMachine, True)
                Catch exc As Exception

                End Try

                ' readFile stays open for the rest of the import. If opening fails, the form is
                ' reset and nothing is read.
                Try
                    'Extract first line of the file to determine Delimiter
                    readFile = File.OpenText(sDataFileNamePath)

                Catch exc As Exception
                    'Issue warning that file could not be opened and quit processing.
                    MsgBox("Unable to open file: " & sDataFileNamePath & ".  The error encountered was as follows:" & vbCrLf & vbCrLf & exc.Message & vbCrLf & vbCrLf & "Please check the file and try again.", MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "Unable to open file")
                    InitializeFormControls()
                    Me.Cursor = Cursors.Default
                    Exit Sub

                End Try

                'Set initial iFileFormat (i.e., no type determined)
                iFileFormat = 4

                ' The first line is used twice: here to choose the delimiter, and again as the
                ' first pass of the loop below, where it builds the columns.
                sHeaderRecord = readFile.ReadLine

                ' A value of 4 means no delimiter has been chosen. An empty file leaves it at 4
                ' with a Nothing header, so the loop is skipped and the completeness check later
                ' reports the scales as missing.
                If iFileFormat = 4 And Not sHeaderRecord Is Nothing Then
                    'Set runtime variable for EndOfFile
                    lngBytesRead = lngBytesRead + sHeaderRecord.Length

                    'See if the Comma, Tab, or Space Delimited Record is a valid one
                    'First see if it is comma-delimited
                    sCommaDelimitedHeader = sHeaderRecord.Split(",".ToCharArray)
                    sTabDelimitedHeader = sHeaderRecord.Split(vbTab.ToCharArray)
                    ' SplitOnSpace may return Nothing, which the count below treats as zero
                    ' fields.
                    sSpaceDelimitedHeader = SplitOnSpace(sHeaderRecord, "")

                    'Calculate count of potential columns for each possible delimiter
                    For Each sScaleName In sCommaDelimitedHeader
                        iCommaCount = iCommaCount + 1
                    Next
                    If Not sSpaceDelimitedHeader Is Nothing Then
                        For Each sScaleName In sSpaceDelimitedHeader
                            iSpaceCount = iSpaceCount + 1
                        Next
                    Else
                        iSpaceCount = 0
                    End If
                    For Each sScaleName In sTabDelimitedHeader
                        iTabCount = iTabCount + 1
                    Next

                    If iCommaCount = 0 And iTabCount = 0 And iSpaceCount = 0 Then
                        'File does not appear to contain valid data
                        sMessage = "The Datafile specified (" & sDataFileNamePath & ") does not appear to contain valid " & vbLf & vbCr & oSF36Survey.SurveyName & " Data.  " & _
                            "Please ensure that you have selected the correct Survey to score and have specified the correct Datafile."
                        iReply = MsgBox(sMessage, MsgBoxStyle.OkOnly, "Invalid Data File")

                        'Initialize form controls and exit sub
                        InitializeFormControls()
                        Exit Sub

                    End If

                    'Determine file format
                    If iCommaCount > iTabCount Then
                        ' Ties go to the later candidate: comma must beat both tab and space, tab
                        ' must beat space, and anything else is read as space-delimited. Example:
                        ' a one-field header gives counts 1, 1, 1 and is read as space-delimited;
                        ' PF,RP,BP gives comma 3 and tab 1, so comma wins when the space split
                        ' gives fewer than 3 fields.
                        If iCommaCount > iSpaceCount Then
                            'File is comma-delimited
                            iFileFormat = 1
                        Else
                            'File is space-delimited
                            iFileFormat = 3
                        End If
                    Else
                        If iTabCount > iSpaceCount Then
                            'File is tab-delimited
                            iFileFormat = 2
                        Else
                            'File is space-delimited
                            iFileFormat = 3
                        End If

                    End If

                End If


                Try
                    ' Each import starts from a fresh table, so headers and rows from an earlier
                    ' file do not carry over.
                    oInputDataTable = New DataTable
                    With oInputDataTable
                        .Clear()
                        .Columns.Clear()
                        .Rows.Clear()
                    End With

                Catch exc As Exception
                    'Do Nothing. This catches the scenario where the user scores one data set
                    'and then attempts to subsequently score another. 
                End Try

                ' Set when a header equals the HT scale's name. The exact-name match also adds HT
                ' to iItemCount, and the completeness check below makes up for that.
                Dim bIsHT_Scored As Boolean = False

                With Me.ProgressBar1
                    ' The bar starts at the header's length because that line is already counted
                    ' in lngBytesRead.
                    .Minimum = CInt(lngBytesRead)
                    .Maximum = CInt(lngFileSize)
                    .Show()
                End With
                lblProgress.Visible = True

                'Loop through datafile
                Do While Not sHeaderRecord Is Nothing
                    'Stop Processing if Escape is pressed...
                    Application.DoEvents()
                    ' The Escape key, handled during the DoEvents call above, sets this flag;
                    ' leaving the loop here goes straight to the cancellation cleanup after the
                    ' loop.
                    If bScoreCancelled = True Then
                        Exit Do
                    End If

                    'Keep count of record number
                    iLineCount = iLineCount + 1
                    ' The first line builds the columns and the scale-to-column map; every later
                    ' line is a data record.
                    If iLineCount = 1 Then
                        ' Header and data lines are split by the same chosen delimiter, so their
                        ' field positions line up.
                        Select Case iFileFormat
                            Case 1
                                sHeaderArray = sHeaderRecord.Split(",".ToCharArray)
                            Case 2
                                sHeaderArray = sHeaderRecord.Split(vbTab.ToCharArray)
                            Case 3
                                sHeaderArray = SplitOnSpace(sHeaderRecord, "")
                        End Select
                        'Loop through the array of column headers and add the column header to the datatable's
                        'Columns collection
                        For Each stArrayMember In sHeaderArray
                            Application.DoEvents()
                            'Keep count of column headers
                            iColumnCount = iColumnCount + 1

                            ' iColumnCount is the 1-based position of this header field. A
                            ' matching Scale keeps it in DataOrder, and ScoreData subtracts one
                            ' from it to index oInputDataTable.
                            For Each oScale In oSF36Survey.Scales
                                ' In the test below And binds before Or, so a header equal to the
                                ' scale name matches any scale, HT included, while a header equal
                                ' to the name plus _NBS matches only scales other than HT.
                                ' Example: headers PF and PF_NBS both match the PF scale,
                                ' DataOrder ends at the later one, and iItemCount goes up twice.
                                Application.DoEvents()
                                'We want to test for equal values AND if the column header is HT, the DataOrder must
                                'equals the iColumnCount variable (because there will be multiple HT keys...we want the
                                'one that immediately preceeds the HT_SF or HS_SF key...
                                If oScale.ScaleName.Trim.ToUpper = stArrayMember.Trim.ToUpper Or oScale.ScaleName.Trim.ToUpper & "_NBS" = stArrayMember.Trim.ToUpper And Not oScale.ScaleName.Trim.ToUpper = "HT" Then
                                    oScale.DataOrder = iColumnCount
                                    iItemCount = iItemCount + 1
                                    oScale.FoundInDataSet = True
                                End If

                                ' HT is flagged only by its plain name; an HT_NBS header does not
                                ' set this flag.
                                If oScale.ScaleName.Trim.ToUpper = "HT" And stArrayMember.Trim.ToUpper = oScale.ScaleName Then
                                    bIsHT_Scored = True
                                End If

                            Next

                            Try
                                ' Columns are untyped and named exactly as the header field. A
                                ' repeated name raises DuplicateNameException and stops the
                                ' import; any other failure to add a column is ignored.
                                oInputDataTable.Columns.Add(stArrayMember)
                            Catch exc As DuplicateNameException
                                'Column header appears twice
                                sMessage = "The Datafile specified (" & sDataFileNamePath & ") has more than one column header named " & """" & stArrayMember & """.  Please correct your data file and try again."
                                MsgBox(sMessage, MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "Duplicate Column Header")
                                InitializeFormControls()
                                Exit Sub
                            Catch exc As Exception
                            End Try

                        Next

                    Else

                        'Centralized approach for data record here. Check to ensure that data is consistent with the scale name in the question
                        iColumn = 0
                        Select Case iFileFormat
                            Case 1
                                sInterimArray = sHeaderRecord.Split(",".ToCharArray)
                            Case 2
                                sInterimArray = sHeaderRecord.Split(vbTab.ToCharArray)
                            Case 3
                                sInterimArray = SplitOnSpace(sHeaderRecord, "")
                        End Select
                        ' bValidateInput controls only the numeric check of scale fields; the row
                        ' is added below in either case.
                        If bValidateInput = True Then
                            If Not sInterimArray Is Nothing Then
                                For Each stItem In sInterimArray

                                    'This gives 
                                    'VB the chance to interrupt this procedure...
                                    Application.DoEvents()

                                    ' iColumn is the 1-based field position, compared with each
                                    ' scale's DataOrder.
                                    iColumn = iColumn + 1

                                    For Each oScale In oSF36Survey.Scales
                                        'give VB the chance to interrupt this procedure...
                                        Application.DoEvents()

                                        ' A field is checked only when its position equals some
                                        ' scale's DataOrder; other columns may hold anything.
                                        If oScale.DataOrder = iColumn Then
                                            If stItem.Trim = String.Empty Then
                                                ' A blank field is replaced by -1 so that it parses
                                                ' and is not reported. Only the loop variable
                                                ' changes, so the row added below still holds the
                                                ' blank.
                                                stItem = "-1"

                                            End If
                                            Try
                                                ' The only test is whether the field parses; the
                                                ' parsed value itself is discarded.
                                                Dim dVal As Double = Double.Parse(stItem)
                                            Catch exc As Exception
                                                bIsOneMissingRecord = False
                                                ' The stored numbers are searched first, so a record
                                                ' is listed once even when several of its fields
                                                ' fail.
                                                For iCount As Integer = 1 To colMissingRecords.Count
                                                    Application.DoEvents()
                                                    If CStr(colMissingRecords.Item(iCount)) = CStr(iLineCount - 1) Then
                                                        bIsOneMissingRecord = True
                                                        Exit For
                                                    End If
                                                Next
                                                If bIsOneMissingRecord = False Then
                                                    ' At most ten record numbers are kept for the
                                                    ' message. Example: with ten already held, an
                                                    ' eleventh distinct bad record only sets
                                                    ' bIsTooManyMissing.
                                                    If colMissingRecords.Count < 10 Then
                                                        colMissingRecords.Add(CStr(iLineCount - 1))
                                                    Else
                                                        ' if data contains 10 or more invalid/missing scale values,
                                                        'then give user the opportunity to not score this data
                                                        bIsTooManyMissing = True
                                                    End If

                                                End If
                                                ' After its first failure this field leaves the
                                                ' scale loop; the next field is still checked.
                                                Exit For
                                            End Try

                                        End If
                                    Next
                                Next
                            End If
                        End If

                        'Add data to column
                        Try
                            ' A line with more fields than there are header columns makes Rows.Add
                            ' throw, which stops the whole import with the inconsistent-data
                            ' message. A shorter line is accepted, and its remaining cells keep
                            ' their defaults.
                            oInputDataTable.Rows.Add(sInterimArray)
                            Application.DoEvents()
                        Catch exc As Exception
                            'Data is fine from a row/column number perspective, but the ScaleName case differs
                            sMessage = "The Datafile specified (" & sDataFileNamePath & ") does not contain data that is consistent with the " & oSF36Survey.SurveyName & " survey.  Please check your data file and try again."
                            MsgBox(sMessage, MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "Invalid Data File")
                            InitializeFormControls()
                            Exit Sub
                        End Try

                    End If

                    'Get next record
                    sHeaderRecord = readFile.ReadLine
                    ' ReadLine returns Nothing at the end of the file, and that ends the loop.
                    If Not sHeaderRecord Is Nothing Then
                        lngBytesRead = lngBytesRead + sHeaderRecord.Length
                    End If

                    Application.DoEvents()
                    'Update progress bar and label
                    Try
                        ' Progress updates are wrapped so that a value outside the bar's range
                        ' cannot stop the import.
                        With Me.ProgressBar1
                            'Update bar
                            .Value = CInt(lngBytesRead)
                            .Refresh()
                        End With

                        With Me.lblProgress
                            ' The custom format adds group separators; a count of zero formats as
                            ' an empty string.
                            .Text = "Importing data file - " & lngBytesRead.ToString("###,###,###,###") & " bytes read of " & lngFileSize.ToString("###,###,###,###")
                            .Refresh()
                        End With

                    Catch exc As Exception

                    End Try


                Loop

                'Remove progress bar and progress label here
                With Me.ProgressBar1
                    .Minimum = 0
                    .Maximum = 0
                    .Visible = False
                End With

                Me.lblProgress.Text = String.Empty

                ' On cancel, the grid binding from the partial read is cleared and ActionCancelled
                ' runs before the usual reset.
                If bScoreCancelled = True Then
                    'reset controls
                    Try
                        Dim oDataGridView As DataGrid = Me.dgDataGrid
                        With oDataGridView
                            .DataBindings.Clear()
                            .Refresh()
                            .ResetText()
                        End With
                        oDataGridView = Nothing
                    Catch exc As Exception
                        'Group Box is not visible
                    End Try
                    ActionCancelled()
                    InitializeFormControls()
                    Exit Sub
                End If

                If colMissingRecords.Count >= 1 Then
                    Dim sRecord As String = String.Empty
                    For iCount As Integer = 1 To colMissingRecords.Count
                        Application.DoEvents()
                        sRecord += CStr(colMissingRecords(iCount)) & ", "

                    Next
                    ' Example with records 2, 5 and 9: "2, 5, 9, " is cut at its last comma to "2,
                    ' 5, 9", and " and" is inserted after the final comma, giving "2, 5, and 9".
                    ' With two records "2, 5" becomes "2, and 5" and then loses its commas: "2 and
                    ' 5". A single record is only trimmed.
                    If colMissingRecords.Count > 2 Then
                        sRecord = sRecord.Substring(0, sRecord.LastIndexOf(",")).Trim
                        sRecord = sRecord.Insert(sRecord.LastIndexOf(",") + 1, " and")
                        sRecord = "Data File Record Numbers " & sRecord
                    ElseIf colMissingRecords.Count = 2 Then
                        sRecord = sRecord.Substring(0, sRecord.LastIndexOf(",")).Trim
                        sRecord = sRecord.Insert(sRecord.LastIndexOf(",") + 1, " and")
                        sRecord = sRecord.Replace(",", String.Empty)
                        sRecord = "Data File Record Numbers " & sRecord
                    Else
                        sRecord = sRecord.Substring(0, sRecord.LastIndexOf(",")).Trim
                        sRecord = "Data File Record Number " & sRecord

                    End If

                    ' The wording depends on whether more than ten records failed. In both cases
                    ' the user may go on, and answering No resets the form without binding the
                    ' data.
                    If bIsTooManyMissing = True Then
                        sMessage = "The Data File specified (" & sDataFileNamePath & ") appears to have at least " & "ten missing and/or non-numeric response values including " & _
                        sRecord & ".  Do you still wish to score this data?" & Chr(13) & Chr(10) & "Please note: any faulty response data will be treated as ""missing"" " & _
                        "and may adversely affect the validity of your scored data."
                    Else
                        sMessage = "The Data File specified (" & sDataFileNamePath & ") appears to have missing and/or non-numeric response values for " & _
                        sRecord & ".  Do you still wish to score this data?" & Chr(13) & Chr(10) & "Please note: any faulty response data will be treated as ""missing"" " & _
                        "and may adversely affect the validity of your scored data."

                    End If

                    iReply = MsgBox(sMessage, MsgBoxStyle.YesNo, "Invalid Data File")

                    If iReply = MsgBoxResult.Yes Then
                        'Continue Processing

                    Else
                        'exit sub
                        Me.Cursor = Cursors.Default
                        InitializeFormControls()
                        Exit Sub
                    End If

                End If

                ' The exact-name match counts HT in iItemCount, so a file with an HT header must
                ' match more than NumRequiredScales. Example with 8 required: seven scales plus HT
                ' gives 8, which fails because HT was seen; eight scales plus HT gives 9 and
                ' passes.
                If iItemCount < oSF36Survey.NumRequiredScales Or _
                (iItemCount <= oSF36Survey.NumRequiredScales And bIsHT_Scored) Then
                    'Scale count does not match required scales
                    sMessage = "The Data File specified (" & sDataFileNamePath & ")" & Chr(13) & _
                        Chr(10) & "appears to contain incomplete " & oSF36Survey.SurveyName & " data.  It is missing the following Scales:" & Chr(13) & Chr(10) & Chr(13) & Chr(10)
                    Dim iMissingCount As Integer = 0
                    For Each oScale In oSF36Survey.Scales
                        Application.DoEvents()
                        ' HT is never listed as missing. The other scales that no header marked
                        ' are joined with commas, and a line break follows the eighteenth name.
                        If oScale.FoundInDataSet = False And Not oScale.ScaleName.ToUpper = "HT" Then
                            iMissingCount += 1
                            sMessage = sMessage & oScale.ScaleName & ", "
                            If iMissingCount = 18 Then
                                sMessage += Chr(13) & Chr(10)
                            End If
                        End If
                    Next
                    'Trim excess comma and space
                    sMessage = sMessage.Substring(0, sMessage.Length - 2)

                    ' Example: missing PF, RP and BP gives "PF, RP, and BP"; missing only PF and
                    ' RP gives "PF, and RP" first, and then the commas are removed to give "PF and
                    ' RP".
                    If iMissingCount > 1 Then
                        sMessage = sMessage.Insert(sMessage.LastIndexOf(",") + 1, " and")
                        If iMissingCount = 2 Then
                            'Do not put a comma between the two missing scales 
                            sMessage = sMessage.Replace(",", "")
                        End If

                    End If

                    sMessage += Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Your Scale labeling may differ from that used by the Scoring Software. Please check the names of the Scales in the header" & Chr(13) & Chr(10) & "row of your data file and try again."

                    MsgBox(sMessage, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Incomplete Data File")
                    InitializeFormControls()
                    Exit Sub

                End If

                'Populate DataGrid from DataTable
                oDataGrid = dgDataGrid
                ' The grid shows the raw imported table until ScoreData binds it to oDataTable.
                oDataGrid.SetDataBinding(oInputDataTable, String.Empty)
                oDataGrid.Refresh()
                oDataGrid = Nothing

                'Reset iItemCount to zero for next procedure
                iItemCount = 0

                'Reset iColumnCount to zero for next procedure           
                iColumnCount = 0

                'Determine whether to use Form field for display
                'or the shortened path with ellipsis as determined
                If sDataFileNamePath.Length > 120 Then
                    ' A path longer than 120 characters is shown as its first 50 and last 60
                    ' characters around an ellipsis; the full path is kept in the help string and
                    ' the tooltip.
                    Try
                        lblDatafile.Text = sDataFileNamePath.Substring(0, 50) & " ... " & _
                        sDataFileNamePath.Substring(sDataFileNamePath.Length - 60)
                    Catch exc As Exception
                        'Length is short enough that HelpProvider does not display 
                        'full path and file name
                        lblDatafile.Text = sDataFileNamePath

                    End Try
                    HelpProvider1.SetHelpString(Me.lblDatafile, sDataFileNamePath)

                Else
                    lblDatafile.Text = sDataFileNamePath

                End If

                Try
                    ToolTip1.SetToolTip(lblDatafile, sDataFileNamePath)
                Catch exc As Exception

                End Try

                'Change Command Button
                cmdScore.Enabled = True

            Else
                'File does not exist...warn user
                MsgBox("Unable to find file: " & sDataFileNamePath & ".  Please select the file to be scored.", MsgBoxStyle.OkOnly, "Invalid File Name")
                InitializeFormControls()
                Exit Sub

            End If

            ' Each early exit above restores the cursor itself or through InitializeFormControls;
            ' this covers the path where the import completes.
            Me.Cursor = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Clears the display after a failed, refused or cancelled import. It leaves cmdScore,
    ''' oInputDataTable and the scales' DataOrder and FoundInDataSet values as they were.
    ''' </summary>
    Private Sub InitializeFormControls()
        'RESET CONTROLS AND VALUES...
        Me.Cursor = Cursors.Default
        'Set Display field lblDatafile
        Me.lblDatafile.Text = String.Empty

        'Set DataSource of Grid to Nothing
        With Me.dgDataGrid
            ' Both the DataSource and the binding made by SetDataBinding are cleared, so no
            ' earlier table stays shown.
            .DataSource = Nothing
            .DataBindings.Clear()
            .Refresh()
            .ResetText()
        End With

        lblProgress.Text = String.Empty
        ProgressBar1.Visible = False

        Me.cmdSave.Enabled = False

    End Sub

    ''' <summary>
    ''' Right-clicking on a column heading should show the description of that data to the user.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgDataGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDataGrid.MouseDown

        Dim iMouseX, iMouseY As Integer
        Dim ht As System.Windows.Forms.DataGrid.HitTestInfo
        Dim oRecall As New Recall
        Dim oScale As Scale
        Dim oItem As Item
        Dim sColName As String
        Dim stRecallText As String = String.Empty
        Dim stHTRecallText As String = String.Empty
        Dim bIsScalePopulated As Boolean = False
        Dim stShowText As String = String.Empty

        ' Only a right click on a column header does anything. Any exception during the lookup is
        ' swallowed, so a failed lookup simply shows nothing.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Try
                iMouseX = e.X
                iMouseY = e.Y
                ht = dgDataGrid.HitTest(iMouseX, iMouseY)

                Select Case ht.Type
                    Case DataGrid.HitTestType.ColumnHeader
                        ' The name is read from oDataTable at the clicked header's index, so the
                        ' text shown follows the columns of the scored table.
                        sColName = oDataTable.Columns(ht.Column).ColumnName


                        ' The recall period that matches the survey's RecallID supplies the text
                        ' put in place of [RECALL_TEXT] and [HT_RECALL_TEXT] in item wording.
                        For Each oRecall In oSF36Survey.Recalls
                            If oRecall.RecallID = oSF36Survey.RecallID Then
                                stRecallText = oRecall.RecallText
                                stHTRecallText = oRecall.HT_RecallText
                                Exit For
                            End If
                        Next

                        For Each oScale In oSF36Survey.Scales
                            For Each oItem In oScale.Items
                                ' A column named like an item shows the item's name, then its stem
                                ' and text when a stem exists. Exit For leaves only the item loop,
                                ' so the remaining scales are still searched.
                                If oItem.ItemName.ToUpper = sColName.ToUpper Then
                                    stShowText = stShowText & "Item: " & oItem.ItemName & vbCrLf & vbCrLf & "Item Text: "
                                    stShowText &= IIf(Not oItem.ItemStem.StemText = String.Empty, oItem.ItemStem.StemText & "  " & oItem.ItemText, oItem.ItemText)

                                    stShowText = stShowText.Replace("[RECALL_TEXT]", stRecallText)
                                    stShowText = stShowText.Replace("[HT_RECALL_TEXT]", stHTRecallText)

                                    MsgBox(stShowText, MsgBoxStyle.Information, "Column Information")
                                    bIsScalePopulated = True
                                    Exit For
                                End If
                            Next
                        Next

                        ' Columns that are not items fall back to fixed descriptions chosen by
                        ' column name; the Case Else text means every header gets some message.
                        If Not bIsScalePopulated Then
                            Select Case sColName.ToUpper
                                Case "PF"
                                    stShowText = "This column represents the 0 to 100 scored value for the Physical Functioning (PF) scale"
                                Case "PF_NBS"
                                    stShowText = "This column represents the norm-based scored value for the Physical Functioning (PF) scale"
                                Case "PF_V1"
                                    stShowText = "This column represents the SF-36 Version 1 scored value for the Physical Functioning (PF) scale"
                                Case "RP"
                                    stShowText = "This column represents the 0 to 100 scored value for the Role Physical (RP) scale"
                                Case "RP_NBS"
                                    stShowText = "This column represents the norm-based scored value for the Role Physical (RP) scale"
                                Case "RP_V1"
                                    stShowText = "This column represents the SF-36 Version 1 scored value for the Role Physical (RP) scale"
                                Case "BP"
                                    stShowText = "This column represents the 0 to 100 scored value for the Bodily Pain (BP) scale"
                                Case "BP_NBS"
                                    stShowText = "This column represents the norm-based scored value for the Bodily Pain (BP) scale"
                                Case "BP_V1"
                                    stShowText = "This column represents the SF-36 Version 1 scored value for the Bodily Pain (BP) scale"
                                Case "GH"
                                    stShowText = "This column represents the 0 to 100 scored value for the General Health (GH) scale"
                                Case "GH_NBS"
                                    stShowText = "This column represents the norm-based scored value for the General Health (GH) scale"
                                Case "GH_V1"
                                    stShowText = "This column represents the SF-36 Version 1 scored value for the General Health (GH) scale"
                                Case "VT"
                                    stShowText = "This column represents the 0 to 100 scored value for the Vitality (VT) scale"
                                Case "VT_NBS"
                                    stShowText = "This column represents the norm-based scored value for the Vitality (VT) scale"
                                Case "VT_V1"
                                    stShowText = "This column represents the SF-36 Version 1 scored value for the Vitality (VT) scale"
                                Case "SF"
                                    stShowText = "This column represents the 0 to 100 scored value for the Social Functioning (SF) scale"
                                Case "SF_NBS"
                                    stShowText = "This column represents the norm-based scored value for the Social Functioning (SF) scale"
                                Case "SF_V1"
                                    stShowText = "This column represents the SF-36 Version 1 scored value for the Social Functioning (SF) scale"
                                Case "RE"
                                    stShowText = "This column represents the 0 to 100 scored value for the Role Emotional (RE) scale"
                                Case "RE_NBS"
                                    stShowText = "This column represents the norm-based scored value for the Role Emotional (RE) scale"
                                Case "RE_V1"
                                    stShowText = "This column represents the SF-36 Version 1 scored value for the Role Emotional (RE) scale"
                                Case "MH"
                                    stShowText = "This column represents the 0 to 100 scored value for the Mental Health (MH) scale"
                                Case "MH_NBS"
                                    stShowText = "This column represents the norm-based scored value for the Mental Health (MH) scale"
                                Case "MH_V1"
                                    stShowText = "This column represents the SF-36 Version 1 scored value for the Mental Health (MH) scale"
                                Case "PCS"
                                    stShowText = "This column represents the scored value for the Physical Component Summary (PCS) score"
                                Case "MCS"
                                    stShowText = "This column represents the scored value for the Mental Component Summary (MCS) score"
                                Case "RCI"
                                    stShowText = "This column represents the Response Consistency Score"
                                Case "SF6D"
                                    stShowText = "This column represents the Utility Index Score (SF-6D)"
                                Case "SF6D_R2"
                                    stShowText = "This column represents the Utility Index Score Release 2 (SF-6D R2)"
                                Case Else
                                    stShowText = "No information is available for this column (" & sColName & ")"
                            End Select

                            If Not stShowText = String.Empty Then
                                MsgBox(stShowText, MsgBoxStyle.Information, "Column Information")
                            End If
                        End If

                    Case Else

                End Select
            Catch exc As Exception

            End Try

        End If

    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub

    Private Sub InitializeButtons()
        'This procedure sets the Flags for forms which are specifically dependent on the scale scores

        Dim stDefaultMethod As String
        Dim bIsDefault As Boolean = False
        Dim stDefaultSurvey As String

        'Reset Flags
        bDataScored = False
        bDataSaved = False

        ' Scoring needs a fresh import after a survey change, so both buttons stay disabled until
        ' cmdBrowse_Click and ScoreData enable them again.
        cmdScore.Enabled = False
        cmdSave.Enabled = False

        'Read Registry and invoke default landscape class here...But only initialize
        'the controls for the Default Scoring Method if the current Survey Version has
        'been set to the default
        stDefaultSurvey = ReadRegistryKey("Software\\DraleTra Incorporated\\Health Outcomes Scoring Software 5.0\\Default Settings", RegistryHive.LocalMachine, "Default Scale Survey").Trim

        ' The saved scoring method is reused only when the chosen survey is the one stored as the
        ' default. The stored survey is overwritten with this one at the end.
        If stDefaultSurvey = oSF36Survey.SurveyName Then
            bIsDefault = True
        End If

        Dim iCount As Integer = 0
        Dim bScoringMethodIsSet As Boolean = False
        'If the current survey is the default survey, then read the saved setting for 
        'the default score object...
        If bIsDefault Then
            stDefaultMethod = ReadSavedUserSetting("Default Scale Scoring Method")
        Else
            stDefaultMethod = String.Empty
        End If
        ' Buttons are rebuilt from scratch each time a survey is chosen.
        Me.panScoringMethods.Controls.Clear()

        For Each oScaleScoringMethod As ScaleScoringMethod In oSF36Survey.ScaleScoringMethods
            ' Hidden methods get no button but still advance iCount, so a button's top is iCount *
            ' 40 + 10: the third method in the collection sits at y = 90 even when the second is
            ' hidden.
            If oScaleScoringMethod.IsVisible Then
                Me.lblSurveyVersion.Visible = True
                Me.panScoringMethods.Enabled = True
                Me.panScoringMethods.Visible = True

                Dim oRadBtn As New RadioButton
                With oRadBtn
                    ' The button's Name holds the MethodID, which ScoreData converts back with
                    ' CInt; its Text is what ScoreData stores as the default method.
                    .Name = CStr(oScaleScoringMethod.MethodID)
                    .Text = oScaleScoringMethod.MethodName
                    .Enabled = True
                    .Visible = True
                    .Height = 32
                    .Width = 500
                    .Location = New Point(0, ((iCount * 40) + 10))
                End With

                ToolTip1.SetToolTip(oRadBtn, oScaleScoringMethod.ToolTip)

                ' When the saved method matches, any button already checked is cleared by hand,
                ' because oRadBtn has not yet been added to the panel.
                If Not stDefaultMethod = String.Empty And CBool(bIsDefault) Then
                    If oRadBtn.Text.Trim = stDefaultMethod Then
                        For Each oRadButton As RadioButton In Me.panScoringMethods.Controls
                            Try
                                If oRadButton.Checked Then
                                    oRadButton.Checked = False
                                End If
                            Catch exc As Exception
                                'Button does not exist; continue
                            End Try
                        Next
                        oRadBtn.Checked = True
                        bScoringMethodIsSet = True
                    End If
                End If
                ' The method at index 0 is checked when no saved default has matched by then; a
                ' later match replaces it through the loop above.
                If iCount = 0 And bScoringMethodIsSet = False Then
                    oRadBtn.Checked = True

                End If
                Me.panScoringMethods.Controls.Add(oRadBtn)
            End If
            Me.panScoringMethods.Refresh()
            iCount = iCount + 1
        Next

        'Set value in Registry regarding Default survey
        Try
            ' Storing this survey as the default means its saved scoring method is applied the
            ' next time it is selected.
            SetRegistryKey("Software\\DraleTra Incorporated\\Health Outcomes Scoring Software 5.0\\Default Settings", "Default Scale Survey", oSF36Survey.SurveyName, RegistryHive.LocalMachine, True)
        Catch exc As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Scores oInputDataTable into oDataTable: the imported columns followed by one column per
    ''' scale, <SCALE>_NBS for the SF-36 (SF36.v1_to_nbs) or <SCALE>_V1 for the SF-36v2 (method 1
    ''' SF36v2.v2_to_v1, method 2 SF36v2.nbs_to_v1), under the survey's default norms. Each input
    ''' is read from the column Browse found for the scale and is passed under that column's name.
    ''' A blank, non-numeric or out-of-range input leaves its output empty. PCS, MCS, RCI and SF-6D
    ''' need item answers, so these conversions give none.
    ''' </summary>
    Private Sub ScoreData()
        Dim oScale As Scale
        Dim oInputRow As DataRow
        Dim iMethodID As Integer = 0
        Dim stMethodName As String = String.Empty
        Dim dValue As Double
        Dim dicResponses As Dictionary(Of String, Double)
        Dim dicResults As Dictionary(Of String, Double)
        Dim oSF36 As New SF36Class
        Dim oSF36v2 As New SF36V2Class
        ' bIsVersion1 chooses the converter and the output suffix: _NBS columns for SurveyID
        ' SF36v1, _V1 columns for any other survey.
        Dim bIsVersion1 As Boolean = (oSF36Survey.SurveyID = Surveys.SurveyID.SF36v1)
        Dim stSuffix As String = IIf(bIsVersion1, "_NBS", "_V1")

        ' The checked button's Name gives the method ID. If no button is checked, iMethodID stays
        ' 0, which takes the v2_to_v1 branch below.
        For Each oRadBtn As RadioButton In Me.panScoringMethods.Controls
            If oRadBtn.Checked Then
                iMethodID = CInt(oRadBtn.Name)
                stMethodName = oRadBtn.Text.Trim
            End If
        Next

        ' Each norm marked IsDefault is assigned in turn, so the last one in the collection wins;
        ' both converters get the same norm and recall period.
        For Each oNorm As Norm In oSF36Survey.Norms
            If oNorm.IsDefault Then
                oSF36.norms = oNorm.NormID
                oSF36v2.norms = oNorm.NormID
            End If
        Next
        oSF36.recall_period = oSF36Survey.RecallID
        oSF36v2.recall_period = oSF36Survey.RecallID

        Me.Cursor = Cursors.WaitCursor
        ' Copy keeps the imported columns and rows. Output columns are added to the copy only, so
        ' oInputDataTable remains the source for a later rescore.
        oDataTable = oInputDataTable.Copy()
        For Each oScale In oSF36Survey.Scales
            ' An input column that already has an output name, such as PF_NBS, is reused and its
            ' values are overwritten below. HT gets no output column.
            If Not oScale.ScaleName.ToUpper = "HT" And Not oDataTable.Columns.Contains(oScale.ScaleName & stSuffix) Then
                oDataTable.Columns.Add(oScale.ScaleName & stSuffix, GetType(Double))
            End If
        Next

        For iRow As Integer = 0 To oInputDataTable.Rows.Count - 1
            oInputRow = oInputDataTable.Rows(iRow)
            dicResponses = New Dictionary(Of String, Double)
            For Each oScale In oSF36Survey.Scales
                ' Only scales found in the header contribute, keyed by the trimmed upper-case
                ' header of their column, so an input header PF_NBS is passed as PF_NBS, not PF. A
                ' value that does not parse is left out of the dictionary.
                If oScale.FoundInDataSet AndAlso Double.TryParse(oInputRow.Item(oScale.DataOrder - 1).ToString, dValue) Then
                    dicResponses(oInputDataTable.Columns(oScale.DataOrder - 1).ColumnName.Trim.ToUpper) = dValue
                End If
            Next

            If bIsVersion1 Then
                oSF36.clear()
                oSF36.responses = dicResponses
                oSF36.v1_to_nbs()
                dicResults = oSF36.results
            Else
                oSF36v2.Clear()
                oSF36v2.responses = dicResponses
                ' Method ID 2 calls nbs_to_v1; every other ID, including 0 when no button is
                ' checked, calls v2_to_v1.
                If iMethodID = 2 Then
                    oSF36v2.nbs_to_v1()
                Else
                    oSF36v2.v2_to_v1()
                End If
                dicResults = oSF36v2.results
            End If

            ' -1 is the library's not-scored value; it is shown and exported as an empty cell.
            For Each oScale In oSF36Survey.Scales
                If Not oScale.ScaleName.ToUpper = "HT" Then
                    ' Results are keyed by the upper-case scale name, with _NBS added for version
                    ' 1, and written to the column with the display suffix. Example: scale PF
                    ' reads PF_NBS and writes PF_NBS for version 1, or reads PF and writes PF_V1
                    ' otherwise.
                    dValue = dicResults(oScale.ScaleName.ToUpper & IIf(bIsVersion1, "_NBS", ""))
                    oDataTable.Rows(iRow).Item(oScale.ScaleName & stSuffix) = IIf(dValue = -1, DBNull.Value, dValue)
                End If
            Next
        Next

        ' The grid now shows the scored table, and saving is enabled.
        dgDataGrid.SetDataBinding(oDataTable, String.Empty)
        dgDataGrid.Refresh()

        bDataScored = True
        bDataSaved = False
        cmdSave.Enabled = True
        Me.Cursor = Cursors.Default

        'Record the scoring method as the default for this survey
        Try
            ' The checked button's text is stored so that InitializeButtons can preselect it the
            ' next time this survey is the default.
            SetRegistryKey("Software\\DraleTra Incorporated\\Health Outcomes Scoring Software 5.0\\Default Settings", "Default Scale Scoring Method", stMethodName, RegistryHive.LocalMachine, True)
        Catch exc As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the user's Yes or No only when there are scores that have not been exported;
    ''' otherwise it returns No, which lets the caller close without asking.
    ''' </summary>
    Private Function ConfirmSaveData() As MsgBoxResult
        'Make sure data is not exported unless user wants it to be...
        Dim iReply As MsgBoxResult

        'If data has been scored but NOT saved, then prompt user to save data.
        If bDataScored = True And bDataSaved = False Then
            'Custom message box to export data
            iReply = MsgBox("Your scored data has not yet been exported.  Do you wish to export your data now?", MsgBoxStyle.YesNo, "Export Scored Data?")
            Return iReply
        Else
            'If data has been saved or not scored at all, just return a dialog result of NO
            Return MsgBoxResult.No
        End If

    End Function

    ''' <summary>
    ''' Returns OK after a completed write, and also when OpenFile gives Nothing, in which case
    ''' nothing is written. Returns Cancel when the dialog is dismissed or the write throws.
    ''' bDataSaved is set only after every row has been written.
    ''' </summary>
    Private Function SaveData() As System.Windows.Forms.DialogResult
        'PURPOSE:  Export data to comma-delimited format. Write out data requested by the user.

        Dim enc As New System.Text.ASCIIEncoding
        Dim s As String = String.Empty
        Dim data() As Byte
        Dim myStream As System.IO.Stream

        With Me.SaveFileDialog1
            .Filter = "Comma seperated files (*.csv)|*.csv"
            .FilterIndex = 1
            ' The default name adds _scored to the imported file's base name, e.g. study.csv
            ' becomes study_scored.csv, in the folder the file was read from.
            .FileName = sDataFileNameNoExt & "_scored.csv"
            .InitialDirectory = sDataPath
        End With

        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            Try
                myStream = SaveFileDialog1.OpenFile()
                If Not (myStream Is Nothing) Then
                    'Get column headers here...
                    For Each oDataColumn In oDataTable.Columns
                        ' The header line is the column names joined by commas, with the trailing
                        ' comma removed before the CRLF.
                        s = s & oDataColumn.ColumnName & ","
                    Next
                    s = s.Substring(0, s.LastIndexOf(",")) & vbCrLf
                    'Continue writing out values...
                    data = enc.GetBytes(s)
                    ' The bytes come from ASCIIEncoding, so any non-ASCII character in a name or
                    ' value is written as a question mark.
                    myStream.Write(data, 0, data.Length)
                    s = String.Empty

                    For Each oDataRow In oDataTable.Rows

                        For Each oDataColumn In oDataTable.Columns
                            ' DBNull cells, including scores the converter returned as -1, become
                            ' empty fields. Other values are written with CStr and are not quoted.
                            If Not oDataRow.Item(oDataColumn.ColumnName) Is System.DBNull.Value Then
                                s = s & CStr(oDataRow.Item(oDataColumn.ColumnName)) & ","
                            Else
                                s = s & String.Empty & ","
                            End If
                        Next
                        ' Each row is encoded and written by itself, then s is reset for the next
                        ' row.
                        s = s.Substring(0, s.LastIndexOf(",")) & vbCrLf
                        'Continue writing out values...
                        data = enc.GetBytes(s)
                        myStream.Write(data, 0, data.Length)
                        s = String.Empty

                    Next
                    myStream.Close()

                    'Mimic MS Word here...
                    MsgBox("Your data file has successfully been saved to """ & SaveFileDialog1.FileName & """.", MsgBoxStyle.OkOnly, "Data File Saved")

                    bDataSaved = True
                End If
            Catch exc As UnauthorizedAccessException
                'file marked Read Only
                MsgBox("An error has occured saving your data file.  Please check that the file you are trying to save to is not marked as ""Read Only"" and that you have permission to write to the file and try again.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Saving Data File")
                ' Both failure paths return Cancel and leave bDataSaved False, so closing the form
                ' still prompts to export.
                Return Windows.Forms.DialogResult.Cancel

            Catch exc As Exception
                MsgBox("An error has occured saving your data file.  The error that occured is:" & vbCrLf & vbCrLf & exc.ToString, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Saving Data File")
                Return Windows.Forms.DialogResult.Cancel
            End Try

            Return Windows.Forms.DialogResult.OK

        Else
            Return Windows.Forms.DialogResult.Cancel
        End If

    End Function

    ''' <summary>
    ''' Handles KeyDown, whatever its name says. F1 opens the help file named by sHelpPath; Escape
    ''' only sets bScoreCancelled, which the import loop checks.
    ''' </summary>
    Private Sub frmScaleScores_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'Purpose:  Handle the "F1" and "Esc" key presses
        'at the form level.
        Select Case e.KeyCode
            Case Keys.F1
                Try
                    System.Windows.Forms.Help.ShowHelp(Me, sHelpPath)
                Catch exc As Exception
                    'Do Nothing; just fail silently
                End Try
            Case Keys.Escape
                bScoreCancelled = True
        End Select
    End Sub

    Private Sub cboSurvey_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSurvey.SelectedIndexChanged
        ' The list position plus one is taken as the SurveyID, so the combo's order must follow
        ' the survey IDs. If none matches, oSF36Survey keeps its previous value, and
        ' InitializeButtons runs in either case.
        Dim iSelSName As Integer = cboSurvey.SelectedIndex + 1

        'Synchronize survey object with selected list index item
        For Each oSurvey As Survey In colItemSurveys
            If oSurvey.SurveyID = iSelSName Then
                oSF36Survey = oSurvey
                Exit For
            End If
        Next

        InitializeButtons()


    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' Yes exports but leaves the form open, so closing takes another click; No closes at once,
        ' which also covers data that was already exported or never scored.
        Select Case ConfirmSaveData()
            Case MsgBoxResult.Yes
                SaveData()
            Case MsgBoxResult.No
                Me.Close()
        End Select

    End Sub
#End Region

End Class
