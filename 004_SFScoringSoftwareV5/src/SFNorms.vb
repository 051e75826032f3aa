' Keeps a list of SFNorm rows loaded from an XML file, and turns a scale score into a text band by
' comparing it with a norm. Load fills the list from the configured file and keeps only rows for
' survey IDs 2 and 4. GetAgeGenderInterpretation does not read that list. It calls GetSFNorm,
' which picks a norm set ID from the current project and survey, picks an age, gender or overall
' sample, and reads the norm from a separate lookup file. Option Compare Text makes every string
' equality test here case-insensitive.
Option Compare Text
Option Explicit On
Option Infer On

Imports System.Collections.Generic
Imports System.Linq

Public Class SFNorms
    Inherits CollectionBase

#Region "Private Variables"
    Private sAuthToken As String = "YOUR-AUTH-TOKEN"
    Private sXMLSFNorms As String = Application.StartupPath & My.Settings.SFNormsXMLSource
#End Region

#Region "Public Subs"
    Public Sub Load()

        'Load the xml file into memory
        Try
            ' A load exception and an empty document both show the same message, and End then
            ' stops the whole process.
            oXMLDoc.Load(sXMLSFNorms)
            If oXMLDoc.InnerXml = String.Empty Then
                MsgBox("Unable to open the condition SF Norms file: """ & sXMLSFNorms & """.  This file is necessary for the application to run.  " & _
                        "Please contact DraleTra Incorporated technical support at http://www.draletra.example for assistance regarding this issue.", _
                        MsgBoxStyle.OkOnly, "Cannot Load Configuration File")
                End
            End If
        Catch ex As Exception
            MsgBox("Unable to open the condition SF Norms file: """ & sXMLSFNorms & """.  This file is necessary for the application to run.  " & _
                   "Please contact DraleTra Incorporated technical support at http://www.draletra.example for assistance regarding this issue.", _
                   MsgBoxStyle.OkOnly, "Cannot Load Configuration File")
            End
        End Try

        Dim oRoot As System.Xml.XmlElement = oXMLDoc.DocumentElement
        ' Keeps the SFNorm children of the root whose SurveyID parses to 2 or 4, which
        ' Surveys.SurveyID names SF36v2 and SF12v2. This parsing runs outside the Try, so a bad
        ' value raises to the caller.
        Dim nSFIntervals = oRoot.SelectNodes("SFNorm").Cast(Of Object)().Select(Function(item) DirectCast(item, Xml.XmlNode)).Where(Function(item) ((CDbl(item.Attributes("SurveyID").Value)) = 2.0) Or ( _
        (CDbl(item.Attributes("SurveyID").Value)) = 4.0)).ToList


        ' RecallPeriodID, AgeStart and AgeEnd rely on implicit string-to-Integer conversion. A
        ' missing attribute or a non-numeric value raises, and the rows added before it stay in
        ' the list.
        For j = 0 To nSFIntervals.Count - 1
            Dim oSFNorm As New SFNorm
            Dim oNode As Xml.XmlNode = nSFIntervals(j)
            'Set Norm attributes                
            oSFNorm.SurveyID = CInt(oNode.Attributes("SurveyID").Value)
            oSFNorm.SurveyName = oNode.Attributes("SurveyName").Value
            oSFNorm.NormSet = oNode.Attributes("NormSet").Value
            oSFNorm.RecallPeriod = oNode.Attributes("RecallPeriodID").Value
            oSFNorm.Scale = oNode.Attributes("Scale").Value
            oSFNorm.Category = oNode.Attributes("Category").Value
            oSFNorm.AgeStart = oNode.Attributes("AgeStart").Value
            oSFNorm.AgeEnd = oNode.Attributes("AgeEnd").Value
            oSFNorm.Norm = CDec(oNode.Attributes("Norm").Value)
            ' The list is not cleared first, so calling Load a second time appends every row
            ' again.
            Me.Add(oSFNorm)
        Next
    End Sub
    Public Sub Add(ByVal oSFNorm As SFNorm)
        Me.List.Add(oSFNorm)

    End Sub

    Public Sub Remove(ByVal iIndex As Integer)
        ' An index outside 0 to Count-1 is ignored and nothing is raised.
        If iIndex <= Me.Count - 1 And iIndex >= 0 Then
            List.RemoveAt(iIndex)
        End If
    End Sub

    ''' <summary>
    ''' Compares a score with the SF norm of the respondent's age band, else gender, else the
    ''' overall sample, as Benchmarks.GetConditionBenchmarkInterpretation compares with a condition
    ''' benchmark. The norm set is the current project's and survey's (DetermineNormSetID). Returns
    ''' an empty string when no norm is found.
    ''' </summary>
    Public Function GetAgeGenderInterpretation(ByVal normSet As String, ByVal recallPeriodID As Integer, ByVal score As Double, ByVal scale As String, ByVal gender As Benchmarks.Gender?, ByVal age As Integer) As String
        ' GetSFNorm returns 0.0 when it finds no norm, and that leaves this string empty. A stored
        ' norm of exactly zero gives the same empty result.
        Dim interpretation As String = String.Empty
        Dim genderGroup As String = "Overall"

        If gender.HasValue Then
            ' Any gender other than Benchmarks.Gender.Men becomes "Female". A null gender keeps
            ' "Overall", which tells GetSFNorm to skip the gender sample.
            genderGroup = If(gender.Value = Benchmarks.Gender.Men, "Male", "Female")
        End If

        Dim norm As Double = GetSFNorm(scale, genderGroup, age)

        If norm <> 0.0 Then
            ' Bands the difference between score and norm. Score 42 against norm 50 gives -8,
            ' "Below". Exactly -10 and exactly -5 both fall in "Below" because the To range is
            ' inclusive. -12 gives "Far below", and -4.5 gives "At or above". NaN matches no case
            ' and leaves the string empty.
            Select Case score - norm
                Case Is < -10
                    interpretation = "Far below"
                Case -10 To -5
                    interpretation = "Below"
                Case Is > -5
                    interpretation = "At or above"
            End Select
        End If

        Return interpretation
    End Function

#End Region

#Region "Private Fucntions"
    Private Function GetSFNorm(ByVal scale As String, ByVal genderGroup As String, ByVal age As Integer) As Double
        'Function expects the scale, the gender group to compare and the age (-1 when unknown)

        Dim normCategory As String
        Dim normItem As String

        Dim normsetId As String

        normCategory = "Overall"
        normItem = "Overall"

        Dim result = 0.0

        Dim xmlDoc = New Xml.XmlDocument()
        Dim node As Xml.XmlNode = Nothing

        normsetId = String.Empty

        'Determine the norm set based on the survey and the recall 
        normsetId = DetermineNormSetID()

        'Determine the appropriate norm based on the age range 
        If age <> -1 Then
            normItem = DetermineAgeRange(age)
            If normItem <> "" Then
                normCategory = "Age"
            End If
        End If


        'Determine the appropriate norm based on the gender

        If normCategory = "Overall" And Not genderGroup = "Overall" Then
            normCategory = "Gender"
            normItem = genderGroup
        End If

        'Load the SF Norms Lookup table file  

        xmlDoc = modXmlUtil.LoadXMLFile(Application.StartupPath + "\xml\SFNormsLookup.xml")
        Dim nodes As Xml.XmlNodeList = xmlDoc.SelectNodes("Norms/SurveyNorms")
        ' Norm set ID, sample item and category, and scale short name are spliced into the XPath
        ' as literals. SelectSingleNode returns the first match or Nothing, and Nothing leaves
        ' result at 0.0.
        node = xmlDoc.SelectSingleNode("Norms/SurveyNorms[@NormSetID='" & normsetId & "']/Sample[@Item='" & normItem & "' and @Category='" & normCategory & "']/Scale[@ShortName='" & scale & "']")

        If node Is Nothing = False Then
            result = CDbl(node.Attributes("Norm").Value)
        End If
        Return result


    End Function

    ''' <summary>
    ''' Reads the current project's norm set name and recall period and the current survey's scoring
    ''' module. For example, "2009 US Norms" with SF12v2 and recall period 1 gives "6". Any other
    ''' norm set or module returns an empty string.
    ''' </summary>
    Private Function DetermineNormSetID() As String
        Dim result As String = String.Empty

        'Determine the norm set based on the survey and the recall 

        If oCurrentProject.NormSet = "2009 US Norms" Then
            If oCurrentSurvey.ScoringModule.ToString = "SF36v2" Then
                If oCurrentProject.RecallPeriodID = 1 Then
                    result = "8" 'Acute
                Else
                    result = "7" 'Chronic
                End If
            End If
            If oCurrentSurvey.ScoringModule.ToString = "SF12v2" Then
                If oCurrentProject.RecallPeriodID = 1 Then
                    result = "6" 'Acute
                Else
                    result = "5" 'Chronic 
                End If
            End If
        ElseIf oCurrentProject.NormSet = "1998 US Norms" Then
            If oCurrentSurvey.ScoringModule.ToString = "SF12v2" Then
                ' The integer literals are converted implicitly to "1" and "2". The 1998 set does
                ' not look at the recall period.
                result = 1 'SF-12v2 (1998 US Norms)
            End If
            If oCurrentSurvey.ScoringModule.ToString = "SF36v2" Then
                result = 2 'SF-36v2 (1998 US Norms)
            End If
        End If

        Return result
    End Function
    Private Function DetermineAgeRange(ByVal age As Integer) As String
        Dim result As String = String.Empty
        ' Both ends of each band are inclusive: 44 gives "35-44" and 90 gives "75+". Ages below
        ' 18, including -1, return an empty string.
        Select Case age

            Case 18 To 24 : result = "18-24"
            Case 25 To 34 : result = "25-34"
            Case 35 To 44 : result = "35-44"
            Case 45 To 54 : result = "45-54"
            Case 55 To 64 : result = "55-64"
            Case 65 To 74 : result = "65-74"
            Case Is >= 75 : result = "75+"

        End Select

        Return result
    End Function
#End Region

#Region "Public Properties"
    Default Public ReadOnly Property Item(ByVal iIndex As Integer) As SFNorm
        Get
            ' List holds Object, so the return relies on implicit conversion to SFNorm. An index
            ' out of range raises ArgumentOutOfRangeException.
            Return Me.List(iIndex)
        End Get
    End Property
#End Region

#Region "Structures"
    ''' <summary>
    ''' This enum is separate from Benchmarks.Gender, which is the type GetAgeGenderInterpretation
    ''' takes.
    ''' </summary>
    Public Enum Gender
        Male = 0
        Female = 1
    End Enum
#End Region

End Class
