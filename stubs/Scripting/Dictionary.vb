' Stand-in for the COM Scripting runtime's Dictionary (scrrun.dll), which cannot be created under
' Mono on Linux. Only the members the program calls are here; the keys and items are kept in an
' ordinary Hashtable.
Namespace Scripting

    Public Class Dictionary
        Private ReadOnly colItems As New Hashtable
    End Class

    Public Class DictionaryClass
        Inherits Dictionary
    End Class

End Namespace
