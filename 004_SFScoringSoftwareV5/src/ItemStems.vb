''' <summary>
''' Typed CollectionBase wrapper for ItemStem objects: Add appends, Remove ignores an out-of-range
''' index, and Item casts the stored entry back.
''' </summary>
Public Class ItemStems
    Inherits CollectionBase

    Public Sub Add(ByVal pItemStem As ItemStem)
        Me.List.Add(pItemStem)
    End Sub

    Public Sub Remove(ByVal iIndex As Integer)
        If (iIndex <= Count - 1) And (iIndex >= 0) Then Me.List.RemoveAt(iIndex)
    End Sub

    Public ReadOnly Property Item(ByVal iIndex As Integer) As ItemStem
        Get
            Item = CType(List(iIndex), ItemStem)
        End Get
    End Property
End Class
