' Keeps a list of Survey objects with lookup by index or by SurveyID, and names the known survey
' IDs in an enum whose values are not declared in numeric order. Add does not check for a
' duplicate ID, and Remove ignores an index out of range.
Option Explicit On
Option Infer On

Public Class Surveys
    Inherits CollectionBase

    Public Enum SurveyID
        SF36v1 = 1
        SF36v2 = 2
        SF36v2MHEnhanced = 12
        SF36v2PainEnhanced = 14
        SF12v1 = 3
        SF12v2 = 4 'MCS / PCS
        SF12v2MHEnhancedSet = 11
        SF12v2PainEnhancedSet = 13
        SF8 = 5
        SF10 = 6
        PIQ6 = 7
        ACT = 8
        HIT6 = 9
        RIS6 = 10
        MOSSleep6 = 15
        MOSSleep12 = 16
        MOSSleep6Revised2010 = 17
        MOSSleep12Revised2010 = 18
    End Enum


    Public Sub Add(ByVal pSurvey As Survey)
        List.Add(pSurvey)
    End Sub

    Public Sub Remove(ByVal iIndex As Integer)
        If iIndex <= Me.Count - 1 And iIndex >= 0 Then
            List.RemoveAt(iIndex)
        End If
    End Sub

    ''' <summary>
    ''' Returns the first survey with the given ID, or Nothing. The found flag decides, because
    ''' after a full loop with no match oSurvey still holds the last element.
    ''' </summary>
    Public ReadOnly Property ItemById(ByVal SurveyID As Integer) As Survey
        Get
            Dim found As Boolean = False
            Dim oSurvey As New Survey
            For Each oSurvey In List
                If oSurvey.SurveyID = SurveyID Then
                    found = True
                    Exit For
                End If
            Next
            If found Then
                Return oSurvey
            Else
                Return Nothing
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal iIndex As Integer) As Survey
        Get
            Return DirectCast(List(iIndex), Survey)
        End Get
    End Property


End Class
