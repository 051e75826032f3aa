' Holds one question's identifiers, display text, stem, chosen response value and the collection
' of allowed responses. ResponseIsInRange checks a candidate value against that collection.
' FoundInDataSet stays False until a caller sets it.
Option Compare Text
Option Explicit On

Public Class Item
    Private sItemName As String
    Private sItemNumber As String
    Private sQuestionNumber As String
    Private iResponseValue As Integer
    Private iDataOrder As Integer
    Private oItemStem As ItemStem
    Private sItemText As String
    Private bFoundInDataSet As Boolean = False
    Private colResponses As Responses

    Public Property ItemNumber() As String
        Get
            Return sItemNumber
        End Get
        Set(ByVal Value As String)
            sItemNumber = Value
        End Set
    End Property

    Public Property ItemName() As String
        Get
            Return sItemName
        End Get
        Set(ByVal Value As String)
            sItemName = Value
        End Set
    End Property

    Public Property QuestionNumber() As String
        Get
            Return sQuestionNumber
        End Get
        Set(ByVal Value As String)
            sQuestionNumber = Value
        End Set
    End Property

    Public Property ResponseValue() As Integer
        Get
            Return iResponseValue
        End Get
        Set(ByVal Value As Integer)
            iResponseValue = Value
        End Set
    End Property

    Public Property DataOrder() As Integer
        Get
            Return iDataOrder
        End Get
        Set(ByVal Value As Integer)
            iDataOrder = Value
        End Set
    End Property

    Public Property ItemStem() As ItemStem
        Get
            Return oItemStem
        End Get
        Set(ByVal Value As ItemStem)
            oItemStem = Value
        End Set
    End Property

    Public Property ItemText() As String
        Get
            Return sItemText
        End Get
        Set(ByVal Value As String)
            sItemText = Value
        End Set
    End Property

    Public Property FoundInDataSet() As Boolean
        Get
            Return bFoundInDataSet
        End Get
        Set(ByVal Value As Boolean)
            bFoundInDataSet = Value
        End Set
    End Property

    Public Property Responses() As Responses
        Get
            Return colResponses
        End Get
        Set(ByVal Value As Responses)
            colResponses = Value
        End Set
    End Property

#Region "Methods"
    ''' <summary>
    ''' Scans Responses in order and returns True on the first Value equal to the argument, or False
    ''' if none is equal.
    ''' </summary>
    Public Overloads ReadOnly Property ResponseIsInRange(ByVal ResponseValue As Object) As Boolean
        Get
            Dim bReturn As Boolean = False
            ' Responses must be assigned first, because For Each over Nothing throws a
            ' NullReferenceException.
            For Each oResponse As Response In colResponses
                ' The argument is an Object, so this comparison is late-bound and follows VB
                ' conversion rules, e.g. the string "3" equals the integer 3, and two strings are
                ' compared ignoring case under Option Compare Text.
                If oResponse.Value = ResponseValue Then
                    bReturn = True
                    Exit For
                End If
            Next oResponse
            Return bReturn
        End Get
    End Property
#End Region
End Class
