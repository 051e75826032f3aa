Option Explicit On
Option Infer On

''' <summary>
''' A bind for use of listboxes, for example
''' used to associate a number key with its alphabetic representation
''' </summary>
Public Class ValueDescriptionPair
    Private m_Value As String
    Private m_Description As String
    Public ReadOnly Property Value() As String
        Get
            Return m_Value
        End Get
    End Property
    Public ReadOnly Property Description() As String
        Get
            Return m_Description
        End Get
    End Property
    ''' <summary>
    ''' Both fields are set only here, so a pair cannot change after construction.
    ''' </summary>
    Public Sub New(ByVal NewValue As String, ByVal NewDescription As String)
        m_Value = NewValue
        m_Description = NewDescription
    End Sub

    ''' <summary>
    ''' List controls display ToString, so the user sees Description while Value stays available as
    ''' the key.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_Description
    End Function
End Class
