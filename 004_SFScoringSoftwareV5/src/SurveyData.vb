' Holds one scored survey record read from the SurveyData table: its identifiers, age, survey
' date, the score fields for its survey type, audit dates and load status. A caller creates the
' object, calls Load with a record ID and a data source, then checks Loaded and
' LoadErrorEncountered before using the read-only properties. Load runs a query through DBGeneral.
' On success it copies columns into fields chosen by oCurrentSurvey.SurveyType, and for "SF" also
' by its HasMHEnhanced, HasPainEnhanced and ScoringModule values. Fields that are not read keep
' sentinel defaults: MinValue for most scores and -1 for sleep scores and item responses. Option
' Compare Text makes string tests case-insensitive, including the Select Case on survey type and
' the ScoringModule check.
Option Compare Text

Public Class SurveyData

#Region "Class Level Variables"
  'Standard scores which do not need to be loaded etc.,
  'However, some of these scores are also in MHEnhanced or pain impact complete surveys.

  'Define Class Level Variables For Current Scores (Survey Data Information)

  Private _SystemRecordID As String = String.Empty
  ''' <summary>
  ''' Load fills SystemRecordID and SystemUserID by converting a Guid column with ToString. RecordID
  ''' is copied straight from its column, or becomes an empty string when that column is null.
  ''' </summary>
  Private _RecordID As String = String.Empty
  Private _SystemUserID As String = String.Empty
  ''' <summary>
  ''' Stays Integer.MinValue until Load reads an age column. Load reads ChildAge for "SF10" and Age
  ''' for the other listed survey types, and reads no age for the two MOS sleep types.
  ''' </summary>
  Private _Age As Integer = Integer.MinValue
  ''' <summary>
  ''' Date.MinValue means no survey date was loaded, either because Load never ran or because the
  ''' column was null.
  ''' </summary>
  Private _SurveyDate As Date = Date.MinValue
  'Scale Items (BEGIN)
  Private _PF As Double = Double.MinValue
  ''' <summary>
  ''' Like _PF above, each scale score keeps Double.MinValue until Load copies a non-null column.
  ''' Only the "SF" survey type fills these, so a caller must compare against Double.MinValue rather
  ''' than zero.
  ''' </summary>
  Private _RP As Double = Double.MinValue
  Private _BP As Double = Double.MinValue
  Private _GH As Double = Double.MinValue
  Private _VT As Double = Double.MinValue
  Private _SF As Double = Double.MinValue
  Private _RE As Double = Double.MinValue
  Private _MH As Double = Double.MinValue
  'Scale Items (END)
  'Norm based scores (BEGIN)
  Private _PF_NBS As Double = Double.MinValue
  ''' <summary>
  ''' Norm-based scores are filled only in the "SF" branch of Load, and a null column gives
  ''' Double.MinValue.
  ''' </summary>
  Private _RP_NBS As Double = Double.MinValue
  Private _BP_NBS As Double = Double.MinValue
  Private _GH_NBS As Double = Double.MinValue
  Private _VT_NBS As Double = Double.MinValue
  Private _SF_NBS As Double = Double.MinValue
  Private _RE_NBS As Double = Double.MinValue
  Private _MH_NBS As Double = Double.MinValue
  'Norm based scores (END)

  'Summary scores (BEGIN)
  Private _PCS As Double = Double.MinValue
  ''' <summary>
  ''' Summary scores are likewise read only for "SF". A null column maps to Double.MinValue, so 0
  ''' remains a real score.
  ''' </summary>
  Private _MCS As Double = Double.MinValue
  Private _SF6D As Double = Double.MinValue
  'Summary scores (END)

  'Overlap Correction scores (BEGIN)
  Private _PCS_OBL As Double = Double.MinValue
  Private _MCS_OBL As Double = Double.MinValue
  'Overlap Correction scores (END)

  'Profile Impairment scores (BEGIN)
  Private _RCI As Double = Double.MinValue
  'Profile Impairment scores (END)

  'Miscellaneous scores (BEGIN)
  Private _MedicalExpenditure As Double = Double.MinValue
  'Miscellaneous scores (END)

  'SF-10 Scales (beginning)
  Private _PSS As Double = Double.MinValue
  Private _PHS As Double = Double.MinValue
  'SF-10 Scales (end)

  'My Health Enhanced Scales (Beginning)
  Private _MHEnhancedScore As Double = Double.MinValue
  'My Health Enhanced Scales (Ending)

  'ACT Scales (Beginning)
  Private _ACTScore As Double = Double.MinValue
  'ACT Scales (Ending) 

  'Rand Item Score (Beginning)
  Private _RIS6Score As Double = Double.MinValue
  'Rand Item Score (Ending)

  'HIT Score (Beginning)
  Private _HITScore As Double = Double.MinValue
  'HIT score (Ending)

  'Pain Quality Questions Raw Score which also applies to Pain Impact (Beginning)
  Private _PAINIMPACTSUMSCORE As Double = Double.MinValue
  Private _PAINIMPACTWMLSCORE As Double = Double.MinValue
  ''' <summary>
  ''' Stays -1 unless the pain-enhanced path reads a value. For "SF" the column is BP01 when
  ''' ScoringModule is "SF36V2" and FPain1 otherwise. "PIQ6" always uses FPain1.
  ''' </summary>
  Private _FPain1_Response As Integer = -1 'used to ascertain raw score weights are present or not
  'Pain Quality Questions Raw Score which also applies to Pain Impact (Ending)

  'MOS Sleep Survey (beginning)
  Private _IsMOS6ItemSleepSurvey As Boolean = False
  Private _IsMOS12ItemSleepSurvey As Boolean = False
  ''' <summary>
  ''' The sleep group uses -1 as its missing marker, unlike the Double.MinValue used elsewhere. Load
  ''' also stores -1 for null sleep columns, so code that checks for missing data must test each
  ''' group against its own sentinel.
  ''' </summary>
  Private _SleepDisturbanceScore As Double = -1
  Private _SnoringScore As Double = -1
  Private _ShortnessOfBreathScore As Double = -1
  Private _SleepAdequacyScore As Double = -1
  Private _SleepSomnolenceScore As Double = -1
  Private _SleepProblemsIndex1Score As Double = -1
  Private _SleepProblemsIndex2Score As Double = -1
  ''' <summary>
  ''' Filled from the SLEEP2 column, and only in the 12-item MOS branch.
  ''' </summary>
  Private _SleepQuantity As Integer = -1 'this is sometimes referred to hours of sleep
  ''' <summary>
  ''' These item responses are filled only by the 6-item MOS branch. The 12-item branch leaves them
  ''' at -1.
  ''' </summary>
  Private _SLEEP4Response As Integer = -1
  Private _SLEEP5Response As Integer = -1
  Private _SLEEP7Response As Integer = -1
  Private _SLEEP8Response As Integer = -1
  Private _SLEEP9Response As Integer = -1
  Private _Sleep12Response As Integer = -1
  'MOS Sleep Survey (ending)

  'Record Audit Information
  Private _LastUpdated As Date = Nothing
  Private _CreateDate As Date = Nothing
  ''' <summary>
  ''' Load sets this True only when the query succeeds and returns at least one row.
  ''' </summary>
  Private _Loaded As Boolean = False 'designates myself, whether all business logic steps succeeded or not
  ''' <summary>
  ''' Set True only when DBGeneral reports a failure. A query that succeeds but returns no rows
  ''' leaves both this flag and Loaded False, so a caller can tell "not found" apart from "error".
  ''' </summary>
  Private _LoadErrorEncountered As Boolean = False
  ''' <summary>
  ''' Load fills this with each database error message followed by a carriage return and line feed,
  ''' so the text ends with a line break.
  ''' </summary>
  Private _LoadErrorMessage As String = String.Empty
  'Preserve the original data source row in case there is a need.
  Private _RawData As DataRow
