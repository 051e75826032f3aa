Option Compare Text
Option Strict On
Option Explicit On
''' <summary>
''' Typed list of Norm objects. Duplicates are allowed, and the list keeps insertion order.
''' </summary>
Public Class Norms
    Inherits CollectionBase
    Public Sub Add(ByVal pNorm As Norm)
        List.Add(pNorm)
    End Sub
    Public Sub Remove(ByVal iIndex As Integer)
        ' Check to see if there is an item at the supplied index.
        If ((iIndex <= Count - 1) And (iIndex >= 0)) Then
            List.RemoveAt(iIndex)
        End If
    End Sub
    Default Public ReadOnly Property Item(ByVal iIndex As Integer) As Norm
        Get
            ' The appropriate item is retrieved from the List object and
            ' explicitly cast to the Norm type, then returned to the 
            ' caller.
            Return CType(List.Item(iIndex), Norm)
        End Get
    End Property
End Class
