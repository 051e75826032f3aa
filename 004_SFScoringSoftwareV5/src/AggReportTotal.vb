' Stores the settings for one recall period (numeric ID, name, display text, tooltip, visibility,
' default flag and the HT_RecallText value) in the Recall class, and keeps a typed list of them in
' Recalls. Recall's properties only store and return their values, with no validation or derived
' state. Recalls adds items to the end of its list, reads them back by position with a cast to
' Recall, and ignores removal requests that fall outside the list.
Option Compare Text
Public Class Recall
    Private iRecallID As Integer
    Private sRecallName As String
    Private sRecallText As String
    Private sToolTip As String
    Private bIsVisible As Boolean
    Private bIsDefault As Boolean
    ''' <summary>
    ''' Unlike the other string fields, which stay Nothing until assigned, this one starts as an
    ''' empty string.
    ''' </summary>
    Private sHT_RecallText As String = String.Empty

    Public Property RecallID() As Integer
        Get
            Return iRecallID
        End Get
        Set(ByVal value As Integer)
            iRecallID = value
        End Set
    End Property


    Public Property RecallText() As String
        Get
            Return sRecallText
        End Get
        Set(ByVal value As String)
            sRecallText = value
        End Set
    End Property

    Public Property ToolTip() As String
        Get
            Return sToolTip
        End Get
        Set(ByVal value As String)
            sToolTip = value
        End Set
    End Property
    Public Property RecallName() As String
        Get
            Return sRecallName
        End Get
        Set(ByVal value As String)
            sRecallName = value
        End Set
    End Property
    Public Property IsVisible() As Boolean
        Get
            Return bIsVisible
        End Get
        Set(ByVal value As Boolean)
            bIsVisible = value
        End Set
    End Property
    Public Property IsDefault() As Boolean
        Get
            Return bIsDefault
        End Get
        Set(ByVal value As Boolean)
            bIsDefault = value
        End Set
    End Property

    ''' <summary>
    ''' Current Settings Export fields:  If recall text changed, 
    ''' then we will use it and know if we had to either truncate or blank out this value
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HT_RecallText() As String
        Get
            Return sHT_RecallText
        End Get
        Set(ByVal value As String)
            sHT_RecallText = value
        End Set
    End Property
End Class
Public Class Recalls
    Inherits CollectionBase

    ''' <summary>
    ''' There is no duplicate check, so the same Recall can be added more than once and will then
    ''' appear at two positions.
    ''' </summary>
    Public Sub Add(ByVal pRecall As Recall)
        List.Add(pRecall)
    End Sub
    Public Sub Remove(ByVal iIndex As Integer)
        ' Remove the object from the collection.
        If iIndex <= _
        Count - 1 And iIndex >= 0 Then
            ' Indices outside 0 to Count - 1 are ignored without an error; with three items,
            ' Remove(3) or Remove(-1) does nothing.
            List.RemoveAt(iIndex)
        End If
    End Sub

    ' Implement a read-only Item property.
    Public ReadOnly Property Item(ByVal iIndex _
         As Integer) As Recall
        Get
            ' There is no range check here, so an index outside the list throws from the
            ' underlying list rather than returning Nothing.
            Return CType(List(iIndex), Recall)
        End Get
    End Property
End Class
