''' <summary>
''' Typed CollectionBase wrapper for MDEMethod objects: Add appends, Remove ignores an out-of-range
''' index, and Item casts the stored entry.
''' </summary>
Public Class MDEMethods
    Inherits CollectionBase
    Public Sub Add(ByVal pMDEMethod As MDEMethod)
        Me.List.Add(pMDEMethod)
    End Sub
    Public Sub Remove(ByVal iIndex As Integer)
        If (iIndex <= Count - 1) And (iIndex >= 0) Then Me.List.RemoveAt(iIndex)
    End Sub
    Public ReadOnly Property Item(ByVal iIndex As Integer) As MDEMethod
        Get
            Item = CType(List(iIndex), MDEMethod)
        End Get
    End Property
End Class
