''' <summary>
''' Records entered in projects made by the program, scored by ScoreSurvey and stored by
''' SaveSurveyData, as the data grid does once the credit check has passed.
''' </summary>
Public Class ScoringTests

    ''' <summary>
    ''' Pairs with SF36_BEST by position: there are 36 names and 36 values, HT first, then PF01 to
    ''' PF10, and so on.
    ''' </summary>
    Friend Const SF36_ITEMS As String = "HT,PF01,PF02,PF03,PF04,PF05,PF06,PF07,PF08,PF09,PF10,RP01,RP02,RP03,RP04,BP01,BP02,GH01,GH02,GH03,GH04,GH05,VT01,VT02,VT03,VT04,SF01,SF02,RE01,RE02,RE03,MH01,MH02,MH03,MH04,MH05"
    ''' <summary>The healthiest answer to every SF-36 item.</summary>
    Friend Const SF36_BEST As String = "1,3,3,3,3,3,3,3,3,3,3,5,5,5,5,1,1,1,5,1,5,1,1,1,5,5,1,5,5,5,5,5,5,1,5,1"
    Private Const SF12_ITEMS As String = "PF02,PF04,RP02,RP03,BP02,GH01,VT02,SF02,RE02,RE03,MH03,MH04"
    Friend Const MOS12_ITEMS As String = "SLEEP1,SLEEP2,SLEEP3,SLEEP4,SLEEP5,SLEEP6,SLEEP7,SLEEP8,SLEEP9,SLEEP10,SLEEP11,SLEEP12"

    ''' <summary>
    ''' Pairs each item with the value at the same index. An empty value, made by two adjacent
    ''' commas, leaves the item out of the dictionary; this is how tests mark an answer as missing.
    ''' For example, "2,7,1,,3" omits SLEEP4. The values string needs at least as many entries as
    ''' there are items, or the indexing throws.
    ''' </summary>
    Friend Shared Function Answers(ByVal sItems As String, ByVal sValues As String) As Dictionary(Of String, String)
        Dim colAnswers As New Dictionary(Of String, String)
        Dim asValues() As String = sValues.Split(","c)
        Dim i As Integer = 0
        For Each sItem As String In sItems.Split(","c)
            If asValues(i) <> "" Then colAnswers(sItem) = asValues(i)
            i += 1
        Next
        Return colAnswers
    End Function

    ''' <summary>
    ''' CDbl throws on a DBNull cell, so null results are checked with IsDBNull rather than through
    ''' Score.
    ''' </summary>
    Private Shared Function Score(ByVal oRow As DataRow, ByVal sColumn As String) As Double
        Return Math.Round(CDbl(oRow(sColumn)), 2)
    End Function

    <Fact>
    Public Sub SF36v2RecordIsScoredAndStored()
        ' Every test in this class returns at once when RanInProgramProcess is True. Otherwise it
        ' starts the program and creates a project before entering any record.
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("SF36v2 scoring", Surveys.SurveyID.SF36v2)
        ' Entered with a birth date of 01/15/1970 and a survey date of 2020-06-01, which gives the
        ' stored Age of 50 checked below.
        Assert.True(EnterRecord(Answers(SF36_ITEMS, SF36_BEST), "R1", "Male", "01/15/1970", New Date(2020, 6, 1), "T1"))

        ' Single fails the test unless exactly one record was stored.
        Dim oRow As DataRow = ReadSurveyData().Rows.Cast(Of DataRow).Single()
        Assert.Equal(100.0, Score(oRow, "PF"))
        Assert.Equal(100.0, Score(oRow, "MH"))
        ' These stored summaries differ from the 59.01 and 62.28 that the library test gets for
        ' the same answers with norms set to 1.
        Assert.Equal(59.91, Score(oRow, "PCS"))
        Assert.Equal(62.19, Score(oRow, "MCS"))
        Assert.Equal(50, oRow("Age"))
        ' The raw item answer is stored as entered, alongside the scores.
        Assert.Equal(3, oRow("PF01"))
        Assert.Equal("T1", oRow("Timepoint"))
        Assert.Equal("grid", oRow("InputMethod"))
        Assert.Equal(New Date(2020, 6, 1), CDate(oRow("SurveyDate")).Date)
        ' The utility index, RCI and MH-enhanced score need licence features an empty licence lacks.
        Assert.True(IsDBNull(oRow("SF6D")) And IsDBNull(oRow("RCI")))
    End Sub

    <Fact>
    Public Sub SF12v2RecordIsScoredAndStored()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("SF12v2 scoring", Surveys.SurveyID.SF12v2, False)
        ' These are the same answers the library test gives SF12v2. With norms set to 1 there, it
        ' gets 56.71 and 62.39, compared with the 57.62 and 62.38 stored here.
        Assert.True(EnterRecord(Answers(SF12_ITEMS, "3,3,5,5,1,1,1,5,5,5,1,5")))

        Dim oRow As DataRow = ReadSurveyData().Rows(0)
        Assert.Equal(57.62, Score(oRow, "PCS"))
        Assert.Equal(62.38, Score(oRow, "MCS"))
        Assert.Equal(64.21, Score(oRow, "MH_NBS"))
    End Sub

    <Fact>
    Public Sub SF8SummaryScoresAreStoredAsPCSAndMCS()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("SF8 scoring", Surveys.SurveyID.SF8, False)
        ' The stored PCS and MCS equal the PCS8 and MCS8 that the library test reads for the same
        ' all-1 answers.
        Assert.True(EnterRecord(Answers("SF8PF,SF8RP,SF8BP,SF8GH,SF8VT,SF8SF,SF8RE,SF8MH", "1,1,1,1,1,1,1,1")))

        Dim oRow As DataRow = ReadSurveyData().Rows(0)
        Assert.Equal(58.64, Score(oRow, "PCS"))
        Assert.Equal(59.32, Score(oRow, "MCS"))
        Assert.Equal(54.05, Score(oRow, "PF_NBS"))
    End Sub

    <Fact>
    Public Sub SF10RecordKeepsTheChildsAge()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("SF10 scoring", Surveys.SurveyID.SF10)
        ' A birth date of 01/15/2010 and a survey date of 2020-06-01 give the ChildAge of 10
        ' checked below.
        Assert.True(EnterRecord(Answers("PFSOME,PFBEND,RPKIND,REBKIND,BPGLOBAL,SEFRND2,SESELF,GHLSHLTH,MHUPSET,BECLUMSY", "4,4,4,4,6,5,5,5,5,5"), "C1", "Female", "01/15/2010", New Date(2020, 6, 1)))

        Dim oRow As DataRow = ReadSurveyData().Rows(0)
        Assert.Equal(42.72, Score(oRow, "PHS"))
        Assert.Equal(33.33, Score(oRow, "PSS"))
        Assert.Equal(10, oRow("ChildAge"))
    End Sub

    <Fact>
    Public Sub PIQ6RecordGetsPainImpactScores()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("PIQ6 scoring", Surveys.SurveyID.PIQ6, False)
        Assert.True(EnterRecord(Answers("FPain1,FPain2,FPain3,FPain4,FPain5,FPain6", "2,2,2,2,2,2")))

        Dim oRow As DataRow = ReadSurveyData().Rows(0)
        Assert.Equal(52.0, Score(oRow, "PAINIMPACTSUMSCORE"))
        Assert.Equal(52.36, Score(oRow, "PAINIMPACTWMLSCORE"))
    End Sub

    <Fact>
    Public Sub ACTRecordGetsItsSum()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("ACT scoring", Surveys.SurveyID.ACT, False)
        Assert.True(EnterRecord(Answers("ACT1,ACT2,ACT3,ACT4,ACT5", "1,2,3,4,5")))
        ' The ACT score is the plain sum: 1 + 2 + 3 + 4 + 5 = 15.
        Assert.Equal(15.0, Score(ReadSurveyData().Rows(0), "ACTScore"))
    End Sub

    <Fact>
    Public Sub HIT6RecordGetsItsWeightedSum()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("HIT6 scoring", Surveys.SurveyID.HIT6, False)
        Assert.True(EnterRecord(Answers("HIT1,HIT2,HIT3,HIT4,HIT5,HIT6", "1,2,3,4,5,5")))
        ' The stored 61 is not the raw total of 1 + 2 + 3 + 4 + 5 + 5 = 20, so the answers are
        ' weighted before they are summed.
        Assert.Equal(61.0, Score(ReadSurveyData().Rows(0), "HITScore"))
    End Sub

    <Fact>
    Public Sub RIS6RecordGetsItsSum()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("RIS6 scoring", Surveys.SurveyID.RIS6, False)
        Assert.True(EnterRecord(Answers("RIS1,RIS2,RIS3,RIS4,RIS5,RIS6", "6,9,8,10,11,13")))
        ' The RIS6 score is the plain sum: 6 + 9 + 8 + 10 + 11 + 13 = 57.
        Assert.Equal(57.0, Score(ReadSurveyData().Rows(0), "RIS6Score"))
    End Sub

    <Fact>
    Public Sub MOSSleepRecordGetsEverySleepScore()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("MOS scoring", Surveys.SurveyID.MOSSleep12Revised2010, False)
        Assert.True(EnterRecord(Answers(MOS12_ITEMS, "2,7,1,2,3,1,2,2,2,3,2,2")))

        Dim oRow As DataRow = ReadSurveyData().Rows(0)
        Assert.Equal(37.78, Score(oRow, "SLP_I6_NBS"))
        Assert.Equal(35.04, Score(oRow, "SLP_I9_NBS"))
        Assert.Equal(34.72, Score(oRow, "SLP_D_NBS"))
        Assert.Equal(1.0, Score(oRow, "SLPOP1"))
        ' SLEEP2 keeps the raw hours answer of 7.
        Assert.Equal(7, oRow("SLEEP2"))
    End Sub

    <Fact>
    Public Sub MOSSleepInAnAcuteProjectGetsTheAcuteNorms()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("MOS acute", Surveys.SurveyID.MOSSleep12Revised2010, False)
        ' Set on the project before the record is entered. The same answers then score 38.58
        ' instead of 37.78.
        oCurrentProject.RecallPeriodID = 1
        ' The answers that score 37.78 under the standard recall.
        Assert.True(EnterRecord(Answers(MOS12_ITEMS, "2,7,1,2,3,1,2,2,2,3,2,2")))

        Assert.Equal(38.58, Score(ReadSurveyData().Rows(0), "SLP_I6_NBS"))
    End Sub

    ''' <summary>The MDE choice is locked by an empty licence, so it is set on the project behind the gate.</summary>
    <Fact>
    Public Sub MOSSleepWithEstimationScoresARecordMissingAnItem()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("MOS estimation", Surveys.SurveyID.MOSSleep12Revised2010, False)
        ' SLEEP4 is left blank, and with this scoring method the record still gets an SLP_I6_NBS
        ' of 34.81.
        oCurrentProject.ScoringMethodID = 2
        Assert.True(EnterRecord(Answers(MOS12_ITEMS, "2,7,1,,3,1,2,2,2,3,2,2")))

        Assert.Equal(34.81, Score(ReadSurveyData().Rows(0), "SLP_I6_NBS"))
    End Sub

    ''' <summary>
    ''' PF10 left blank: without estimation PF and the summaries are missing; rule 1 estimates PF
    ''' from the other items; rule 2 scores PF from the half of its items that were answered.
    ''' The MDE choice is locked by an empty licence, so it is set on the project behind the gate.
    ''' </summary>
    <Fact>
    Public Sub MissingItemUnderEachEstimationRule()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("MDE rules", Surveys.SurveyID.SF36v2, False)
        ' The replacement changes only the leading block: PF01 to PF08 stay 3, PF09 becomes 2 and
        ' PF10 becomes empty. Under rule 2 the nine answered items sum to 26, and (26 − 9)/(27 −
        ' 9) × 100 = 94.44, which matches the PF asserted below.
        Dim colAnswers As Dictionary(Of String, String) = Answers(SF36_ITEMS, SF36_BEST.Replace("1,3,3,3,3,3,3,3,3,3,3,", "1,3,3,3,3,3,3,3,3,2,,"))
        ' The same answers are entered three times, with ScoringMethodID set to 0, 1 and 2. The
        ' assertions take row i as the record entered under rule i.
        For iRule As Integer = 0 To 2
            oCurrentProject.ScoringMethodID = iRule
            Assert.True(EnterRecord(colAnswers))
        Next

        Dim oRows As DataRow() = ReadSurveyData().Rows.Cast(Of DataRow).ToArray()
        Assert.True(IsDBNull(oRows(0)("PF")) And IsDBNull(oRows(0)("PCS")))
        ' The estimated PF is checked only against a range, not an exact value.
        Assert.InRange(CDbl(oRows(1)("PF")), 80.0, 99.0)
        Assert.Equal(94.44, Score(oRows(2), "PF"))
        Assert.False(IsDBNull(oRows(2)("PCS")))
    End Sub

End Class
