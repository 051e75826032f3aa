' Scores one survey record at a time and writes members, responses and scores to the project
' database. Item answers live on the items of oCurrentSurvey. ScoreResponses copies them into
' dicResponses, hands them to the scoring class chosen by the survey's scoring module, and keeps
' in dicResults only the columns that GetScoreColumns allows. ScoreSurvey runs that for the
' current record, taking credits, or for every stored row when rescoring; SaveSurveyData inserts
' the record using the scores dicResults still holds, so it must follow a ScoreSurvey call for the
' same record. Option Compare Text makes the string comparisons and Select Case labels on names
' here case-insensitive.
Option Compare Text
Option Explicit On

Imports System.Text
Imports System.Data.SqlServerCe

Module modScoring

#Region "Global Variables"
    Private oDictionary As New Scripting.DictionaryClass
    ''' <summary>
    ''' Maps item name to answer for the record being scored; answers outside an item's responses
    ''' are stored as QM_MISSING. It is rebuilt at the start of each ScoreResponses call and read by
    ''' fixed item keys in that method's per-survey cases.
    ''' </summary>
    Friend dicResponses As New Scripting.Dictionary
    ''' <summary>
    ''' Maps score column name to value for the last record scored. It only ever holds columns that
    ''' appear in GetScoreColumns, and SaveSurveyData, the rescore update and the credit checks all
    ''' read it.
    ''' </summary>
    Friend dicResults As New Scripting.Dictionary
#End Region

#Region "Save Information Functions"
    'Saves Member Information
    Public Sub SaveMemberInfo()
        Dim cmdInsert As SqlCeCommand
        Dim sbInsert As New StringBuilder
        Try
            cmdInsert = modDBAccess.NewCommand

            ' CreateDate is filled in by the database through getdate() rather than by a
            ' parameter.
            cmdInsert.CommandText = "INSERT INTO Member(SystemUserID, FirstName, MiddleName, LastName,  DateofBirth, Gender, UserID,CreateDate) " & _
                                     "VALUES (@SystemUserID, @FirstName, @MiddleName, @LastName,  @DateofBirth, @Gender, @UserID,getdate())"



            cmdInsert.Parameters.Add("@SystemUserID", SqlDbType.UniqueIdentifier)
            cmdInsert.Parameters.Add("@FirstName", SqlDbType.NVarChar)
            cmdInsert.Parameters.Add("@MiddleName", SqlDbType.NVarChar)
            cmdInsert.Parameters.Add("@LastName", SqlDbType.NVarChar)
            cmdInsert.Parameters.Add("@DateofBirth", SqlDbType.DateTime)
            cmdInsert.Parameters.Add("@Gender", SqlDbType.NVarChar)
            cmdInsert.Parameters.Add("@UserID", SqlDbType.NVarChar)

            ' The member ID is written in both branches, so a Member row exists for SurveyData
            ' rows to join to even when the project does not collect member details.
            cmdInsert.Parameters("@SystemUserID").Value = modMain.oCurrentMember.SystemUserID
            If oCurrentProject.CollectMemberInfoFlag = True Then
                cmdInsert.Parameters("@FirstName").Value = modMain.oCurrentMember.FirstName
                cmdInsert.Parameters("@MiddleName").Value = modMain.oCurrentMember.MiddleName
                cmdInsert.Parameters("@LastName").Value = modMain.oCurrentMember.LastName

                ' DOB is held as text, so it is checked before CDate converts it; a date that
                ' fails the check goes in as NULL. Format "s" passes the date as an ISO 8601
                ' sortable string.
                If IsProperDateFormat(oCurrentMember.DOB) Then
                    cmdInsert.Parameters("@DateofBirth").Value = Format(CDate(oCurrentMember.DOB), "s")
                Else
                    cmdInsert.Parameters("@DateofBirth").Value = DBNull.Value
                End If
                cmdInsert.Parameters("@Gender").Value = modMain.oCurrentMember.Gender
                cmdInsert.Parameters("@UserID").Value = modMain.oCurrentMember.UserID
            Else
                ' Without member collection, the names and UserID become empty strings while date
                ' of birth and gender become NULL. ScoreSurvey's rescore turns those NULLs back
                ' into empty strings on the member it rebuilds.
                cmdInsert.Parameters("@FirstName").Value = ""
                cmdInsert.Parameters("@MiddleName").Value = ""
                cmdInsert.Parameters("@LastName").Value = ""
                cmdInsert.Parameters("@DateofBirth").Value = DBNull.Value
                cmdInsert.Parameters("@Gender").Value = DBNull.Value
                cmdInsert.Parameters("@UserID").Value = ""
            End If

            cmdInsert.ExecuteNonQuery()
            cmdInsert.Dispose() : cmdInsert = Nothing

        Catch ex As Exception
            ' cmdInsert is still Nothing here when NewCommand itself failed, which is why it is
            ' checked before Dispose.
            If cmdInsert IsNot Nothing Then cmdInsert.Dispose()
            ' The error is rethrown with a fixed suffix, so the caller must handle it; only the
            ' message of the first exception is carried over.
            Throw New Exception(ex.Message & " Unable to Save the Member Information")
        End Try

    End Sub
