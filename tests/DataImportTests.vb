Imports System.IO
Imports System.Reflection

''' <summary>
''' Import Data: the project window opens frmDataImport once its credit check has passed, so these
''' tests open it as that button does and go on through the form's own Browse and Save.
''' </summary>
Public Class DataImportTests

    ''' <summary>
    ''' Answers the import's dialogs as a user does: types the file into the Open dialog and
    ''' presses Open, picks a delimiter in frmDelimiter and presses OK, and presses the accept
    ''' button of any other dialog, keeping its caption.
    ''' </summary>
    Private Class ImportDialogs
        ''' <summary>
        ''' A Windows Forms timer ticks on the UI thread, so it still fires while a dialog opened
        ''' inside a button click runs its own message loop. Each tick, every 200 ms, looks for one
        ''' dialog to answer.
        ''' </summary>
        Private WithEvents oTimer As New Timer With {.Interval = 200}
        Private ReadOnly fImport As frmDataImport
        Private ReadOnly sFile As String
        Private ReadOnly sDelimiterButton As String
        ''' <summary>
        ''' Holds the captions of the dialogs answered by the generic accept branch, in the order
        ''' they were answered. The file dialog and frmDelimiter are answered without being added.
        ''' </summary>
        Public ReadOnly Captions As New List(Of String)

        ''' <summary>
        ''' Polling starts here, so the object must be made before the click that opens the dialogs,
        ''' and Done must be called after it. The Save test passes neither file nor delimiter
        ''' because only message dialogs are expected there.
        ''' </summary>
        Public Sub New(ByVal fForm As frmDataImport, Optional ByVal sDataFile As String = "", Optional ByVal sDelimiter As String = "")
            fImport = fForm
            sFile = sDataFile
            sDelimiterButton = sDelimiter
            oTimer.Start()
        End Sub

        Public Sub Done()
            oTimer.Stop()
        End Sub

        ''' <summary>
        ''' The Open dialog's file-name box and Open button are private Control fields of
        ''' FileDialog, read by reflection from the form's OpenFileDialog1. A field that does not
        ''' exist makes GetField return Nothing, and this call then throws.
        ''' </summary>
        Private Function DialogField(ByVal sName As String) As Control
            Return CType(GetType(FileDialog).GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fImport.OpenFileDialog1), Control)
        End Function

        Private Sub oTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles oTimer.Tick
            ' If this control's form is Nothing or hidden, the Open dialog is not on screen, so
            ' the tick goes on to the other open forms.
            Dim oFileName As Control = DialogField("fileNameComboBox")
            If oFileName.FindForm() IsNot Nothing AndAlso oFileName.FindForm().Visible Then
                oFileName.Text = sFile
                CType(DialogField("openSaveButton"), Button).PerformClick()
                Return
            End If
            ' Each tick answers at most one form and then returns, so a dialog that opens after
            ' another closes is handled on a later tick. frmDelimiter is tested first so that its
            ' delimiter is chosen rather than the dialog only being accepted.
            For Each f As Form In Application.OpenForms
                If TypeOf f Is frmDelimiter Then
                    ' Find searches nested containers too. The name given must match a radio
                    ' button on frmDelimiter, since taking element 0 of an empty result throws.
                    CType(f.Controls.Find(sDelimiterButton, True)(0), RadioButton).Checked = True
                    CType(f, frmDelimiter).cmdOK.PerformClick()
                    Return
                ElseIf f.Modal AndAlso f.AcceptButton IsNot Nothing Then
                    Captions.Add(f.Text)
                    f.AcceptButton.PerformClick()
                    Return
                End If
            Next
        End Sub
    End Class

    Private Function OpenImportForm() As frmDataImport
        ' The form is made a child of the main window, as the project window opens it. DoEvents
        ' lets the messages queued by Show be handled before the test clicks anything.
        Dim fImport As New frmDataImport
        fImport.MdiParent = SFScoringSoftwareV5.My.MyProject.Forms.frmMDIMain
        fImport.Show()
        Application.DoEvents()
        Return fImport
    End Function

    ''' <summary>Browses to the file, answering the dialogs; returns the captions of the other dialogs shown.</summary>
    Private Function Browse(ByVal fImport As frmDataImport, ByVal sFile As String, ByVal sDelimiterButton As String) As List(Of String)
        ' The timer answers the dialogs while PerformClick runs. Done stops the polling once the
        ' click returns, so dialogs from later steps are not answered with this file and
        ' delimiter.
        Dim oDialogs As New ImportDialogs(fImport, sFile, sDelimiterButton)
        fImport.cmdBrowse.PerformClick()
        oDialogs.Done()
        Return oDialogs.Captions
    End Function

    Private Function WriteDataFile(ByVal sName As String, ByVal ParamArray asLines() As String) As String
        ' The GUID prefix keeps each file distinct in the temp folder, while the name still ends
        ' in the given extension, .csv or .txt. Lines are joined with LF only, and a trailing
        ' empty line makes the text end in a newline.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & "-" & sName)
        File.WriteAllText(sFile, String.Join(vbLf, asLines))
        Return sFile
    End Function

    Private Function Cell(ByVal fImport As frmDataImport, ByVal iRow As Integer, ByVal sColumn As String) As String
        ' Value.ToString needs the cell to hold a value, so these tests expect blank answers to
        ' come back as empty strings rather than Nothing.
        Return fImport.dgDataGrid.Rows(iRow).Cells(sColumn).Value.ToString
    End Function

    <Fact>
    Public Sub CommaFileLoadsWithMaskedAndBlankAnswersEmpty()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("Import Comma", Surveys.SurveyID.PIQ6)
        ' Five parts joined give four LFs, so the file ends in a newline after U3. The grid must
        ' then show three rows while iLineCount reads 4.
        Dim sFile As String = WriteDataFile("piq6.csv", _
            "UserID,PID,fpain1,FPain2,FPain3,FPain4,FPain5,FPain6", _
            "U1,9,2,,3,9,4,5", _
            "U2,R2,.,1,1,1,1,1", _
            "U3,R3,6,5,4,3,2,1", _
            "")
        Dim fImport As frmDataImport = OpenImportForm()

        Dim colCaptions As List(Of String) = Browse(fImport, sFile, "rdoComma")

        ' No message dialog with an accept button appeared, so nothing in this file was reported
        ' as invalid.
        Assert.Empty(colCaptions)
        With fImport.dgDataGrid
            Assert.Equal(New String() {"UserID", "PID", "fpain1", "FPain2", "FPain3", "FPain4", "FPain5", "FPain6"}, .Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name).ToArray())
            Assert.Equal(3, .Rows.Count)
        End With
        ' The blank answer and the mask 9 are empty; 9 in the PID column is no answer and stays.
        Assert.Equal(New String() {"U1", "9", "2", "", "3", "", "4", "5"}, fImport.dgDataGrid.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value.ToString).ToArray())
        ' The column keeps the file's spelling fpain1, yet it is read here as FPain1. U2's "." in
        ' that column comes back empty, like the masked 9.
        Assert.Equal("", Cell(fImport, 1, "FPain1"))
        Assert.Equal("6", Cell(fImport, 2, "FPain1"))
        ' iLineCount is private, so it is read by reflection, and the boxed Integer must equal 4.
        Assert.Equal(4, GetType(frmDataImport).GetField("iLineCount", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fImport))
        ' lblDatafile shows the full path that was typed into the Open dialog.
        Assert.Equal(sFile, fImport.lblDatafile.Text)
        Assert.True(fImport.cmdSave.Enabled)
    End Sub

    <Fact>
    Public Sub TabFileOfUnsureDelimiterTreatsOutOfRangeAnswersAsMissing()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("Import Tab", Surveys.SurveyID.PIQ6)
        ' The file ends without a newline, yet T2 still loads as the second row. With rdoNotSure
        ' chosen, the import itself has to split the lines on the tab.
        Dim sFile As String = WriteDataFile("piq6.txt", _
            "UserID" & vbTab & "FPain1" & vbTab & "FPain2" & vbTab & "FPain3" & vbTab & "FPain4" & vbTab & "FPain5" & vbTab & "FPain6", _
            "T1" & vbTab & "6" & vbTab & "5" & vbTab & "5" & vbTab & "5" & vbTab & "5" & vbTab & "5", _
            "T2" & vbTab & "7" & vbTab & "6" & vbTab & "" & vbTab & "x" & vbTab & "1" & vbTab & "1")
        Dim fImport As frmDataImport = OpenImportForm()

        Dim colCaptions As List(Of String) = Browse(fImport, sFile, "rdoNotSure")

        ' FPain1 goes to 6 and FPain2 only to 5; "x" is no answer either.
        Assert.Equal(New String() {"Invalid Response Values"}, colCaptions)
        ' The seven columns are UserID and the six items, which shows the lines were split on
        ' tabs.
        Assert.Equal(7, fImport.dgDataGrid.Columns.Count)
        ' T1 keeps 6 in FPain1 and 5 in the other items, so the top of each item's range is
        ' accepted.
        Assert.Equal(New String() {"T1", "6", "5", "5", "5", "5", "5"}, fImport.dgDataGrid.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value.ToString).ToArray())
        ' In T2, 7 and 6 are each one above the top of FPain1 and FPain2, and the blank FPain3
        ' stays blank. Only FPain5 and FPain6 keep their 1.
        Assert.Equal(New String() {"T2", "", "", "", "", "1", "1"}, fImport.dgDataGrid.Rows(1).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value.ToString).ToArray())
        Assert.True(fImport.cmdSave.Enabled)
    End Sub

    <Fact>
    Public Sub SaveDataStoresEachRowWithOnlyTheAnswersInTheFile()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("Import Save", Surveys.SurveyID.PIQ6)
        ' An earlier grid entry leaves its answers in the survey; FPain6 is not in the file.
        Dim colAnswers As New Dictionary(Of String, String)
        For i As Integer = 1 To 6
            colAnswers("FPain" & i) = "2"
        Next
        ' EnterRecord must report the grid row as saved before the import, or the later count of
        ' one stored record would not hold.
        Assert.True(EnterRecord(colAnswers, "G1"))
        ' The member columns feed the Member table, PID becomes the stored RecordID, and Timepoint
        ' is stored as given.
        Dim sFile As String = WriteDataFile("piq6.csv", _
            "UserID,FirstName,LastName,Gender,DateOfBirth,PID,Timepoint,FPain1,FPain2,FPain3,FPain4,FPain5", _
            "A1,Ann,Lee,Female,1970-01-02,R1,T1,1,2,3,4,5", _
            "A2,Bob,Ray,Male,1960-03-04,R2,T1,3,3,3,3,3")
        Dim fImport As frmDataImport = OpenImportForm()
        Browse(fImport, sFile, "rdoComma")
        ' Made with no file or delimiter, this handler only records and accepts the message
        ' dialogs that Save shows.
        Dim oDialogs As New ImportDialogs(fImport)

        fImport.cmdSave.PerformClick()
        oDialogs.Done()

        ' The empty licence refuses every row: each respondent is stored, no survey is scored.
        Assert.Equal("Data Import Warning", oDialogs.Captions.Last())
        ' The one stored row is G1's grid entry; neither imported row reached SurveyData.
        Assert.Equal(1, ReadSurveyData().Rows.Count)
        ' The LIKE 'A%' filter keeps the imported respondents A1 and A2 and leaves out G1.
        ' Ordering by UserID puts Ann before Bob.
        Dim dtMembers As DataTable = New DBGeneral().getDBRecords("SELECT * FROM Member WHERE UserID LIKE 'A%' ORDER BY UserID", oCurrentProject.ProjectPath)
        Assert.Equal(New String() {"Ann Lee", "Bob Ray"}, dtMembers.Rows.Cast(Of DataRow).Select(Function(r) r("FirstName").ToString & " " & r("LastName").ToString).ToArray())
        ' cmdSave turns off once Save has run.
        Assert.False(fImport.cmdSave.Enabled)

        ' What SaveData does for the last row once the check passes.
        OpenConnection(oCurrentProject.ProjectPath)
        ScoreSurvey(False, True, True)
        Assert.Equal(-1, SaveSurveyData())
        CloseConnection()

        ' Rows are ordered by CreateDate, so row 1 is the one saved after G1.
        Dim oRecord As DataRow = ReadSurveyData().Rows(1)
        Assert.Equal("R2", oRecord("RecordID"))
        Assert.Equal("T1", oRecord("Timepoint"))
        Assert.Equal("import", oRecord("InputMethod"))
        ' The stored row points to Bob's member record through SystemUserID.
        Assert.Equal(dtMembers.Rows(1)("SystemUserID"), oRecord("SystemUserID"))
        Assert.Equal(3, CInt(oRecord("FPain1")))
        Assert.Equal(3, CInt(oRecord("FPain5")))
        ' FPain6 is null although G1 answered it, so the imported row carries no answers over from
        ' the earlier entry.
        Assert.True(IsDBNull(oRecord("FPain6")))
        Assert.True(IsDBNull(oRecord("PAINIMPACTSUMSCORE")))
        ' With FPain6 missing, the sum score stays null, while the WML score is still 59.68 for
        ' five answers of 3.
        Assert.Equal(59.68, CDbl(oRecord("PAINIMPACTWMLSCORE")), 2)
    End Sub

End Class
