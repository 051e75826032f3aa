' Stand-in for the COM Scripting runtime's Dictionary (scrrun.dll), which cannot be created under
' Mono on Linux. Only the members the program calls are here; the keys and items are kept in an
' ordinary Hashtable, keys compared as given.
Namespace Scripting

    Public Class Dictionary
        Private ReadOnly colItems As New Hashtable
        Private ReadOnly colKeys As New ArrayList

        ''' <summary>
        ''' Adds a new key; like the Scripting runtime, an existing key is an error.
        ''' </summary>
        Public Sub Add(ByVal Key As Object, ByVal Item As Object)
            colItems.Add(Key, Item)
            colKeys.Add(Key)
        End Sub

        Default Public ReadOnly Property Item(ByVal Key As Object) As Object
            Get
                Return colItems(Key)
            End Get
        End Property

        Public Function Exists(ByVal Key As Object) As Boolean
            Return colItems.ContainsKey(Key)
        End Function

        ''' <summary>
        ''' The keys in the order they were added.
        ''' </summary>
        Public Function Keys() As Object()
            Return colKeys.ToArray()
        End Function

        Public Sub RemoveAll()
            colItems.Clear()
            colKeys.Clear()
        End Sub
    End Class

    Public Class DictionaryClass
        Inherits Dictionary
    End Class

End Namespace