#End Region

#Region "Scoring Functions"
    ''' <summary>
    ''' Scores survey responses through the scoring library of the current survey's scoring module.
    ''' bRescoreProject: the DQE/MDE run. Every stored record of the current project is scored again
    ''' with the project's present settings, its scores are written back, and the project's DQE
    ''' status is set: passed when every record has both summary scores (PCS and MCS), else failed.
    ''' bScoreCurrentRecord: scores the record held in oCurrentSurvey's items for oCurrentMember;
    ''' the scores are left in dicResults for SaveSurveyData.
    ''' bDecrementCredits: takes one credit of the survey, and one of each add-on scored, for that
    ''' record.
    ''' </summary>
    Public Sub ScoreSurvey(ByVal bRescoreProject As Boolean, ByVal bScoreCurrentRecord As Boolean, ByVal bDecrementCredits As Boolean)
        ' Order matters: ScoreResponses fills dicResults first, and the credit checks below read
        ' it.
        If bScoreCurrentRecord Then
            ScoreResponses()
            If bDecrementCredits Then
                DecrementCreditsForSurveyID(oCurrentProject.SurveyID, 1)
                ' Add-on credits use the same product IDs that GetScoreColumns checks before
                ' adding those columns. They are taken only when the add-on's score actually
                ' reached dicResults, so a record whose add-on could not be scored costs only the
                ' survey credit.
                If dicResults.Exists(MEDICAL_EXPENDITURE) Then DecrementCreditsForProductID(7, 1)
                If dicResults.Exists("MHEnhancedScore") Then DecrementCreditsForProductID(8, 1)
                ' HasPainEnhanced is also required because a PIQ6 survey stores PAINIMPACTSUMSCORE
                ' as its own main score. Without this check, a stand-alone PIQ6 record would be
                ' charged the add-on too.
                If oCurrentSurvey.HasPainEnhanced And dicResults.Exists("PAINIMPACTSUMSCORE") Then DecrementCreditsForProductID(9, 1)
            End If
        End If

        If bRescoreProject Then
            Dim oDBGeneral As New DBGeneral
            Dim dtRecords As DataTable
            Dim bSatisfactoryDataQuality As Boolean = True
            ' The columns and their licence checks are worked out once for the whole rescore, so
            ' every row is updated with the same set of columns.
            Dim colScoreColumns As List(Of String) = GetScoreColumns()

            ' LEFT OUTER JOIN keeps survey rows that have no Member row; their date of birth and
            ' gender come back as NULL. Each item name of the survey must be a SurveyData column,
            ' because each one is read from the row below.
            dtRecords = oDBGeneral.getDBRecords("SELECT SurveyData.*, Member.DateOfBirth, Member.Gender FROM SurveyData LEFT OUTER JOIN Member ON SurveyData.SystemUserID = Member.SystemUserID", oCurrentProject.ProjectPath)
            ' The connection is opened after the read and held for the per-row updates made
            ' through NewCommand; it is closed only after the DQE status is written.
            OpenConnection(oCurrentProject.ProjectPath)
            For Each oRow As DataRow In dtRecords.Rows
                For Each oScale As Scale In oCurrentSurvey.Scales
                    For Each oItem As Item In oScale.Items
                        ' A NULL item column becomes QM_MISSING, so the row is scored exactly as
                        ' if the item had been left unanswered.
                        oItem.ResponseValue = IIf(IsDBNull(oRow(oItem.ItemName)), CInt(QM_MISSING), oRow(oItem.ItemName))
                    Next
                Next
                oCurrentSurvey.SurveyDate = oRow("SurveyDate")
                ' A fresh Member for each row replaces the global current member, so one row's
                ' date of birth or gender never carries into the next row's age or medical
                ' expenditure.
                oCurrentMember = New Member
                oCurrentMember.DOB = IIf(IsDBNull(oRow("DateOfBirth")), String.Empty, oRow("DateOfBirth").ToString)
                oCurrentMember.Gender = IIf(IsDBNull(oRow("Gender")), String.Empty, oRow("Gender").ToString)

                ScoreResponses()
                ' One row without both PCS and MCS is enough to mark the whole project as failing
                ' the data quality check.
                If Not (dicResults.Exists(PCS) And dicResults.Exists(MCS)) Then bSatisfactoryDataQuality = False

                Dim cmdUpdate As SqlCeCommand = NewCommand()
                Dim sbUpdate As New StringBuilder
                ' Builds one SET clause from every score column, for example "PF = @PF, RP = @RP"
                ' for two columns, with a Float parameter of the same name for each.
                For Each sColumn As String In colScoreColumns
                    If sbUpdate.Length > 0 Then sbUpdate.Append(", ")
                    sbUpdate.Append(sColumn & " = @" & sColumn)
                    cmdUpdate.Parameters.Add("@" & sColumn, SqlDbType.Float)
                    ' Columns with no score are written as NULL, which clears any score the row
                    ' held before the rescore.
                    cmdUpdate.Parameters("@" & sColumn).Value = IIf(dicResults.Exists(sColumn), dicResults(sColumn), DBNull.Value)
                Next
                cmdUpdate.CommandText = "UPDATE SurveyData SET " & sbUpdate.ToString & " WHERE SystemRecordID = @SystemRecordID"
                cmdUpdate.Parameters.Add("@SystemRecordID", SqlDbType.UniqueIdentifier)
                cmdUpdate.Parameters("@SystemRecordID").Value = oRow("SystemRecordID")
                cmdUpdate.ExecuteNonQuery()
                cmdUpdate.Dispose()
            Next
            ' Written once after all rows, from the single flag that the loop lowers after any
            ' failing row.
            UpdateProjectDQEStatus(GetDQEStatus(bSatisfactoryDataQuality))
            CloseConnection()
            ' Resets the item answers so the last row's values are not left on the current survey.
            ClearItemResponseData()
        End If
    End Sub

    ''' <summary>
    ''' Writes the current record, its item responses and the scores ScoreSurvey left in
    ''' dicResults into SurveyData on the open connection. Returns -1 when saved, 0 when not.
    ''' </summary>
    Public Function SaveSurveyData() As Integer
        Dim cmdInsert As SqlCeCommand
        ' These base columns double as parameter names below. The score columns, and ChildAge for
        ' the SF-10, are appended in the same order in which they later get parameters.
        Dim sColumns As String = "SystemRecordID, SystemUserID, RecordID, Age, SurveyDate, Timepoint, StartDateTime, EndDateTime, InputMethod"
        ' Age is worked out once and reused for both Age and, for the SF-10, ChildAge.
        Dim iAge As Integer = GetRespondentAge()
        Dim colScoreColumns As List(Of String) = GetScoreColumns()
        Try
            For Each sColumn As String In colScoreColumns
                sColumns &= ", " & sColumn
            Next
            ' The SF-10 is a children's survey and keeps the child's age in its own column as well.
            If oCurrentSurvey.SurveyType = "SF10" Then sColumns &= ", ChildAge"

            cmdInsert = NewCommand()
            ' Parameter names are made by writing @ before the first column and after every ", "
            ' in the list, so "RecordID, Age" yields "@RecordID, @Age". Each column therefore
            ' needs a parameter of exactly its own name.
            cmdInsert.CommandText = "INSERT INTO SurveyData(" & sColumns & ", CreateDate, LastUpdated) VALUES (@" & sColumns.Replace(", ", ", @") & ", getdate(), getdate())"
            cmdInsert.Parameters.Add("@SystemRecordID", SqlDbType.UniqueIdentifier)
            cmdInsert.Parameters.Add("@SystemUserID", SqlDbType.UniqueIdentifier)
            cmdInsert.Parameters.Add("@RecordID", SqlDbType.NVarChar)
            cmdInsert.Parameters.Add("@Age", SqlDbType.Int)
            cmdInsert.Parameters.Add("@SurveyDate", SqlDbType.DateTime)
            cmdInsert.Parameters.Add("@Timepoint", SqlDbType.NVarChar)
            cmdInsert.Parameters.Add("@StartDateTime", SqlDbType.DateTime)
            cmdInsert.Parameters.Add("@EndDateTime", SqlDbType.DateTime)
            cmdInsert.Parameters.Add("@InputMethod", SqlDbType.NVarChar)

            ' A new GUID is stored on the survey so that the item update after the insert can find
            ' the same row.
            oCurrentSurvey.SystemRecordID = Guid.NewGuid()
            cmdInsert.Parameters("@SystemRecordID").Value = oCurrentSurvey.SystemRecordID
            cmdInsert.Parameters("@SystemUserID").Value = oCurrentMember.SystemUserID
            cmdInsert.Parameters("@RecordID").Value = IIf(oCurrentSurvey.RecordID Is Nothing, String.Empty, oCurrentSurvey.RecordID)
            ' GetRespondentAge's -1 for an unknown date of birth is stored as NULL rather than as
            ' an age.
            cmdInsert.Parameters("@Age").Value = IIf(iAge = -1, DBNull.Value, iAge)
            cmdInsert.Parameters("@SurveyDate").Value = oCurrentSurvey.SurveyDate
            cmdInsert.Parameters("@Timepoint").Value = oCurrentSurvey.Timepoint
            ' Only the survey form times its sessions; the other input methods leave these empty.
            cmdInsert.Parameters("@StartDateTime").Value = IIf(oCurrentSurvey.StartDateTime = Date.MinValue, DBNull.Value, oCurrentSurvey.StartDateTime)
            cmdInsert.Parameters("@EndDateTime").Value = IIf(oCurrentSurvey.EndDateTime = Date.MinValue, DBNull.Value, oCurrentSurvey.EndDateTime)
            cmdInsert.Parameters("@InputMethod").Value = IIf(oCurrentSurvey.InputMethod Is Nothing, String.Empty, oCurrentSurvey.InputMethod)
            For Each sColumn As String In colScoreColumns
                cmdInsert.Parameters.Add("@" & sColumn, SqlDbType.Float)
                cmdInsert.Parameters("@" & sColumn).Value = IIf(dicResults.Exists(sColumn), dicResults(sColumn), DBNull.Value)
            Next
            If oCurrentSurvey.SurveyType = "SF10" Then
                cmdInsert.Parameters.Add("@ChildAge", SqlDbType.Int)
                ' ChildAge copies the Age parameter's value, including NULL when the age is
                ' unknown.
                cmdInsert.Parameters("@ChildAge").Value = cmdInsert.Parameters("@Age").Value
            End If
            cmdInsert.ExecuteNonQuery()
            cmdInsert.Dispose()

            ' The item columns are set from the survey config, each to a whole number or NULL.
            ExecuteSQLReturnNothing("UPDATE SurveyData SET " & GetItemResponseUpdateString() & " WHERE CONVERT(nvarchar(36), SystemRecordID) = '" & oCurrentSurvey.SystemRecordID.ToString & "'")
            ' -1 is what VB's True converts to, so callers can treat the result as a Boolean; 0
            ' reads as False.
            Return -1
        Catch ex As Exception
            If cmdInsert IsNot Nothing Then cmdInsert.Dispose()
            ' Failures are shown in a message box and not rethrown, so the caller learns of them
            ' only through the 0 return value.
            MsgBox("Unable to save the survey data. The error returned was:  " & ex.Message, MsgBoxStyle.Exclamation, "Error Saving Survey")
            Return 0
        End Try
    End Function
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Scores the item responses of oCurrentSurvey for oCurrentMember into dicResults, keyed by
    ''' SurveyData column. An unanswered item, or one whose answer is not among its responses,
    ''' goes to the library as missing. Scores the library could not compute, and those the
    ''' survey, the project or the licence does not give, are left out.
    ''' </summary>
    Private Sub ScoreResponses()
        Dim oResults As New Dictionary(Of String, Double)
        Dim colScoreColumns As List(Of String) = GetScoreColumns()

        ' Both dictionaries are shared across the module, so they are emptied first to keep the
        ' previous record's answers and scores out of this one.
        dicResponses.RemoveAll()
        dicResults.RemoveAll()
        For Each oScale As Scale In oCurrentSurvey.Scales
            For Each oItem As Item In oScale.Items
                ' Range-checking here means every scorer below sees either a valid answer or
                ' QM_MISSING, never a stray value.
                If oItem.ResponseIsInRange(oItem.ResponseValue) Then
                    dicResponses.Add(oItem.ItemName, oItem.ResponseValue)
                Else
                    dicResponses.Add(oItem.ItemName, CInt(QM_MISSING))
                End If
            Next
        Next

        ' The scorer is picked by ScoringModule while the stored columns come from SurveyType, so
        ' a result is kept only when its key is also a column for that survey type.
        Select Case oCurrentSurvey.ScoringModule
            Case "SF36"
                ' Each SF class gets a new instance for every record scored, so no library object
                ' is reused between records.
                oSF36Scoring = New SF36Class
                oResults = ScoreSFResponses(oSF36Scoring)
            Case "SF36v2"
                oSF36v2Scoring = New SF36V2Class
                oResults = ScoreSFResponses(oSF36v2Scoring)
            Case "SF12"
                oSF12Scoring = New SF12Class
                oResults = ScoreSFResponses(oSF12Scoring)
            Case "SF12v2"
                oSF12v2Scoring = New SF12v2Class
                oResults = ScoreSFResponses(oSF12v2Scoring)
            Case "SF8"
                oSF8Scoring = New SF8Class
                oResults = ScoreSFResponses(oSF8Scoring)
                ' The SF-8 class reports its component scores as PCS8 and MCS8. Copying them to
                ' the PCS and MCS keys lets them pass the column filter and feed medical
                ' expenditure and the rescore quality check.
                oResults(PCS) = oResults(PCS8)
                oResults(MCS) = oResults(MCS8)
            Case "SF10"
                Dim oSF10Scoring As New SF10Scoring.SF10Scoring
                oSF10Scoring.SetResponses(dicResponses("PFSOME"), dicResponses("PFBEND"), dicResponses("RPKIND"), dicResponses("REBKIND"), dicResponses("BPGLOBAL"), _
                                          dicResponses("SEFRND2"), dicResponses("SESELF"), dicResponses("GHLSHLTH"), dicResponses("MHUPSET"), dicResponses("BECLUMSY"))
                ' When the SF-10 class does not accept the responses or cannot score them, PHS and
                ' PSS are not added and are saved as NULL.
                If oSF10Scoring.ResponsesSet Then
                    oSF10Scoring.ScoreItems()
                    If oSF10Scoring.Scored Then
                        oResults("PHS") = oSF10Scoring.PHS10Score
                        oResults("PSS") = oSF10Scoring.PSS10Score
                    End If
                End If
            Case "ACT"
                Dim oACTScoring As New ACTScoring
                oACTScoring.SetResponses(dicResponses("ACT1"), dicResponses("ACT2"), dicResponses("ACT3"), dicResponses("ACT4"), dicResponses("ACT5"))
                oACTScoring.Score()
                ' Each of these three scorers adds its score only when Scored is True, because a
                ' failed Score leaves the previous or default score in place.
                If oACTScoring.Scored Then oResults("ACTSCORE") = oACTScoring.ACTScore
            Case "HIT6"
                Dim oHIT6Scoring As New HIT6Scoring
                oHIT6Scoring.SetResponses(dicResponses("HIT1"), dicResponses("HIT2"), dicResponses("HIT3"), dicResponses("HIT4"), dicResponses("HIT5"), dicResponses("HIT6"))
                oHIT6Scoring.Score()
                If oHIT6Scoring.Scored Then oResults("HITSCORE") = oHIT6Scoring.HITScore
            Case "RIS6"
                Dim oRIS6Scoring As New RIS6Scoring
                oRIS6Scoring.SetResponses(dicResponses("RIS1"), dicResponses("RIS2"), dicResponses("RIS3"), dicResponses("RIS4"), dicResponses("RIS5"), dicResponses("RIS6"))
                oRIS6Scoring.Score()
                If oRIS6Scoring.Scored Then oResults("RIS6SCORE") = oRIS6Scoring.RIS6Score
            Case "MOSSleep6", "MOSSleep6Revised2010"
                ' IIf evaluates both branches, so both sleep classes are created and one is kept.
                ' The variable is typed Object, so the members below are bound at run time.
                Dim oMOSSleep As Object = IIf(oCurrentSurvey.ScoringModule = "MOSSleep6", New RALDAFEN.MOSSleep6, New RALDAFEN.MOSSleep6Revised2010)
                oMOSSleep.SetResponses(dicResponses("SLEEP4"), dicResponses("SLEEP5"), dicResponses("SLEEP7"), dicResponses("SLEEP8"), dicResponses("SLEEP9"), dicResponses("SLEEP12"))
                oMOSSleep.recall_period = oCurrentProject.RecallPeriodID
                oMOSSleep.estim_rule = oCurrentProject.ScoringMethodID
                oMOSSleep.ScoreItems()
                ' Only SLP_I6_NBS is taken, which is the one column GetScoreColumns gives both
                ' six-item sleep survey types.
                oResults("SLP_I6_NBS") = oMOSSleep.SLP_I6_NBS
            Case "MOSSleep12", "MOSSleep12Revised2010"
                Dim oMOSSleep As Object = IIf(oCurrentSurvey.ScoringModule = "MOSSleep12", New RALDAFEN.MOSSleep12, New RALDAFEN.MOSSleep12Revised2010)
                oMOSSleep.SetResponses(dicResponses("SLEEP1"), dicResponses("SLEEP2"), dicResponses("SLEEP3"), dicResponses("SLEEP4"), dicResponses("SLEEP5"), dicResponses("SLEEP6"), _
                                       dicResponses("SLEEP7"), dicResponses("SLEEP8"), dicResponses("SLEEP9"), dicResponses("SLEEP10"), dicResponses("SLEEP11"), dicResponses("SLEEP12"))
                oMOSSleep.recall_period = oCurrentProject.RecallPeriodID
                oMOSSleep.estim_rule = oCurrentProject.ScoringMethodID
                oMOSSleep.ScoreItems()
                ' Each score the survey type stores is read from the property of its name.
                For Each sColumn As String In colScoreColumns
                    ' CallByName reads the property whose name equals the column, so each column
                    ' GetScoreColumns lists for these survey types, such as SLP_I9_NBS, must exist
                    ' as a property on the sleep class.
                    oResults(sColumn) = CallByName(oMOSSleep, sColumn, CallType.Get)
                Next
        End Select

        ' The pain impact items are the PIQ6 itself, or the add-on of a pain-enhanced set, where the
        ' SF-36v2 asks the first of them as BP01.
        If colScoreColumns.Contains("PAINIMPACTSUMSCORE") Then
            Dim oPainImpactScoring As New PainImpactScoring.PainImpactScoring
            oPainImpactScoring.SetResponses(IIf(dicResponses.Exists("FPain1"), dicResponses("FPain1"), dicResponses("BP01")), dicResponses("FPain2"), dicResponses("FPain3"), _
                                            dicResponses("FPain4"), dicResponses("FPain5"), dicResponses("FPain6"))
            oPainImpactScoring.ScoreItems()
            oResults("PAINIMPACTSUMSCORE") = oPainImpactScoring.PainImpactSumScore
            oResults("PAINIMPACTWMLSCORE") = oPainImpactScoring.PainImpactWMLScore
        End If

        ' The libraries give -1 for a score they could not compute.
        For Each sColumn As String In colScoreColumns
            ' AndAlso keeps oResults from being indexed for a column the scorer never produced. A
            ' score equal to QM_MISSING is dropped, and so is any result key that is not a stored
            ' column.
            If oResults.ContainsKey(sColumn) AndAlso oResults(sColumn) <> CInt(QM_MISSING) Then
                dicResults.Add(sColumn, oResults(sColumn))
            End If
        Next

        ' Medical expenditure needs its column to be allowed (project flag and product credits)
        ' and both summary scores. It also uses the member's gender and the age at the survey
        ' date.
        If colScoreColumns.Contains(MEDICAL_EXPENDITURE) And dicResults.Exists(PCS) And dicResults.Exists(MCS) Then
            Dim dMedicalExpenditure As Double = CalculateMedicalExpenditure(dicResults(PCS), dicResults(MCS), GetRespondentAge(), oCurrentMember.Gender)
            ' CalculateMedicalExpenditure returns 0.0 when its predictor could not run, so 0.0 is
            ' treated as no score.
            If dMedicalExpenditure <> 0.0 Then dicResults.Add(MEDICAL_EXPENDITURE, dMedicalExpenditure)
        End If
    End Sub

    ''' <summary>
    ''' Scores dicResponses through one of the SF scoring classes with the current project's norms,
    ''' recall period, missing-data rule and, for the SF-36 classes, oblique component scores.
    ''' The SF-8 takes no norms.
    ''' </summary>
    Private Function ScoreSFResponses(ByVal oSFScoring As Object) As Dictionary(Of String, Double)
        With oSFScoring
            ' .norms takes the ID that GetNormID finds for the project's norm set name.
            If Not TypeOf oSFScoring Is SF8Class Then .norms = GetNormID(oCurrentProject.NormSet)
            .recall_period = oCurrentProject.RecallPeriodID
            .estim_rule = oCurrentProject.ScoringMethodID
            ' The oblique rule is set only when the project asks for it and the class is one of
            ' the two SF-36 classes; for the other classes the property is not touched.
            If oCurrentProject.IncludeObliqueFlag And (TypeOf oSFScoring Is SF36Class Or TypeOf oSFScoring Is SF36V2Class) Then .alt_component_rule = 1
            ' Settings are applied first, then Clear, then the responses, then score; results is
            ' read last.
            .Clear()
            .responses = GetLibraryResponses()
            .score()
            ' The library's results dictionary is returned as is; ScoreResponses filters it by
            ' column.
            Return .results
        End With
    End Function

    ''' <summary>
    ''' The SurveyData score columns of the current survey type, with the utility index, RCI, the
    ''' oblique scores and the add-ons only where the survey has them, the project asks for them and
    ''' the licence allows them.
    ''' </summary>
    Private Function GetScoreColumns() As List(Of String)
        Dim colColumns As New List(Of String)
        ' The column order here is the order in which scores are inserted by SaveSurveyData and
        ' updated in a rescore.
        Select Case oCurrentSurvey.SurveyType
            Case "SF"
                ' Every SF survey type has these 18 columns: the eight scale columns, their eight
                ' _NBS counterparts, and PCS and MCS.
                colColumns.AddRange(New String() {PF, RP, BP, GH, VT, SF, RE, MH, PF_NBS, RP_NBS, BP_NBS, GH_NBS, VT_NBS, SF_NBS, RE_NBS, MH_NBS, PCS, MCS})
                ' Each optional column needs the survey definition to support it and also a
                ' project or licence check; both utility columns use the same
                ' HasUtilityIndexForSurveyID check.
                If oCurrentSurvey.HasUtilityIndex And HasUtilityIndexForSurveyID(oCurrentProject.SurveyID) Then colColumns.Add(UTIL)
                If oCurrentSurvey.HasUtilityIndex_R2 And HasUtilityIndexForSurveyID(oCurrentProject.SurveyID) Then colColumns.Add(UTIL_R2)
                If oCurrentSurvey.HasRCI And HasRCIForSurveyID(oCurrentProject.SurveyID) Then colColumns.Add(RCI)
                If oCurrentSurvey.HasOblique And oCurrentProject.IncludeObliqueFlag Then colColumns.AddRange(New String() {PCS_OBL, MCS_OBL})
                ' The add-ons are checked against product IDs 7, 8 and 9, the same IDs ScoreSurvey
                ' decrements when each add-on's score is present in dicResults.
                If oCurrentProject.MedicalExpenditureFlag And HasCreditsForProductID(7, 1, False) Then colColumns.Add(MEDICAL_EXPENDITURE)
                If oCurrentSurvey.HasMHEnhanced And HasCreditsForProductID(8, 1, False) Then colColumns.Add("MHEnhancedScore")
                If oCurrentSurvey.HasPainEnhanced And HasCreditsForProductID(9, 1, False) Then colColumns.AddRange(New String() {"PAINIMPACTSUMSCORE", "PAINIMPACTWMLSCORE"})
            Case "SF10"
                colColumns.AddRange(New String() {"PHS", "PSS"})
            Case "PIQ6"
                colColumns.AddRange(New String() {"PAINIMPACTSUMSCORE", "PAINIMPACTWMLSCORE"})
            Case "ACT"
                colColumns.Add("ACTSCORE")
            Case "HIT6"
                colColumns.Add("HITSCORE")
            Case "RIS6"
                colColumns.Add("RIS6SCORE")
            ' The two six-item sleep types share one column, while MOSSleep12Revised2010 stores
            ' eight, all read by name from the sleep class.
            Case "MOSSleep6", "MOSSleep6Revised2010"
                colColumns.Add("SLP_I6_NBS")
            Case "MOSSleep12"
                colColumns.AddRange(New String() {"SLP_I6_NBS", "SLP_I9_NBS"})
            Case "MOSSleep12Revised2010"
                colColumns.AddRange(New String() {"SLP_D_NBS", "SLP_SN_NBS", "SLP_SOB_NBS", "SLP_ADQ_NBS", "SLP_SM_NBS", "SLP_I6_NBS", "SLP_I9_NBS", "SLPOP1"})
        End Select
        Return colColumns
    End Function

    ''' <summary>
    ''' The item responses as the SF scoring classes take them.
    ''' </summary>
    Private Function GetLibraryResponses() As Dictionary(Of String, Double)
        Dim oResponses As New Dictionary(Of String, Double)
        ' Copies each key and value from the untyped dicResponses into a typed dictionary,
        ' converting each answer to Double for the SF classes.
        For Each sItemName As String In dicResponses.Keys
            oResponses.Add(sItemName, dicResponses(sItemName))
        Next
        Return oResponses
    End Function

    ''' <summary>
    ''' The respondent's age at the survey date, or -1 when the date of birth is not known.
    ''' </summary>
    Private Function GetRespondentAge() As Integer
        ' Used for Age, ChildAge and medical expenditure. Because the survey date comes from the
        ' record, a rescore computes the same age the record was first saved with.
        If IsProperDateFormat(oCurrentMember.DOB) Then
            Return CInt(Age(oCurrentMember.DOB, oCurrentSurvey.SurveyDate))
        End If
        Return -1
    End Function

    'Gathers together all the responses for all the elements and divides it into "," seperated
    'strings for easy retrieval for reports.
    Private Function GetItemResponseUpdateString() As String
        Dim Scale As Scale, item As Item
        Dim sUpdateString As String = ""
        For Each Scale In modMain.oCurrentSurvey.Scales
            For Each item In Scale.Items
                If sUpdateString.Length > 0 Then
                    sUpdateString = sUpdateString & ","
                End If
                ' -1, the value SetResponseValue stores for a missing or unreadable answer,
                ' becomes NULL; any other value is written directly into the SQL text. With items
                ' A1 = 3 and A2 = -1 the result is "A1=3,A2=NULL".
                If item.ResponseValue = "-1" Then
                    sUpdateString = sUpdateString & item.ItemName & "=NULL"
                Else
                    sUpdateString = sUpdateString & item.ItemName & "=" & item.ResponseValue
                End If
            Next
        Next
        Scale = Nothing
        item = Nothing
        Return sUpdateString
    End Function

    Private Function GetDQEStatus(ByVal bSatisfactoryDataQuality As Boolean) As Integer
        'DQE Status Flag
        '1 = Yes
        '2 = No
        If bSatisfactoryDataQuality Then
            Return 1
        End If
        Return 2
    End Function

    Private Function CalculateMedicalExpenditure(ByVal dPCS As Double, ByVal dPMCS As Double, ByVal iAge As Integer, ByVal sMemberGender As String) As Double
        Dim dMedicalExpenditure As Double = 0.0
        'Create object of MedicalExpenditure class
        Dim oMedicalExpenditurePredictor As New MedicalExpenditure.MedicalExpenditurePredictor

        'Set Responses 
        oMedicalExpenditurePredictor.SetResponses(dPCS, dPMCS, iAge, sMemberGender)

        ' The predictor is asked to calculate only when it accepted the inputs, and its value is
        ' read only when it reports success; otherwise 0.0 is returned.
        If oMedicalExpenditurePredictor.ResponsesSet Then
            'Calculate Medical Expenditure
            oMedicalExpenditurePredictor.CalculateMonthlyMedicalExpenditure()

            'Get Medical Expenditure
            If oMedicalExpenditurePredictor.ExpenditureCalculated Then
                dMedicalExpenditure = oMedicalExpenditurePredictor.MedicalExpenditure
            End If
        End If
        Return dMedicalExpenditure
    End Function

    Private Function GetNormID(ByVal sNormValue As Object) As Integer
        Dim oNorm As Object = New Norm

        ' Matches the norm name under Option Compare Text, so case is ignored, and the first match
        ' wins. When no name matches, the function returns 0, the Integer default, because
        ' GetNormID is never assigned.
        For Each oNorm In oCurrentSurvey.Norms
            If sNormValue = oNorm.Name Then
                GetNormID = CInt(oNorm.NormID)
                Exit For
            End If
        Next
        oNorm = Nothing

    End Function

