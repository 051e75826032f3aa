' Keeps an indexed list of Member objects on top of CollectionBase, so callers get each item back
' typed as Member.
Option Strict On

Public Class MemberCollection
    Inherits System.Collections.CollectionBase

    Default Public Property Item(ByVal index As Integer) As Member
        Get
            Return CType(List.Item(index), Member)
        End Get
        Set(ByVal value As Member)
            List.Item(index) = value
        End Set
    End Property

    Public Sub Add(ByVal info As Member)
        List.Add(info)
    End Sub
End Class
