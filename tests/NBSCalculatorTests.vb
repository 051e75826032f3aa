Imports System.IO
Imports System.Reflection

''' <summary>
''' The NBS calculator as a user runs it from Tools > NBS Calculator: Browse a file of scale
''' scores, Score Data, Export Data.
''' </summary>
Public Class NBSCalculatorTests

    ''' <summary>
    ''' Lists the eight scale abbreviations in the order the files and the exported header give
    ''' them.
    ''' </summary>
    Private Shared ReadOnly Scales As String() = {"PF", "RP", "BP", "GH", "VT", "SF", "RE", "MH"}

    ''' <summary>
    ''' Opens the calculator from the menu, picks the survey (0 SF-36, 1 SF-36v2) and scoring method,
    ''' and browses the file written with the given lines, accepting the messages Browse shows.
    ''' </summary>
    Private Function BrowseFile(ByVal iSurveyIndex As Integer, ByVal sMethodID As String, ByVal sLines() As String, Optional ByVal iMessages As Integer = 0) As frmNBSCalculator
        ' Each call gets its own folder under the temp path, so the export written beside the file
        ' as scores_scored.csv cannot meet another run's file. The written file ends in CRLF.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "nbs-" & Guid.NewGuid().ToString("N"), "scores.csv")
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        File.WriteAllText(sFile, String.Join(vbCrLf, sLines) & vbCrLf)
        StartProgram()
        SFScoringSoftwareV5.My.MyProject.Forms.frmMDIMain.mnuNBSCalculator.PerformClick()
        Application.DoEvents()
        ' Single throws unless exactly one calculator is open among the main window's children.
        BrowseFile = SFScoringSoftwareV5.My.MyProject.Forms.frmMDIMain.MdiChildren.OfType(Of frmNBSCalculator).Single()
        With BrowseFile
            .cboSurvey.SelectedIndex = iSurveyIndex
            ' The scoring methods are radio buttons inside panScoringMethods, named by their ID,
            ' "1" or "2".
            CType(.panScoringMethods.Controls(sMethodID), RadioButton).Checked = True
            ' Answers are queued before the click: the path is typed into the Open dialog, then
            ' each Nothing accepts one message. For example, iMessages of 1 gives {path, Nothing}.
            AnswerDialogs({sFile}.Concat(Enumerable.Repeat(Of String)(Nothing, iMessages)).ToArray())
            .cmdBrowse.PerformClick()
        End With
    End Function

    Private Function ScoredTable(ByVal fNBS As frmNBSCalculator) As DataTable
        ' The scored rows live in the private oDataTable, which is read by reflection.
        Return CType(GetType(frmNBSCalculator).GetField("oDataTable", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fNBS), DataTable)
    End Function

    <Fact>
    Public Sub ScoresAndExportsNormBasedScores()
        If RanInProgramProcess() Then Return
        ' Survey 0 is SF-36, and method 1 turns 0-100 scale scores into norm-based scores.
        Dim fNBS As frmNBSCalculator = BrowseFile(0, "1", {"PF,RP,BP,GH,VT,SF,RE,MH,Record ID", "100,100,100,100,100,100,100,100,R1", "50,25,41,45,60,75,33.3,68,R2"})
        fNBS.cmdScore.PerformClick()
        Assert.True(fNBS.cmdSave.Enabled)
        Assert.Same(ScoredTable(fNBS), fNBS.dgDataGrid.DataSource)
        ' Save shows two dialogs: the save dialog, accepted with the name it offers, and a message
        ' after it.
        AnswerDialogs(Nothing, Nothing)
        fNBS.cmdSave.PerformClick()

        ' The expected scores are computed separately by the RALDAFEN SF36 class with norms 1,
        ' from R2's eight scale scores.
        Dim oSF36 As New RALDAFEN.SF36
        oSF36.norms = 1
        oSF36.clear()
        oSF36.responses = New Dictionary(Of String, Double) From {{"PF", 50}, {"RP", 25}, {"BP", 41}, {"GH", 45}, {"VT", 60}, {"SF", 75}, {"RE", 33.3}, {"MH", 68}}
        oSF36.v1_to_nbs()
        Dim sLines() As String = File.ReadAllLines(Path.Combine(Path.GetDirectoryName(fNBS.OpenFileDialog1.FileName), "scores_scored.csv"))
        Assert.Equal("PF,RP,BP,GH,VT,SF,RE,MH,Record ID,PF_NBS,RP_NBS,BP_NBS,GH_NBS,VT_NBS,SF_NBS,RE_NBS,MH_NBS", sLines(0))
        Assert.Equal("50,25,41,45,60,75,33.3,68,R2," & String.Join(",", Scales.Select(Function(s) CStr(oSF36.results(s & "_NBS")))), sLines(2))
        ' Column 9 is PF_NBS, so R1's PF of 100 gives 57.14.
        Assert.Equal(57.14, CDbl(sLines(1).Split(","c)(9)), 2)
        ' R2's PF of 50 gives 36.17.
        Assert.Equal(36.17, oSF36.results("PF_NBS"), 2)
        Assert.Equal("0-100 scale scores to norm-based scores", ReadSavedUserSetting("Default Scale Scoring Method"))
    End Sub

    <Fact>
    Public Sub BlankNormBasedScoreGivesBlankVersion1Score()
        If RanInProgramProcess() Then Return
        ' Survey 1 is SF-36v2, and method 2 turns norm-based scores back into version 1 scores.
        ' RP_NBS is left blank.
        Dim fNBS As frmNBSCalculator = BrowseFile(1, "2", {"Record ID,PF_NBS,RP_NBS,BP_NBS,GH_NBS,VT_NBS,SF_NBS,RE_NBS,MH_NBS", "A1,30,,40,60,45,55,35,52"})
        fNBS.cmdScore.PerformClick()

        Dim oSF36v2 As New RALDAFEN.SF36v2
        oSF36v2.norms = 2
        oSF36v2.Clear()
        ' RP_NBS is left out of the responses, matching the blank cell in the file.
        oSF36v2.responses = New Dictionary(Of String, Double) From {{"PF_NBS", 30}, {"BP_NBS", 40}, {"GH_NBS", 60}, {"VT_NBS", 45}, {"SF_NBS", 55}, {"RE_NBS", 35}, {"MH_NBS", 52}}
        oSF36v2.nbs_to_v1()
        Dim oRow As DataRow = ScoredTable(fNBS).Rows(0)
        Assert.Equal("A1", oRow("Record ID"))
        Assert.Equal(DBNull.Value, oRow("RP_V1"))
        For Each s In Scales.Where(Function(x) x <> "RP")
            ' Every other scale's version 1 score equals the scorer's result exactly.
            Assert.Equal(oSF36v2.results(s), CDbl(oRow(s & "_V1")))
        Next
        Assert.Equal(28.05, CDbl(oRow("PF_V1")), 2)
    End Sub

    <Fact>
    Public Sub FileWithHTButAScaleMissingIsRefused()
        If RanInProgramProcess() Then Return
        ' HT is present but MH is missing, and the one message Browse shows is accepted.
        Dim fNBS As frmNBSCalculator = BrowseFile(0, "1", {"HT,PF,RP,BP,GH,VT,SF,RE", "3,100,100,100,100,100,100,100"}, 1)
        Assert.False(fNBS.cmdScore.Enabled)
        ' The refused file never reaches the grid, and Score stays off.
        Assert.Null(fNBS.dgDataGrid.DataSource)
    End Sub

End Class