#End Region

#Region "Public Functions"
    Public Function GetItemNode(ByVal sItemName As String) As Item
        Dim oScale As Scale, oItem As Item
        Dim oReturnItem As Item = Nothing
        'Loop through the scales
        For Each oScale In oCurrentSurvey.Scales
            For Each oItem In oScale.Items
                ' Exit For leaves only the inner loop, so later scales are still searched. A name
                ' present in more than one scale returns its last match, and no match returns
                ' Nothing.
                If oItem.ItemName.ToLower() = sItemName.ToLower() Then
                    oReturnItem = oItem
                    Exit For
                End If
            Next
        Next
        oScale = Nothing
        oItem = Nothing
        Return oReturnItem
    End Function

    Public Function GetItemResponseValue(ByVal sItemName As String) As String
        Dim oScale As Scale, oItem As Item
        Dim sResponseValue As String = String.Empty
        'Loop through the scales
        For Each oScale In oCurrentSurvey.Scales
            For Each oItem In oScale.Items
                ' Same search as GetItemNode: the last match wins, and an empty string comes back
                ' when no item has this name.
                If oItem.ItemName.ToLower() = sItemName.ToLower() Then
                    sResponseValue = CStr(oItem.ResponseValue)
                    Exit For
                End If
            Next
        Next
        oScale = Nothing
        oItem = Nothing
        Return sResponseValue
    End Function

    Public Sub SetResponseValue(ByVal sItemName As String, ByVal sItemValue As String)
        Dim oScale As Scale, oItem As Item
        Dim bElementFound As Boolean = False
        For Each oScale In oCurrentSurvey.Scales
            For Each oItem In oScale.Items
                ' Unlike the lookups above, bElementFound stops the outer loop after the first
                ' match, so only the first item with this name is set.
                If oItem.ItemName.ToUpper() = sItemName.ToUpper() Then
                    Try
                        If Not sItemValue Is Nothing Then
                            ' CInt throws on text that is not a number, which lands in the Catch:
                            ' the item gets -1 and is marked as not found.
                            oItem.ResponseValue = CInt(sItemValue)
                        Else
                            ' Nothing becomes -1, the value GetItemResponseUpdateString saves as
                            ' NULL, and the item still counts as found.
                            oItem.ResponseValue = CInt("-1")
                        End If
                        oItem.FoundInDataSet = True
                        bElementFound = True
                        Exit For
                    Catch ex As Exception
                        oItem.ResponseValue = CInt("-1")
                        oItem.FoundInDataSet = False
                        Exit Sub
                    End Try
                End If

            Next
            If bElementFound = True Then Exit For
        Next
        oScale = Nothing
        oItem = Nothing

    End Sub

    Public Sub ClearItemResponseData()
        Dim oScale As Scale, oItem As Item
        'Initialize each item response to zero. 20070525

        For Each oScale In oCurrentSurvey.Scales
            For Each oItem In oScale.Items
                oItem.ResponseValue = 0 'Initialize to zero
                ' FoundInDataSet is reset as well, so a later load through SetResponseValue marks
                ' only the items it actually sets.
                oItem.FoundInDataSet = False
            Next
        Next
        oScale = Nothing
        oItem = Nothing
    End Sub

#End Region

End Module
