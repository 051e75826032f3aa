' Holds the details of one report entry: file name, folder name, display text, report date and a
' tree-view position. Each property only stores and returns its value, with no validation.
Option Compare Text
Public Class Report

    Private sFileName As String
    Private sFolderName As String
    Private sDisplayText As String
    ''' <summary>
    ''' Defaults to Date.MinValue until assigned.
    ''' </summary>
    Private dteReportDate As Date
    ''' <summary>
    ''' Defaults to zero until assigned, so an entry that was never given a position cannot be told
    ''' apart from one at position zero.
    ''' </summary>
    Private iTreeViewIndex As Integer

    Public Property FolderName() As String
        Get
            Return sFolderName
        End Get
        Set(ByVal value As String)
            sFolderName = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return sFileName
        End Get
        Set(ByVal value As String)
            sFileName = value
        End Set
    End Property

    Public Property DisplayText() As String
        Get
            Return sDisplayText
        End Get
        Set(ByVal value As String)
            sDisplayText = value
        End Set
    End Property

    Public Property ReportDate() As Date
        Get
            Return dteReportDate
        End Get
        Set(ByVal value As Date)
            dteReportDate = value
        End Set
    End Property

    Public Property TreeViewIndex() As Integer
        Get
            Return iTreeViewIndex
        End Get
        Set(ByVal value As Integer)
            iTreeViewIndex = value
        End Set
    End Property
End Class