#End Region

#Region "Class Properties"

  'Load Tracking information.
  Friend ReadOnly Property SystemRecordID() As String
    Get
      Return Me._SystemRecordID
    End Get
  End Property

  Friend ReadOnly Property RecordID() As String
    Get
      Return Me._RecordID
    End Get
  End Property

  Friend ReadOnly Property SystemUserID() As String
    Get
      Return Me._SystemUserID
    End Get
  End Property

  ''' <summary>
  ''' Integer.MinValue when no age was loaded. For SF-10 records this value comes from the ChildAge
  ''' column.
  ''' </summary>
  Friend ReadOnly Property Age() As Integer
    Get
      Return Me._Age
    End Get
  End Property

  Friend ReadOnly Property SurveyDate() As Date
    Get
      Return Me._SurveyDate
    End Get
  End Property

  'display properties by alphabetical order
  Friend ReadOnly Property PF() As Double
    Get
      Return Me._PF
    End Get
  End Property

  Friend ReadOnly Property RP() As Double
    Get
      Return Me._RP
    End Get
  End Property

  Friend ReadOnly Property BP() As Double
    Get
      Return Me._BP
    End Get
  End Property

  Friend ReadOnly Property GH() As Double
    Get
      Return Me._GH
    End Get
  End Property

  Friend ReadOnly Property VT() As Double
    Get
      Return Me._VT
    End Get
  End Property

  Friend ReadOnly Property SF() As Double
    Get
      Return Me._SF
    End Get
  End Property

  Friend ReadOnly Property RE() As Double
    Get
      Return Me._RE
    End Get
  End Property

  Friend ReadOnly Property MH() As Double
    Get
      Return Me._MH
    End Get
  End Property

  Friend ReadOnly Property PF_NBS() As Double
    Get
      Return Me._PF_NBS
    End Get
  End Property

  Friend ReadOnly Property RP_NBS() As Double
    Get
      Return Me._RP_NBS
    End Get
  End Property

  Friend ReadOnly Property BP_NBS() As Double
    Get
      Return Me._BP_NBS
    End Get
  End Property

  Friend ReadOnly Property GH_NBS() As Double
    Get
      Return Me._GH_NBS
    End Get
  End Property

  Friend ReadOnly Property VT_NBS() As Double
    Get
      Return Me._VT_NBS
    End Get
  End Property

  Friend ReadOnly Property SF_NBS() As Double
    Get
      Return Me._SF_NBS
    End Get
  End Property

  Friend ReadOnly Property RE_NBS() As Double
    Get
      Return Me._RE_NBS
    End Get
  End Property

  Friend ReadOnly Property MH_NBS() As Double
    Get
      Return Me._MH_NBS
    End Get
  End Property

  Friend ReadOnly Property PCS() As Double
    Get
      Return Me._PCS
    End Get
  End Property

  Friend ReadOnly Property MCS() As Double
    Get
      Return Me._MCS
    End Get
  End Property

  Friend ReadOnly Property SF6D() As Double
    Get
      Return Me._SF6D
    End Get
  End Property

  Friend ReadOnly Property PCS_OBL() As Double
    Get
      Return Me._PCS_OBL
    End Get
  End Property

  Friend ReadOnly Property MCS_OBL() As Double
    Get
      Return Me._MCS_OBL
    End Get
  End Property

  Friend ReadOnly Property RCI() As Double
    Get
      Return Me._RCI
    End Get
  End Property

  Friend ReadOnly Property MedicalExpenditure() As Double
    Get
      Return Me._MedicalExpenditure
    End Get
  End Property

  Friend ReadOnly Property PSS() As Double
    Get
      Return Me._PSS
    End Get
  End Property

  Friend ReadOnly Property PHS() As Double
    Get
      Return Me._PHS
    End Get
  End Property

  Friend ReadOnly Property MHEnhancedScore() As Double
    Get
      Return Me._MHEnhancedScore
    End Get
  End Property

  Friend ReadOnly Property ACTScore() As Double
    Get
      Return Me._ACTScore
    End Get
  End Property

  Friend ReadOnly Property RIS6Score() As Double
    Get
      Return Me._RIS6Score
    End Get
  End Property

  Friend ReadOnly Property HITScore() As Double
    Get
      Return Me._HITScore
    End Get
  End Property

  Friend ReadOnly Property PAINIMPACTSUMSCORE() As Double
    Get
      Return _PAINIMPACTSUMSCORE
    End Get
  End Property

  Friend ReadOnly Property PAINIMPACTWMLSCORE() As Double
    Get
      Return _PAINIMPACTWMLSCORE
    End Get
  End Property

  ''' <summary>
  ''' -1 means no first pain response was loaded, whether the pain path was skipped or the column
  ''' was null.
  ''' </summary>
  Friend ReadOnly Property FPain1_Response() As Integer
    Get
      Return _FPain1_Response
    End Get
  End Property

  ''' <summary>
  ''' Set True by Load only for "MOSSleep6Revised2010". Load never sets it back to False, so it
  ''' stays True if the same instance is later loaded with another type.
  ''' </summary>
  Friend ReadOnly Property IsMOS6ItemSleepSurvey() As Boolean
    Get
      Return _IsMOS6ItemSleepSurvey
    End Get
  End Property

  Friend ReadOnly Property IsMOS12ItemSleepSurvey() As Boolean
    Get
      Return _IsMOS12ItemSleepSurvey
    End Get
  End Property

  Friend ReadOnly Property SleepDisturbanceScore() As Double
    Get
      Return _SleepDisturbanceScore
    End Get
  End Property

  Friend ReadOnly Property SnoringScore() As Double
    Get
      Return _SnoringScore
    End Get
  End Property

  Friend ReadOnly Property ShortnessOfBreathScore() As Double
    Get
      Return _ShortnessOfBreathScore
    End Get
  End Property

  Friend ReadOnly Property SleepAdequacyScore() As Double
    Get
      Return _SleepAdequacyScore
    End Get
  End Property

  Friend ReadOnly Property SleepSomnolenceScore() As Double
    Get
      Return _SleepSomnolenceScore
    End Get
  End Property

  Friend ReadOnly Property SleepProblemsIndex1Score() As Double
    Get
      Return _SleepProblemsIndex1Score
    End Get
  End Property

  Friend ReadOnly Property SleepProblemsIndex2Score() As Double
    Get
      Return _SleepProblemsIndex2Score
    End Get
  End Property

  ''' <summary>
  ''' Hours-of-sleep category from SLEEP2, or -1 when that column was not read or was null.
  ''' </summary>
  Friend ReadOnly Property SleepQuantity() As Integer
    Get
      Return _SleepQuantity 'this is sometimes referred to as SleepHours (as a category)
    End Get
  End Property

  Friend ReadOnly Property SLEEP4Response() As Integer
    Get
      Return _SLEEP4Response
    End Get
  End Property

  Friend ReadOnly Property SLEEP5Response() As Integer
    Get
      Return _SLEEP5Response
    End Get
  End Property

  Friend ReadOnly Property SLEEP7Response() As Integer
    Get
      Return _SLEEP7Response
    End Get
  End Property

  Friend ReadOnly Property SLEEP8Response() As Integer
    Get
      Return _SLEEP8Response
    End Get
  End Property

  Friend ReadOnly Property SLEEP9Response() As Integer
    Get
      Return _SLEEP9Response
    End Get
  End Property

  Friend ReadOnly Property Sleep12Response() As Integer
    Get
      Return _Sleep12Response
    End Get
  End Property

  'Record Audit Information
  Friend ReadOnly Property LastUpdated() As Date
    Get
      Return Me._LastUpdated
    End Get
  End Property

  Friend ReadOnly Property CreateDate() As Date
    Get
      Return Me._CreateDate
    End Get
  End Property

  'Other Tracking information
  Friend ReadOnly Property Loaded() As Boolean
    Get
      ' Check this before reading any score. Otherwise every field still holds its default
      ' sentinel.
      Return _Loaded
    End Get
  End Property

  Friend ReadOnly Property LoadErrorEncountered() As Boolean
    Get
      ' When True, LoadErrorMessage holds the database messages and no fields were changed by the
      ' failed Load.
      Return _LoadErrorEncountered
    End Get
  End Property

  Friend ReadOnly Property LoadErrorMessage() As String
    Get
      Return _LoadErrorMessage
    End Get
  End Property

  'The raw data row (DataRow) sent to us for processing
  Friend ReadOnly Property RawData() As DataRow
    Get
      ' Holds the last row Load processed, or Nothing if no row has been loaded.
      Return Me._RawData
    End Get
  End Property
#End Region

#Region "Class Methods"
  ''' <summary>
  ''' Sets the status fields to the same values as their initializers. Load resets them again, so
  ''' every Load starts from the not-loaded state.
  ''' </summary>
  Friend Sub New()

    'explicit call.
    MyBase.New()

    'Load Defaults
    _Loaded = False

    _LoadErrorEncountered = False
    _LoadErrorMessage = String.Empty

  End Sub

  ''' <summary>
  ''' Looks up the row whose SystemRecordID, converted to text, equals the trimmed SystemRecordID
  ''' argument. Load resets only the three status fields, not the score fields. A second Load on the
  ''' same instance therefore keeps values from the earlier call in any field the new survey type
  ''' does not read.
  ''' </summary>
  Friend Sub Load(ByVal SystemRecordID As String, ByVal DataSource As String)

    ' DBGeneral runs the query and reports its outcome through SQLStatus and SQLErrors, which Load
    ' checks right after the call.
    Dim oDBGeneral As New DBGeneral

    Dim dtSearch As DataTable
    Dim oSqlCeError As SqlServerCe.SqlCeError

    Dim sErrorMessage As String = String.Empty

    'Initialize Defaults
    _Loaded = False
    _LoadErrorEncountered = False
    _LoadErrorMessage = String.Empty

    ' Each single quote in the ID is doubled so the value stays inside the quoted SQL literal. For
    ' example, O'B becomes O''B. The column is converted to nvarchar(36) so it can be compared
    ' against the text form of a GUID.
    Dim SQLSelect As String = _
          "SELECT * FROM SurveyData " & _
          "WHERE CONVERT(nvarchar(36), SystemRecordID) = '" & SystemRecordID.Trim.Replace("'", "''") & "'"

    'Query for Database records based upon our select statement.
    dtSearch = oDBGeneral.getDBRecords(SQLSelect, DataSource)

    ' On failure dtSearch is not used at all, and Loaded stays False.
    If oDBGeneral.SQLStatus = DBGeneral.Status.Failure Then

      'Someting went wrong whilst talking or engaging the database 
      _LoadErrorEncountered = True
      ' Gathers every reported error into one message, each followed by CR LF. Two errors give
      ' "first CR LF second CR LF".
      For Each oSqlCeError In oDBGeneral.SQLErrors
        sErrorMessage &= oSqlCeError.Message & Chr(13) & Chr(10)
      Next oSqlCeError

      _LoadErrorMessage = sErrorMessage

    Else

      ' With zero rows neither flag changes, so Loaded stays False without any error.
      If dtSearch.Rows.Count > 0 Then

        ' When several rows match, each pass overwrites the fields, so the last row's values are
        ' the ones kept.
        For Each oDataRow As DataRow In dtSearch.Rows

          'Populate the instance of the current class with respective record data that was just pulled.
          _RawData = oDataRow

          'Load Defaults
          With Me
            'Tracking properties (info about parent) 
            ._SystemRecordID = CType(IIf(oDataRow.IsNull("SystemRecordID"), Guid.Empty, oDataRow("SystemRecordID")), Guid).ToString
            ._RecordID = IIf(oDataRow.IsNull("RecordID"), String.Empty, oDataRow("RecordID"))
            ' IIf evaluates both branches, so each named column must exist in the table even when
            ' it is null. The value IIf returns is an Object, which is converted implicitly on
            ' assignment.
            ._SystemUserID = CType(IIf(oDataRow.IsNull("SystemUserID"), Guid.Empty, oDataRow("SystemUserID")), Guid).ToString
            ._SurveyDate = IIf(oDataRow.IsNull("SurveyDate"), Date.MinValue, oDataRow("SurveyDate"))

            'standard SF scores
            Select Case oCurrentSurvey.SurveyType
              ' Matched case-insensitively under Option Compare Text, so "sf" also selects this
              ' branch. Survey types not listed fall to Case Else and load only the IDs, survey
              ' date and audit dates.
              Case "SF"
                ._Age = IIf(oDataRow.IsNull("Age"), Integer.MinValue, oDataRow("Age"))
                'scale items
                ._PF = IIf(oDataRow.IsNull("PF"), Double.MinValue, oDataRow("PF"))
                ._RP = IIf(oDataRow.IsNull("RP"), Double.MinValue, oDataRow("RP"))
                ._BP = IIf(oDataRow.IsNull("BP"), Double.MinValue, oDataRow("BP"))
                ._GH = IIf(oDataRow.IsNull("GH"), Double.MinValue, oDataRow("GH"))
                ._VT = IIf(oDataRow.IsNull("VT"), Double.MinValue, oDataRow("VT"))
                ._SF = IIf(oDataRow.IsNull("SF"), Double.MinValue, oDataRow("SF"))
                ._RE = IIf(oDataRow.IsNull("RE"), Double.MinValue, oDataRow("RE"))
                ._MH = IIf(oDataRow.IsNull("MH"), Double.MinValue, oDataRow("MH"))
                'norm based scales
                ._PF_NBS = IIf(oDataRow.IsNull("PF_NBS"), Double.MinValue, oDataRow("PF_NBS"))
                ._RP_NBS = IIf(oDataRow.IsNull("RP_NBS"), Double.MinValue, oDataRow("RP_NBS"))
                ._BP_NBS = IIf(oDataRow.IsNull("BP_NBS"), Double.MinValue, oDataRow("BP_NBS"))
                ._GH_NBS = IIf(oDataRow.IsNull("GH_NBS"), Double.MinValue, oDataRow("GH_NBS"))
                ._VT_NBS = IIf(oDataRow.IsNull("VT_NBS"), Double.MinValue, oDataRow("VT_NBS"))
                ._SF_NBS = IIf(oDataRow.IsNull("SF_NBS"), Double.MinValue, oDataRow("SF_NBS"))
                ._RE_NBS = IIf(oDataRow.IsNull("RE_NBS"), Double.MinValue, oDataRow("RE_NBS"))
                ._MH_NBS = IIf(oDataRow.IsNull("MH_NBS"), Double.MinValue, oDataRow("MH_NBS"))
                'summary scores
                ._PCS = IIf(oDataRow.IsNull("PCS"), Double.MinValue, oDataRow("PCS"))
                ._MCS = IIf(oDataRow.IsNull("MCS"), Double.MinValue, oDataRow("MCS"))
                ._SF6D = IIf(oDataRow.IsNull("SF6D"), Double.MinValue, oDataRow("SF6D"))
                'overlap scores
                ._PCS_OBL = IIf(oDataRow.IsNull("PCS_OBL"), Double.MinValue, oDataRow("PCS_OBL"))
                ._MCS_OBL = IIf(oDataRow.IsNull("MCS_OBL"), Double.MinValue, oDataRow("MCS_OBL"))
                'profile impairment score
                ._RCI = IIf(oDataRow.IsNull("RCI"), Double.MinValue, oDataRow("RCI"))
                'misc scores
                ._MedicalExpenditure = IIf(oDataRow.IsNull("MedicalExpenditure"), Double.MinValue, oDataRow("MedicalExpenditure"))
                'MHEnhanced score
                If oCurrentSurvey.HasMHEnhanced Then
                  ' MHEnhancedScore is read only when the survey reports an MH-enhanced section.
                  ' Otherwise it keeps its previous value.
                  ._MHEnhancedScore = IIf(oDataRow.IsNull("MHEnhancedScore"), Double.MinValue, oDataRow("MHEnhancedScore"))
                End If
                'Pain Enhanced Survey
                If oCurrentSurvey.HasPainEnhanced Then
                  ._PAINIMPACTSUMSCORE = IIf(oDataRow.IsNull("PAINIMPACTSUMSCORE"), Double.MinValue, oDataRow("PAINIMPACTSUMSCORE"))
                  ._PAINIMPACTWMLSCORE = IIf(oDataRow.IsNull("PAINIMPACTWMLSCORE"), Double.MinValue, oDataRow("PAINIMPACTWMLSCORE"))
                  ' This choice changes only which column supplies _FPain1_Response. Both branches
                  ' use -1 when the value is null.
                  If oCurrentSurvey.ScoringModule = "SF36V2" Then
                    'BP01 redefines the location of the field
                    ._FPain1_Response = IIf(oDataRow.IsNull("BP01"), -1, oDataRow("BP01"))
                  Else
                    ._FPain1_Response = IIf(oDataRow.IsNull("FPain1"), -1, oDataRow("FPain1"))
                  End If
                End If
              ' SF-10 records supply only age, through ChildAge, and the two SF-10 summary scores.
              ' The SF scale fields are left untouched.
              Case "SF10"
                'standard SF-10 scores 
                'Age contained in ChildAge
                ._Age = IIf(oDataRow.IsNull("ChildAge"), Integer.MinValue, oDataRow("ChildAge"))
                'summary scores
                ._PHS = IIf(oDataRow.IsNull("PHS"), Double.MinValue, oDataRow("PHS"))
                ._PSS = IIf(oDataRow.IsNull("PSS"), Double.MinValue, oDataRow("PSS"))
              ' ACT, RIS6 and HIT6 each read Age plus one total score into that survey's own
              ' field.
              Case "ACT"
                ._Age = IIf(oDataRow.IsNull("Age"), Integer.MinValue, oDataRow("Age"))
                'ACT score
                ._ACTScore = IIf(oDataRow.IsNull("ACTScore"), Double.MinValue, oDataRow("ACTScore"))
              Case "RIS6"
                ._Age = IIf(oDataRow.IsNull("Age"), Integer.MinValue, oDataRow("Age"))
                'RIS6 score
                ._RIS6Score = IIf(oDataRow.IsNull("RIS6Score"), Double.MinValue, oDataRow("RIS6Score"))
              Case "HIT6"
                ._Age = IIf(oDataRow.IsNull("Age"), Integer.MinValue, oDataRow("Age"))
                'HIT6 score
                ._HITScore = IIf(oDataRow.IsNull("HITScore"), Double.MinValue, oDataRow("HITScore"))
              ' Unlike the "SF" branch, PIQ6 reads the pain scores without checking
              ' HasPainEnhanced, and always reads from FPain1.
              Case "PIQ6"
                ._Age = IIf(oDataRow.IsNull("Age"), Integer.MinValue, oDataRow("Age"))
                'Pain Enhanced Survey Scores begin
                ._PAINIMPACTSUMSCORE = IIf(oDataRow.IsNull("PAINIMPACTSUMSCORE"), Double.MinValue, oDataRow("PAINIMPACTSUMSCORE"))
                ._PAINIMPACTWMLSCORE = IIf(oDataRow.IsNull("PAINIMPACTWMLSCORE"), Double.MinValue, oDataRow("PAINIMPACTWMLSCORE"))
                ._FPain1_Response = IIf(oDataRow.IsNull("FPain1"), -1, oDataRow("FPain1"))
                'Pain Enhanced Survey Scores end
              Case "MOSSleep6Revised2010"
                'MOS Sleep Survey beginning
                '6-item scale 2010
                ._SleepProblemsIndex1Score = IIf(oDataRow.IsNull("SLP_I6_NBS"), -1, oDataRow("SLP_I6_NBS"))
                'Sleep Clinical Items (begin)
                ._SLEEP4Response = IIf(oDataRow.IsNull("SLEEP4"), -1, oDataRow("SLEEP4"))
                ._SLEEP5Response = IIf(oDataRow.IsNull("SLEEP5"), -1, oDataRow("SLEEP5"))
                ._SLEEP7Response = IIf(oDataRow.IsNull("SLEEP7"), -1, oDataRow("SLEEP7"))
                ._SLEEP8Response = IIf(oDataRow.IsNull("SLEEP8"), -1, oDataRow("SLEEP8"))
                ._SLEEP9Response = IIf(oDataRow.IsNull("SLEEP9"), -1, oDataRow("SLEEP9"))
                ._Sleep12Response = IIf(oDataRow.IsNull("Sleep12"), -1, oDataRow("Sleep12"))
                ' This flag lets callers see that only the 6-item fields were filled. The 12-item
                ' scores keep -1.
                ._IsMOS6ItemSleepSurvey = True
                'Sleep Clinical Items (end)
                'MOS Sleep Survey ending
              Case "MOSSleep12Revised2010"
                'MOS Sleep Survey beginning
                '12-item scale 2010
                ._SleepDisturbanceScore = IIf(oDataRow.IsNull("SLP_D_NBS"), -1, oDataRow("SLP_D_NBS"))
                ._SnoringScore = IIf(oDataRow.IsNull("SLP_SN_NBS"), -1, oDataRow("SLP_SN_NBS"))
                ._ShortnessOfBreathScore = IIf(oDataRow.IsNull("SLP_SOB_NBS"), -1, oDataRow("SLP_SOB_NBS"))
                ._SleepAdequacyScore = IIf(oDataRow.IsNull("SLP_ADQ_NBS"), -1, oDataRow("SLP_ADQ_NBS"))
                ._SleepSomnolenceScore = IIf(oDataRow.IsNull("SLP_SM_NBS"), -1, oDataRow("SLP_SM_NBS"))
                ._SleepProblemsIndex1Score = IIf(oDataRow.IsNull("SLP_I6_NBS"), -1, oDataRow("SLP_I6_NBS"))
                ._SleepProblemsIndex2Score = IIf(oDataRow.IsNull("SLP_I9_NBS"), -1, oDataRow("SLP_I9_NBS"))
                ' SLEEP2 is an item response rather than a norm-based score, but -1 still marks it
                ' as missing.
                ._SleepQuantity = IIf(oDataRow.IsNull("SLEEP2"), -1, oDataRow("SLEEP2")) '"Sleep Quantity hours" (not an overall index level score)
                ' The 6-item item responses stay at -1 for this type.
                ._IsMOS12ItemSleepSurvey = True
                'MOS Sleep Survey ending
              Case Else
                'do nothing for now until other surveys are ready...
            End Select

            'Tracking properties
            ._LastUpdated = IIf(oDataRow.IsNull("LastUpdated"), Date.MinValue, oDataRow("LastUpdated"))
            ' The audit dates are read for every survey type, including Case Else, and a null
            ' column gives Date.MinValue.
            ._CreateDate = IIf(oDataRow.IsNull("CreateDate"), Date.MinValue, oDataRow("CreateDate"))
          End With

        Next oDataRow

        'Record our final status on load
        _Loaded = True
      End If
    End If
  End Sub

#End Region


End Class
