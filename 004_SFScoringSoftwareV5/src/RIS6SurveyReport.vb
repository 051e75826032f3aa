' Builds a rhinitis impact (RIS6) survey report. LoadReport first loads the project, then the
' survey record. It rounds that record's score and picks HTML label and interpretation text by
' score band. Then it loads the member and up to four of the member's sessions into a delimited
' score/date string. LoadMember fills the identity fields as a side effect, so LoadReport must
' call it before it reads SystemUserID. Callers read the results through the properties after
' checking Loaded and LoadErrorEncountered. Option Compare Text makes the string comparisons in
' this class case-insensitive.
Option Compare Text

Imports Microsoft.Office.Interop
Imports SF36Namespace.SF36Class
Imports SFScoringSoftwareV5.modMain
Imports SFScoringSoftwareV5.frmMain
Imports SFScoringSoftwareV5.IQOLA.SF36
Imports SFScoringSoftwareV5.PAQReportNamespace.PAQReport
Imports System.Data.SqlServerCe

Public Class RIS6SurveyReport

#Region "Constructor"

  ''' <summary>
  ''' Clears the load flags so a fresh instance reports neither success nor error until LoadReport
  ''' runs.
  ''' </summary>
  Public Sub New()
    _Loaded = False
    _LoadErrorEncountered = False
    _LoadErrorMessage = String.Empty
  End Sub
#End Region

