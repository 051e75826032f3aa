' Stand-in for SQL Server Compact (System.Data.SqlServerCe) on Mono.Data.Sqlite: the error types.
' Every SQLite error reaches the program as a SqlCeException holding one SqlCeError with the
' same message.
Imports System.Collections.ObjectModel
Imports System.Data.Common

Public Class SqlCeException
    Inherits DbException

    Private ReadOnly colErrors As SqlCeErrorCollection

    Friend Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
        colErrors = New SqlCeErrorCollection(New List(Of SqlCeError) From {New SqlCeError(message)})
    End Sub

    Public ReadOnly Property Errors() As SqlCeErrorCollection
        Get
            Return colErrors
        End Get
    End Property

End Class

Public Class SqlCeErrorCollection
    Inherits ReadOnlyCollection(Of SqlCeError)

    Friend Sub New(ByVal errors As IList(Of SqlCeError))
        MyBase.New(errors)
    End Sub

End Class

Public Class SqlCeError

    Private ReadOnly sMessage As String

    Friend Sub New(ByVal message As String)
        sMessage = message
    End Sub

    Public ReadOnly Property Message() As String
        Get
            Return sMessage
        End Get
    End Property

End Class
