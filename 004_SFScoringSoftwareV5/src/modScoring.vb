Option Compare Text
Option Explicit On

Imports System.Text
Imports System.Data.SqlServerCe

Module modScoring

#Region "Global Variables"
    Private oDictionary As New Scripting.DictionaryClass
    Friend dicResponses As New Scripting.Dictionary
    Friend dicResults As New Scripting.Dictionary
#End Region

#Region "Save Information Functions"
    'Saves Member Information
    Public Sub SaveMemberInfo()
        Dim cmdInsert As SqlCeCommand
        Dim sbInsert As New StringBuilder
        Try
            ' Values go in through parameters, so names containing quotes do not alter the SQL
            ' text.
            cmdInsert = modDBAccess.NewCommand

            ' CreateDate is set by the database at insert time, not from the client clock.
            cmdInsert.CommandText = "INSERT INTO Member(SystemUserID, FirstName, MiddleName, LastName,  DateofBirth, Gender, UserID,CreateDate) " & _
                                     "VALUES (@SystemUserID, @FirstName, @MiddleName, @LastName,  @DateofBirth, @Gender, @UserID,getdate())"



            cmdInsert.Parameters.Add("@SystemUserID", SqlDbType.UniqueIdentifier)
            cmdInsert.Parameters.Add("@FirstName", SqlDbType.NVarChar)
            cmdInsert.Parameters.Add("@MiddleName", SqlDbType.NVarChar)
            cmdInsert.Parameters.Add("@LastName", SqlDbType.NVarChar)
            cmdInsert.Parameters.Add("@DateofBirth", SqlDbType.DateTime)
            cmdInsert.Parameters.Add("@Gender", SqlDbType.NVarChar)
            cmdInsert.Parameters.Add("@UserID", SqlDbType.NVarChar)

            cmdInsert.Parameters("@SystemUserID").Value = modMain.oCurrentMember.SystemUserID
            ' When member details are not collected, names and UserID are stored as empty strings
            ' while birth date and gender are stored as NULL.
            If oCurrentProject.CollectMemberInfoFlag = True Then
                cmdInsert.Parameters("@FirstName").Value = modMain.oCurrentMember.FirstName
                cmdInsert.Parameters("@MiddleName").Value = modMain.oCurrentMember.MiddleName
                cmdInsert.Parameters("@LastName").Value = modMain.oCurrentMember.LastName

                If IsProperDateFormat(oCurrentMember.DOB) Then
                    ' An unparseable birth date is stored as NULL instead of failing the whole
                    ' insert.
                    cmdInsert.Parameters("@DateofBirth").Value = Format(CDate(oCurrentMember.DOB), "s")
                Else
                    cmdInsert.Parameters("@DateofBirth").Value = DBNull.Value
                End If
                cmdInsert.Parameters("@Gender").Value = modMain.oCurrentMember.Gender
                cmdInsert.Parameters("@UserID").Value = modMain.oCurrentMember.UserID
            Else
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
            ' The original exception type is replaced by a plain Exception carrying the message
            ' plus this suffix.
            Throw New Exception(ex.Message & " Unable to Save the Member Information")
        End Try

    End Sub
#End Region

#Region "Private Functions"
    'Gathers together all the responses for all the elements and divides it into "," seperated
    'strings for easy retrieval for reports.
    Private Function GetItemResponseUpdateString() As String
        ' Builds "name=value" pairs joined by commas across all scales, e.g. "A=3,B=NULL" when B
        ' holds -1.
        Dim Scale As Scale, item As Item
        Dim sUpdateString As String = ""
        For Each Scale In modMain.oCurrentSurvey.Scales
            For Each item In Scale.Items
                If sUpdateString.Length > 0 Then
                    sUpdateString = sUpdateString & ","
                End If
                ' A response of -1 marks a missing answer and is written as NULL rather than -1.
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

    ''' <summary>
    ''' Returns 0 when the predictor rejects the inputs or does not calculate, so 0 may mean no
    ''' estimate as well as a computed zero.
    ''' </summary>
    Private Function CalculateMedicalExpenditure(ByVal dPCS As Double, ByVal dPMCS As Double, ByVal iAge As Integer, ByVal sMemberGender As String) As Double
        Dim dMedicalExpenditure As Double = 0.0
        'Create object of MedicalExpenditure class
        Dim oMedicalExpenditurePredictor As New MedicalExpenditure.MedicalExpenditurePredictor

        'Set Responses 
        oMedicalExpenditurePredictor.SetResponses(dPCS, dPMCS, iAge, sMemberGender)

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

    ''' <summary>
    ''' Returns the ID of the first norm whose Name matches; with no match the function returns 0,
    ''' the Integer default.
    ''' </summary>
    Private Function GetNormID(ByVal sNormValue As Object) As Integer
        Dim oNorm As Object = New Norm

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
    ''' <summary>
    ''' Matching ignores case. Exit For leaves only the inner loop, so if the name occurs in several
    ''' scales the last match is returned; no match returns Nothing.
    ''' </summary>
    Public Function GetItemNode(ByVal sItemName As String) As Item
        Dim oScale As Scale, oItem As Item
        Dim oReturnItem As Item = Nothing
        'Loop through the scales
        For Each oScale In oCurrentSurvey.Scales
            For Each oItem In oScale.Items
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

    ''' <summary>
    ''' Matching ignores case; with duplicate names the last match wins, and no match returns
    ''' String.Empty.
    ''' </summary>
    Public Function GetItemResponseValue(ByVal sItemName As String) As String
        Dim oScale As Scale, oItem As Item
        Dim sResponseValue As String = String.Empty
        'Loop through the scales
        For Each oScale In oCurrentSurvey.Scales
            For Each oItem In oScale.Items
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

    ''' <summary>
    ''' Matching ignores case and stops at the first matching item in any scale. A name that matches
    ''' no item changes nothing.
    ''' </summary>
    Public Sub SetResponseValue(ByVal sItemName As String, ByVal sItemValue As String)
        Dim oScale As Scale, oItem As Item
        Dim bElementFound As Boolean = False
        For Each oScale In oCurrentSurvey.Scales
            For Each oItem In oScale.Items
                If oItem.ItemName.ToUpper() = sItemName.ToUpper() Then
                    Try
                        ' Nothing is stored as -1, the missing-answer marker, and still counts as
                        ' found.
                        If Not sItemValue Is Nothing Then
                            ' A value CInt cannot convert, such as "abc" or "", throws and is
                            ' handled in the Catch below.
                            oItem.ResponseValue = CInt(sItemValue)
                        Else
                            oItem.ResponseValue = CInt("-1")
                        End If
                        oItem.FoundInDataSet = True
                        bElementFound = True
                        Exit For
                    Catch ex As Exception
                        ' A failed conversion stores -1, marks the item as not found and ends the
                        ' search.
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

    ''' <summary>
    ''' Every item is reset to 0 and marked not found before new responses are loaded.
    ''' </summary>
    Public Sub ClearItemResponseData()
        Dim oScale As Scale, oItem As Item
        'Initialize each item response to zero. 20070525

        For Each oScale In oCurrentSurvey.Scales
            For Each oItem In oScale.Items
                ' 0 is not the -1 missing marker, so an item never set afterwards is written as =0
                ' rather than NULL.
                oItem.ResponseValue = 0 'Initialize to zero
                oItem.FoundInDataSet = False
            Next
        Next
        oScale = Nothing
        oItem = Nothing
    End Sub

#End Region

End Module