#Region "Read-Only-Properties"

  Private _SystemUserID As String = String.Empty
  Public ReadOnly Property SystemUserID() As String
    Get
      Return _SystemUserID
    End Get
  End Property

  Private _FullName As String = String.Empty
  Public ReadOnly Property FullName() As String
    Get
      ' An empty name, such as when both first and last name are blank, reads as "Unknown".
      Return IIf(_FullName = String.Empty, "Unknown", _FullName)
    End Get
  End Property

  ''' <summary>
  ''' Integer.MinValue marks an unset age; the getter then returns "Unknown", otherwise the number
  ''' converted to text.
  ''' </summary>
  Private _Age As Integer = Integer.MinValue
  Public ReadOnly Property Age() As String
    Get
      Return IIf(_Age = Integer.MinValue, "Unknown", _Age)
    End Get
  End Property

  Private _Gender As String = String.Empty
  Public ReadOnly Property Gender() As String
    Get
      ' Trim makes a name made only of spaces count as unknown too.
      Return IIf(_Gender.Trim = String.Empty, "Unknown", _Gender)
    End Get
  End Property

  Private _SurveyID As Integer = Integer.MinValue
  Public ReadOnly Property SurveyID() As Integer
    Get
      Return _SurveyID
    End Get
  End Property

  Private _ReportType As String
  ''' <summary>
  ''' ReportType is the only writable property; LoadReport overwrites it with its sReportType
  ''' argument once the project loads.
  ''' </summary>
  Public Property ReportType() As String
    Get
      Return _ReportType
    End Get
    Set(ByVal Value As String)
      _ReportType = Value
    End Set
  End Property

  Private _SurveyName As String = String.Empty
  Public ReadOnly Property SurveyName() As String
    Get
      Return _SurveyName
    End Get
  End Property

  Public _ProjectName As String = String.Empty
  Public ReadOnly Property ProjectName() As String
    Get
      Return _ProjectName
    End Get
  End Property

  Public _SystemRecordID As String = String.Empty
  Public ReadOnly Property SystemRecordID() As String
    Get
      Return IIf(_SystemRecordID = String.Empty, "Unknown", _SystemRecordID)
    End Get
  End Property

  Public _RecordID As String = String.Empty
  Public ReadOnly Property RecordID() As String
    Get
      Return IIf(_RecordID = String.Empty, "Unknown", _RecordID)
    End Get
  End Property

  Public _UserID As String = String.Empty
  Public ReadOnly Property UserID() As String
    Get
      Return IIf(_UserID = String.Empty, "Unknown", _UserID)
    End Get
  End Property

  Private _ReportDate As Date = Date.MinValue
  Public ReadOnly Property ReportDate() As Date
    Get
      Return _ReportDate
    End Get
  End Property

  Private _CurrentSurveyDate As Date = Date.MinValue
  Public ReadOnly Property CurrentSurveyDate() As Date
    Get
      Return _CurrentSurveyDate
    End Get
  End Property

  ''' <summary>
  ''' Stays Integer.MinValue until LoadReport rounds a known score into it.
  ''' </summary>
  Private _CurrentRIS6Score As Integer = Integer.MinValue
  Public ReadOnly Property CurrentRIS6Score() As Integer
    Get
      Return _CurrentRIS6Score
    End Get
  End Property

  Private _PreviousSurveyDate As Date = Date.MinValue
  Public ReadOnly Property PreviousSurveyDate() As Date
    Get
      Return _PreviousSurveyDate
    End Get
  End Property

  Private _ScoreLabel As String = String.Empty
  Public ReadOnly Property ScoreLabel() As String
    Get
      Return _ScoreLabel
    End Get
  End Property

  Private _InterpText As String = String.Empty
  Public ReadOnly Property InterpText() As String
    Get
      Return _InterpText
    End Get
  End Property
  ''' <summary>
  ''' Set only when the rounded score is at least 49 or matches no band; otherwise it keeps whatever
  ''' it already held.
  ''' </summary>
  Private _QInterpText As String = String.Empty
  Public ReadOnly Property QInterpText() As String
    Get
      Return _QInterpText
    End Get
  End Property

  Private _SInterpText As String = String.Empty
  Public ReadOnly Property SInterpText() As String
    Get
      Return _SInterpText
    End Get
  End Property

  ''' <summary>
  ''' Holds pairs of "score,date" joined by "|", with the last session processed placed first; a
  ''' score of "-1" means the session had none.
  ''' </summary>
  Private _ColData As String = String.Empty
  Public ReadOnly Property ColData() As String
    Get
      Return _ColData
    End Get
  End Property

  Private _HasMultipleSessions As Boolean = False
  Public ReadOnly Property HasMultipleSessions() As Boolean
    Get
      Return _HasMultipleSessions
    End Get
  End Property

  Private _HasMemberInfo As Boolean = False
  Public ReadOnly Property HasMemberInfo() As Boolean
    Get
      Return _HasMemberInfo
    End Get
  End Property

  Private _SurveyRecallText As String = String.Empty
  Public ReadOnly Property SurveyRecallText() As String
    Get
      Return _SurveyRecallText
    End Get
  End Property

  Private _Loaded As Boolean = False
  Public ReadOnly Property Loaded() As Boolean
    Get
      Return _Loaded
    End Get
  End Property

  Private _LoadErrorEncountered As Boolean = False
  Public ReadOnly Property LoadErrorEncountered() As Boolean
    Get
      Return _LoadErrorEncountered
    End Get
  End Property

  Private _LoadErrorMessage As String = String.Empty
  Public ReadOnly Property LoadErrorMessage() As String
    Get
      Return _LoadErrorMessage
    End Get
  End Property
#End Region

#Region "LoadReport"
  ''' <summary>
  ''' Results land in the fields, not a return value. An unknown score exits early with _Loaded
  ''' still False. A missing project sets an error message. Otherwise _Loaded becomes True even if
  ''' no member is found.
  ''' </summary>
  Public Sub LoadReport(ByVal ProjectID As String, ByVal SystemRecordID As String, ByVal DataSource As String, sReportType as String)

    _Loaded = False
    _LoadErrorEncountered = False
    _LoadErrorMessage = String.Empty

    Dim oProject As New Project
    Dim oSService As New SurveyData
    ' Everything else depends on the project loading, so the rest of the method sits inside its
    ' Loaded branch.
    oProject.Load(ProjectID, DataSource)

    If oProject.Loaded Then
      _ProjectName = oProject.ProjectName
      _ReportType = sReportType

      oSService.Load(SystemRecordID, DataSource)

      ' Double.MinValue is the "no score" value; this check runs before oSService.Loaded is
      ' tested, and exiting here skips all member and session loading.
      If oSService.RIS6Score = Double.MinValue Then
        _LoadErrorEncountered = True
        _LoadErrorMessage = "The Report cannot be generated because the RIS6Score is unknown. "
        Exit Sub
      End If

      Dim sMemberID As String = String.Empty
      ' If the survey record did not load, the member ID stays empty and LoadMember is still
      ' called with it.
      sMemberID = IIf(oSService.Loaded = True, oSService.SystemUserID, String.Empty)

      If oSService.Loaded Then
        '---populate the properties of the class---
        Me._CurrentSurveyDate = oSService.SurveyDate
        Me._SystemRecordID = oSService.SystemRecordID
        Me._RecordID = oSService.RecordID
        Me._ReportDate = oSService.SurveyDate
        ' Math.Round on a Double rounds halves to the even neighbour, so 48.5 becomes 48
        ' (CONTROLLED) while 49.5 becomes 50.
        Me._CurrentRIS6Score = CType(Math.Round(oSService.RIS6Score), Integer)

        ' 49 is the lower edge of the SOMEWHAT CONTROLLED band, so the discussion questions appear
        ' for every band above CONTROLLED.
        If _CurrentRIS6Score >= 49 Then   '----conrol score for questions----

            Me._QInterpText = "<br>&nbsp;<br><b>Questions to discuss with your healthcare provider.</b>" & _
                        "<br>1. Am I using my medications correctly?" & _
                        "<br>2. Should I have different or additional medications to control my symptoms?" & _
                        "<br>3. Should I consider further testing?" & _
                        "<br>4. Could my symptoms be something other than rhinitis?"

        End If


            '---assign values to score text---
        Select Case _CurrentRIS6Score
          ' Select Case takes the first matching case, so a score of exactly 55 matches "55 To 59"
          ' and gets POORLY CONTROLLED, never the "49 To 55" text.
          Case Is >= 60
                _ScoreLabel = "<b>Your Rhinitis Impact score indicates that your rhinitis is</b> UNCONTROLLED. "
            _InterpText = "<p><b>BASED ON YOUR SURVEY RESPONSES...</b></p>Based on your answers to this survey, your rhinitis appears to be SEVERELY impacting your functioning. There is much you can do to improve your rhinitis which should also improve your quality of life and reduce your symptoms. Print these results and share them with your healthcare provider at your next scheduled visit."
            _SInterpText = "Your Rhinitis Impact score indicates that your rhinitis is having <u><b>Severe Impact</b></u> upon your functioning"
                      
          Case 55 To 59
                _ScoreLabel = "<b>Your Rhinitis Impact score indicates that your rhinitis is</b>POORLY CONTROLLED. "
            _InterpText = "<p><b>BASED ON YOUR SURVEY RESPONSES...</b></p>Based on your answers to this survey, your rhinitis appears to be SUBSTANTIALLY impacting your functioning. There is much you can do to improve your rhinitis which should also improve your quality of life and reduce your symptoms. Print these results and share them with your healthcare provider at your next scheduled visit."
            _SInterpText = "Your Rhinitis Impact score indicates that your rhinitis is having <u><b>Substantial Impact</b></u> upon your functioning"

                Case 49 To 55
                _ScoreLabel = "<b>Your Rhinitis Impact score indicates that your rhinitis is</b>SOMEWHAT CONTROLLED. "
                _InterpText = "<p><b>BASED ON YOUR SURVEY RESPONSES...</b></p>Based on your answers to this survey, your rhinitis appears to be SOMEWHAT impacting your functioning. There is much you can do to improve your rhinitis which should also improve your quality of life and reduce your symptoms. Print these results and share them with your healthcare provider at your next scheduled visit."
                _SInterpText = "Your Rhinitis Impact score indicates that your rhinitis is having <u><b>Some Impact</b></u> upon your functioning"

                Case Is <= 48
                _ScoreLabel = "<b>Your Rhinitis Impact score score indicates that your rhinitis is</b>CONTROLLED. "
                _InterpText = "<p><b>BASED ON YOUR SURVEY RESPONSES...</b></p>Based on your answers to this survey, your rhinitis appears to have LITTLE or NO impact on your functioning."
                _SInterpText = "Your Rhinitis Impact score indicates that your rhinitis is having <u><b>Little or No Impact</b></u> upon your functioning"


            Case Else
          _ScoreLabel = "Score out of know range"
          _InterpText = "Score out of know range"
                _QInterpText = "Score out of know range"
                _SInterpText = "Score out of know range"


            End Select
      End If


        '---LOAD THE MEMBER INFORMATION---
        Dim oMember As Member = LoadMember(sMemberID, DataSource)

      ' Member and session data are optional; when the member does not load, _ColData stays empty
      ' and the report still counts as loaded.
      If oMember.Loaded Then
          _HasMemberInfo = True
          _HasMultipleSessions = False

          '---load multiple survey sessions (dates and scores only)---
          Dim oSessionsData As New MemberSessionsData
          ' SystemUserID here is the property LoadMember just set from the member record, while
          ' SystemRecordID is this method's parameter, which shadows the property of the same
          ' name.
          oSessionsData.Load(SystemUserID, DataSource, SystemRecordID)

          Dim sColLoopHeading As String = "-1"

          Dim iMaxRowsToProcess As Integer = -1

          iMaxRowsToProcess = oSessionsData.Count

          ' Caps the chart at four sessions; with seven sessions only items 1 to 4 are used.
          If iMaxRowsToProcess > 4 Then iMaxRowsToProcess = 4


          ' Items are read from index 1, and each one is prepended. Sessions 1 and 2 scoring 52
          ' and 61 give "61,date2|52,date1".
          For i As Integer = 1 To iMaxRowsToProcess
            ' Reuses the survey variable; the current survey's values were already copied into the
            ' fields above.
            oSService = oSessionsData.Item(i)

            ' Reset each pass so a session without a score never inherits the previous session's
            ' value.
            sColLoopHeading = "-1"

            If oSService.RIS6Score <> Double.MinValue Then
              ' Invariant formatting keeps the decimal point as "." so a comma-decimal culture
              ' cannot add an extra "," to the score/date pair.
              sColLoopHeading = oSService.RIS6Score.ToString(System.Globalization.CultureInfo.InvariantCulture)
            End If
            ' ---Report is not currently set up to store NO ANSWER VALUES---


            If _ColData <> "" Then
              ' ToShortDateString follows the current culture, so the date format in _ColData
              ' depends on the machine's settings.
              _ColData = sColLoopHeading & "," & oSService.SurveyDate.ToShortDateString & "|" & _ColData
            Else
              _ColData = sColLoopHeading & "," & oSService.SurveyDate.ToShortDateString
            End If
          Next
        End If

      ' Reached whenever the project loaded and the score check passed, whether or not the survey
      ' record or member actually loaded.
      _Loaded = True

      Else
        _LoadErrorEncountered = True
        ' Prefers the project's own error text and falls back to a not-found message naming the
        ' ID.
        _LoadErrorMessage = IIf(oProject.LoadErrorEncountered, oProject.LoadErrorMessage, "ERR: Project ID '" & ProjectID & "' NOT FOUND.")
      End If
  End Sub
