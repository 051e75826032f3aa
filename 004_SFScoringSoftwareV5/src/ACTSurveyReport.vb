' Builds the data for an asthma control report on one survey record. LoadReport loads the project,
' then the survey, and from it derives a rounded score, a label and HTML interpretation text. It
' then loads the member and up to four of their sessions into a chart string. ACTSurveyReport
' exposes the results through read-only properties, and callers check Loaded and LoadErrorMessage
' after LoadReport returns. MemberSessionsData queries a member's survey records newest first,
' optionally capped at a given record's dates, and holds each as SurveyData under a 1-based key.
' Option Compare Text makes every string comparison in the file case-insensitive.
Option Compare Text
Option Strict On

Imports SFDatabaseClass
Imports SF10Scoring
Imports SFScoringClass
Imports HOScoringClass
Imports SFFormClass


''' <summary>
''' Every field is filled only by LoadReport and LoadMember; until then the fields hold MinValue or
''' empty sentinels, which several properties report as "Unknown".
''' </summary>
Public Class ACTSurveyReport


    Private _SystemUserID As String = String.Empty
    
    Private _FullName As String = String.Empty
    Private _Age As Integer = Integer.MinValue
    Private _Gender As String = String.Empty
    
    Private _SurveyID As Integer = Integer.MinValue
    Private _ReportType As String
    Private _SurveyName As String = String.Empty
    Public _ProjectName As String = String.Empty

    Public _SystemRecordID As String = String.Empty
    Public _RecordID As String = String.Empty
    Public _UserID As String = String.Empty

    Private _ReportDate As Date = Date.MinValue
    Private _CurrentSurveyDate As Date = Date.MinValue
    Private _CurrentACTScore As Integer = Integer.MinValue
    Private _PreviousSurveyDate As Date = Date.MinValue
    Private _ScoreLabel As String = String.Empty
    Private _InterpText As String = String.Empty
    Private _QInterpText As String = String.Empty
    ''' <summary>
    ''' Holds score/date pairs as "score,date" joined by "|", oldest first, built from the member's
    ''' sessions in LoadReport.
    ''' </summary>
    Private _ColData As String = String.Empty

    Private _HasMultipleSessions As Boolean = False
    Private _HasMemberInfo As Boolean = False
    Private _SurveyRecallText As String = String.Empty

    ''' <summary>
    ''' Becomes True only when the project loads and the ACTScore check passes, even if no member or
    ''' sessions are found.
    ''' </summary>
    Private _Loaded As Boolean = False
    Private _LoadErrorEncountered As Boolean = False
    Private _LoadErrorMessage As String = String.Empty

    Public ReadOnly Property SystemUserID() As String
        Get
            Return _SystemUserID
        End Get
    End Property

    Public ReadOnly Property FullName() As String
        Get
            Return CStr(IIf(_FullName = String.Empty, "Unknown", _FullName))
        End Get
    End Property

    Public ReadOnly Property Age() As String
        Get
            ' Returned as a string so the Integer.MinValue sentinel can read "Unknown"; a stored
            ' 42 reads "42".
            Return CStr(IIf(_Age = Integer.MinValue, "Unknown", _Age))
        End Get
    End Property

    Public ReadOnly Property Gender() As String
        Get
            ' Trims before testing, so a whitespace-only value also reads "Unknown".
            Return CStr(IIf(_Gender.Trim = String.Empty, "Unknown", _Gender))
        End Get
    End Property

    
    Public ReadOnly Property SurveyID() As Integer
        Get
            Return _SurveyID
        End Get
    End Property

    Public Property ReportType() As String
        Get
            Return _ReportType
        End Get
        Set(ByVal value As String)
            _ReportType = value
        End Set
    End Property

    Public ReadOnly Property SurveyName() As String
        Get
            Return _SurveyName
        End Get
    End Property

    Public ReadOnly Property ProjectName() As String
        Get
            Return _ProjectName
        End Get
    End Property

    Public ReadOnly Property SystemRecordID() As String
        Get
            Return CStr(IIf(_SystemRecordID = String.Empty, "Unknown", _SystemRecordID))
        End Get
    End Property

    Public ReadOnly Property RecordID() As String
        Get
            Return CStr(IIf(_RecordID = String.Empty, "Unknown", _RecordID))
        End Get
    End Property

    Public ReadOnly Property UserID() As String
        Get
            Return CStr(IIf(_UserID = String.Empty, "Unknown", _UserID))
        End Get
    End Property

    Public ReadOnly Property ReportDate() As Date
        Get
            Return _ReportDate
        End Get
    End Property

    Public ReadOnly Property CurrentSurveyDate() As Date
        Get
            Return _CurrentSurveyDate
        End Get
    End Property

    Public ReadOnly Property CurrentACTScore() As Integer
        Get
            Return _CurrentACTScore
        End Get
    End Property

    Public ReadOnly Property PreviousSurveyDate() As Date
        Get
            Return _PreviousSurveyDate
        End Get
    End Property

    Public ReadOnly Property ScoreLabel() As String
        Get
            Return _ScoreLabel
        End Get
    End Property

    Public ReadOnly Property InterpText() As String
        Get
            Return _InterpText
        End Get
    End Property
    Public ReadOnly Property QInterpText() As String
        Get
            Return _QInterpText
        End Get
    End Property


    Public ReadOnly Property ColData() As String
        Get
            Return _ColData
        End Get
    End Property

    Public ReadOnly Property HasMultipleSessions() As Boolean
        Get
            Return _HasMultipleSessions
        End Get
    End Property

    Public ReadOnly Property HasMemberInfo() As Boolean
        Get
            Return _HasMemberInfo
        End Get
    End Property

    Public ReadOnly Property SurveyRecallText() As String
        Get
            Return _SurveyRecallText
        End Get
    End Property

    Public ReadOnly Property Loaded() As Boolean
        Get
            Return _Loaded
        End Get
    End Property

    Public ReadOnly Property LoadErrorEncountered() As Boolean
        Get
            Return _LoadErrorEncountered
        End Get
    End Property

    Public ReadOnly Property LoadErrorMessage() As String
        Get
            Return _LoadErrorMessage
        End Get
    End Property

    Public Sub New()

        _Loaded = False
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty
    End Sub

    ''' <summary>
    ''' Runs in a fixed order: project, survey record, score text, member, then session history.
    ''' Each later step reads fields set by an earlier one, so the steps cannot be reordered.
    ''' </summary>
    Public Sub LoadReport(ByVal ProjectID As String, ByVal SystemRecordID As String, ByVal DataSource As String, ByVal sReportType As String)
        Dim oMember As Member
        Dim oProject As New Project
        oMember = New Member
        Dim oSurveyData As New SurveyData
        Dim sSystemUserID As String = String.Empty

        ' Initialize load error info
        _Loaded = False
        ' Clears the status flags so a failure from an earlier call on this instance is not
        ' reported again.
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty

        ' Everything below depends on the project loading; otherwise only the error fields are set
        ' and nothing else is read.
        oProject.Load(ProjectID, DataSource)
        If oProject.Loaded Then
            With Me
                ._ProjectName = oProject.ProjectName
                ._ReportType = sReportType
            End With

            oSurveyData.Load(SystemRecordID, DataSource)
            ' ACTScore is tested before Loaded, so the report stops here with _Loaded still False.
            ' _ProjectName and _ReportType have already been set by this point.
            If oSurveyData.ACTScore = Double.MinValue Then
                _LoadErrorEncountered = True
                _LoadErrorMessage = "The Report cannot be generated because the ACTScore is unknown. "
                Return
            End If

            ' An unloaded survey yields an empty user ID, which is still passed to LoadMember
            ' below.
            sSystemUserID = CStr(IIf(oSurveyData.Loaded, oSurveyData.SystemUserID, String.Empty))

            If oSurveyData.Loaded Then

                With Me
                    ._CurrentSurveyDate = oSurveyData.SurveyDate
                    ._SystemRecordID = oSurveyData.SystemRecordID
                    ._RecordID = oSurveyData.RecordID
                    ._ReportDate = oSurveyData.SurveyDate
                    ' Math.Round rounds halves to the nearest even number, so 15.5 becomes 16 and
                    ' 18.5 becomes 18 before the bands below are chosen.
                    ._CurrentACTScore = CType(System.Math.Round(System.Math.Round(oSurveyData.ACTScore)), Integer)


                    _InterpText = ("<p><b>Based on your survey responses...</b></p>")
                    _QInterpText = ("<p><b>Questions to discuss with your healthcare provider.</b></p><p>&nbsp;</p><p>1. Am I using my medications correctly?</p><p>2. Should I have different or additional medications to control my symptoms?</p><p>3. Should I consider allergy testing?</p><p>4. Could my symptoms be something other than asthma?</p><p>5. Can you help me design an asthma action plan?</p><p>6. Should I monitor my asthma with a symptom diary or peak flow measurements?</p>")
                    _ScoreLabel = ("Your asthma control score indicates that your asthma is ")
                    ' The bands are: below 16 is poorly controlled, 16 to 19 is somewhat
                    ' controlled, and 20 or above is controlled. For example, a score of 19 gets
                    ' "Somewhat controlled".
                    Select Case ._CurrentACTScore
                        Case Is < 16
                            _ScoreLabel += ("<b>Poorly controlled</b>")
                            _InterpText += "Based on your answers to this survey, your asthma appears to be POORLY CONTROLLED.  There is much you can do to improve your asthma which should also improve your quality of life and reduce your symptoms.  Print these results and share them with your healthcare provider at your next scheduled visit."
                        Case Is < 20
                            _ScoreLabel += ("<b>Somewhat controlled</b>")
                            _InterpText += "Based on your answers to this survey, your asthma appears to be SOMEWHAT CONTROLLED.  There is much you can do to improve your asthma which should also improve your quality of life and reduce your symptoms.  Print these results and share them with your healthcare provider at your next scheduled visit."
                        Case Else
                            _ScoreLabel += ("<b>Controlled</b>")
                            _InterpText += "Based on your answers to this survey, your asthma appears to be CONTROLLED. You can always improve your asthma which should also improve your quality of life and reduce your symptoms. Print these results and share them with your healthcare provider at your next scheduled visit."
                            ' The controlled band drops the discussion questions entirely, so
                            ' QInterpText is empty for scores of 20 and above.
                            _QInterpText = ""
                    End Select
                End With
            End If

            ' LoadMember sets _SystemUserID, which the SystemUserID property reads in the sessions
            ' query below, so this call must come first.
            oMember = LoadMember(sSystemUserID, DataSource)
            If oMember.Loaded Then

                Me._HasMemberInfo = True

                Me._HasMultipleSessions = False

                Dim cSessions As New MemberSessionsData()
                Dim prvActScore As String

                ' SystemUserID here is the class property, while SystemRecordID is this method's
                ' parameter. Passing the record ID limits the history to sessions no later than
                ' the current one, including itself.
                cSessions.Load(SystemUserID, DataSource, SystemRecordID)

                Dim iMemberSessionCount As Integer = -1

                iMemberSessionCount = cSessions.Count

                ' Sessions arrive newest first, so capping the count at 4 keeps only the four most
                ' recent.
                If iMemberSessionCount > 4 Then
                    iMemberSessionCount = 4
                End If

                ' The loop starts at 1 because MemberSessionsData keys its entries from 1.
                For i As Integer = 1 To iMemberSessionCount
                    oSurveyData = cSessions.Item(i)
                    ' A session with no score is written as "-1" so that every pair keeps its
                    ' numeric slot.
                    prvActScore = "-1"
                    If Not oSurveyData.ACTScore = Double.MinValue Then
                        prvActScore = oSurveyData.ACTScore.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    End If

                    ' Each session is prepended, so newest-first input gives oldest-first output.
                    ' For example, keys 1..3 with scores 20, 18 and 15 produce
                    ' "15,d3|18,d2|20,d1".
                    If Not Me._ColData = "" Then
                        Me._ColData = prvActScore + "," + oSurveyData.SurveyDate.ToShortDateString + "|" + Me._ColData

                    Else
                        Me._ColData = prvActScore + "," + oSurveyData.SurveyDate.ToShortDateString
                    End If
                Next


            End If
            ' This is reached whether or not the member loaded; in that case HasMemberInfo stays
            ' False and ColData stays empty.
            Me._Loaded = True
        Else
            _LoadErrorEncountered = True

            ' The project's own error message is preferred; a generic not-found message is used
            ' only when the project reported no error.
            _LoadErrorMessage = CStr(IIf(oProject.LoadErrorEncountered, oProject.LoadErrorMessage, "ERR: Project ID '" & ProjectID & "' NOT FOUND."))

        End If


    End Sub

    ''' <summary>
    ''' Copies identity fields from the member into this report and returns the member so the caller
    ''' can test Loaded. The fields are assigned even when the lookup finds nothing.
    ''' </summary>
    Private Function LoadMember(ByVal sSystemUserID As String, ByVal sDataSource As String) As Member
        Dim oMember As Member
        Dim eSFNormCategoryType As SFNormCategoryTypes
        Dim sGender As String

        oMember = New Member
        Try
            ' Any exception from opening the connection is discarded, and the member lookup runs
            ' regardless.
            modDBAccess.OpenConnection(modMain.oCurrentProject.ProjectPath)
        Catch ex As Exception
        End Try

        oMember.LoadBySystemUserID(sSystemUserID, sDataSource)

        With Me
            ._SystemUserID = oMember.SystemUserID.ToString
            ._FullName = (oMember.FirstName & " " & oMember.LastName).Trim

            ' The gender code is mapped to display text; because comparison is case-insensitive,
            ' "m" and "f" also match. Any other code becomes "Unknown".
            sGender = (modProject.GetGender(oMember.Gender))
            If sGender = "M" Then
                ._Gender = "Male"
                eSFNormCategoryType = SFNormCategoryTypes.Male
            ElseIf sGender = "F" Then
                ._Gender = "Female"
                eSFNormCategoryType = SFNormCategoryTypes.Female
            Else
                ._Gender = "Unknown"
                eSFNormCategoryType = SFNormCategoryTypes.Overall
            End If

            ._UserID = oMember.UserID

        End With

        Return oMember

    End Function


    Private Enum SFNormCategoryTypes
        Male = 1
        Female = 2
        Overall = 3
    End Enum