#End Region

#Region "LoadMember"

  ''' <summary>
  ''' Fills the identity fields as a side effect and returns the member so the caller can test
  ''' Loaded.
  ''' </summary>
  Private Function LoadMember(ByVal sSystemUserID As String, ByVal sDataSource As String) As Member

    Dim oMember As Member

    oMember = New Member

    Try
      ' Any exception from opening the connection is discarded, and the member load runs
      ' regardless.
      OpenConnection(oCurrentProject.ProjectPath)
    Catch ex As Exception

    End Try

    oMember.LoadBySystemUserID(sSystemUserID, sDataSource)

    With Me
      '---populate the properties of the class---
      ._SystemUserID = oMember.SystemUserID.ToString
      ' Trim drops the joining space when the first or last name is blank.
      ._FullName = (oMember.FirstName & " " & oMember.LastName).Trim
      Dim sTempSex As String = GetGender(oMember.Gender)


      ' Under Option Compare Text, a lowercase "m" or "f" from GetGender also matches; anything
      ' else becomes "Unknown".
      If sTempSex = "M" Then
        ._Gender = "Male"
        
      ElseIf sTempSex = "F" Then
        ._Gender = "Female"
        
      Else
        ._Gender = "Unknown"
        
      End If
      ._UserID = oMember.UserID
    End With

    Return oMember
  End Function

#End Region

  Private Enum SFNormCategoryTypes As Integer
    Male = 1
    Female = 2
    Overall = 3
  End Enum

End Class