End Class


''' <summary>
''' A CollectionBase list paired with a key index, so callers fetch sessions by key rather than by
''' list position.
''' </summary>
Public Class MemberSessionsData
    Inherits CollectionBase

    ''' <summary>
    ''' Maps each caller key to the list position of its item; the positions must stay in step with
    ''' List.
    ''' </summary>
    Private oRecordIDColIndex As New Hashtable()
    Private _Loaded As Boolean = False
    Private _LoadErrorEncountered As Boolean = False
    Private _LoadErrorMessage As String = String.Empty

    ''' <summary>
    ''' Returns Nothing for a key that is absent instead of throwing.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal Key As Integer) As SurveyData
        Get
            If oRecordIDColIndex.Contains(Key) Then
                Return DirectCast(List.Item(CInt(oRecordIDColIndex.Item(Key))), SurveyData)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Friend ReadOnly Property Keys() As ICollection
        Get
            Return (oRecordIDColIndex.Keys())
        End Get
    End Property

    Friend ReadOnly Property Loaded() As Boolean
        Get
            Return _Loaded
        End Get
    End Property

    Friend ReadOnly Property LoadErrorEncountered() As Boolean
        Get
            Return _LoadErrorEncountered
        End Get
    End Property

    Friend ReadOnly Property LoadErrorMessage() As String
        Get
            Return _LoadErrorMessage
        End Get
    End Property

    Friend Sub New()

        _Loaded = False
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty
    End Sub

    ''' <summary>
    ''' Removes the item, then shifts down every stored position above it. For example, with keys 1,
    ''' 2 and 3 at positions 0, 1 and 2, removing key 2 leaves key 3 at position 1.
    ''' </summary>
    Friend Overloads Sub Remove(ByVal Key As Integer)
        Dim iIndex As Integer = CInt(oRecordIDColIndex.Item(Key))
        List.RemoveAt(iIndex)
        oRecordIDColIndex.Remove(Key)
        ' The keys are copied into an array first, because assigning into the Hashtable while
        ' enumerating its Keys collection would invalidate the enumerator.
        Dim aKeys(oRecordIDColIndex.Count - 1) As Object
        oRecordIDColIndex.Keys.CopyTo(aKeys, 0)
        For Each oKey As Object In aKeys
            If CInt(oRecordIDColIndex.Item(oKey)) > iIndex Then
                oRecordIDColIndex.Item(oKey) = CInt(oRecordIDColIndex.Item(oKey)) - 1
            End If
        Next
    End Sub

    Friend Function KeyExists(ByVal Key As Integer) As Boolean
        Return oRecordIDColIndex.Contains(Key)
    End Function

    ''' <summary>
    ''' Records the new item's position as the last index; keys must be unique because Hashtable.Add
    ''' rejects duplicates.
    ''' </summary>
    Private Overloads Sub Add(ByVal Key As Integer, ByVal SurveyData As SurveyData)
        List.Add(SurveyData)
        oRecordIDColIndex.Add(Key, List.Count - 1)
    End Sub

    ''' <summary>
    ''' Fills the collection with every survey of the user, newest first, keyed 1, 2, 3 and so on.
    ''' Each record is loaded in full as its own SurveyData.
    ''' </summary>
    Friend Sub Load(ByVal SystemUserID As String, ByVal DataSource As String, Optional ByVal SystemRecordID As String = "")
        Dim oDB As New DBGeneral
        Dim drcCollection As DataTable
        Dim sError As String = String.Empty
        Dim oError As SqlServerCe.SqlCeError
        Dim oSurveyData As SurveyData
        Dim iKey As Integer
        Dim dSurveyDate As Date
        Dim dCreateDate As Date
        Dim bContinue As Boolean = False

        _Loaded = False
        _LoadErrorEncountered = False
        _LoadErrorMessage = String.Empty

        Dim strSQL As String
        Dim strSystemRecordID As String
        Dim guidSystemRecordID As Guid

        If Not SystemRecordID = "" Then
            ' Needed to make sure remove any records dated later than current record.

            strSQL = ("select SurveyDate, CreateDate from SurveyData where CONVERT(nvarchar(36), SystemRecordID) = '" & SystemRecordID.Trim.Replace("'", "''") & "' ")
            ' Looks up the boundary record's dates; single quotes in the ID are doubled so they
            ' stay inside the SQL literal.
            drcCollection = oDB.getDBRecords(strSQL, DataSource)
            For Each rec As DataRow In drcCollection.Rows
                ' The date bound is applied only if the boundary record exists; an unknown record
                ' ID falls back to returning all of the user's surveys.
                bContinue = True

                dSurveyDate = CType(rec("SurveyDate"), Date)
                dCreateDate = CType(rec("CreateDate"), Date)
            Next

        End If

        strSQL = ("SELECT SystemRecordID FROM SurveyData " & _
            "WHERE CONVERT(nvarchar(36), SystemUserID) = '" & SystemUserID.Trim.Replace("'", "''") & "' ")

        ' This keeps surveys dated before the boundary, or on the same date and created no later
        ' than it. A later survey on the same date is therefore excluded, while the boundary
        ' record itself is kept.
        If bContinue Then
            strSQL += " AND ("

            strSQL += " SurveyDate < '" & dSurveyDate.ToString("s") & "' "

            ' CreateDate is compared to the millisecond by appending the "fff" fraction to the
            ' sortable "s" format.
            strSQL += " OR (SurveyDate = '" & dSurveyDate.ToString("s") & "' AND CreateDate <='" & dCreateDate.ToString("s") & "." & dCreateDate.ToString("fff") & "' " & ")"

            ' end or
            strSQL += " )"

        End If

        ' The newest-first order is what lets callers keep the most recent sessions by taking the
        ' lowest keys.
        strSQL += " ORDER BY SurveyDate DESC, CreateDate DESC"

        drcCollection = oDB.getDBRecords(strSQL, DataSource)
        ' On failure, every reported database error is joined into one message, one per line.
        If oDB.SQLStatus = DBGeneral.Status.Failure Then
            ' Could not connect to database.
            _LoadErrorEncountered = True
            For Each oError In oDB.SQLErrors
                sError += oError.Message + ControlChars.NewLine
            Next
            _LoadErrorMessage = sError
        Else
            ' With no rows, _Loaded stays False but no error is recorded, so an empty history is
            ' not treated as a failure.
            If drcCollection.Rows.Count > 0 Then
                iKey = 0
                For Each drResultRecord As DataRow In drcCollection.Rows
                    iKey = iKey + 1
                    ' A null ID becomes Guid.Empty, and that value is still loaded and added under
                    ' its key.
                    guidSystemRecordID = CType(IIf(drResultRecord.IsNull("SystemRecordID"), Guid.Empty, drResultRecord.Item("SystemRecordID")), Guid)
                    strSystemRecordID = guidSystemRecordID.ToString
                    oSurveyData = New SurveyData
                    oSurveyData.Load(strSystemRecordID, DataSource)
                    Add(iKey, oSurveyData)

                Next
                _Loaded = True
            End If

        End If

    End Sub

End Class
