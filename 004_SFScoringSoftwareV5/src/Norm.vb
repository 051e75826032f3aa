' Holds one norm's display name, tooltip text, visibility and default flags, and numeric ID as
' plain settable properties with no validation or logic; instances are gathered in the Norms
' collection.
Option Compare Text
Option Explicit On
Option Strict On
Public Class Norm

    Private sName As String
    Private sToolTip As String
    Private bIsVisible As Boolean
    ''' <summary>
    ''' Nothing in this class or in Norms stops several norms from having IsDefault set at once.
    ''' </summary>
    Private bIsDefault As Boolean
    Private iNormID As Integer

    Public Property ToolTip() As String
        Get
            Return sToolTip
        End Get
        Set(ByVal Value As String)
            sToolTip = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property

    Public Property IsVisible() As Boolean
        Get
            Return bIsVisible
        End Get
        Set(ByVal Value As Boolean)
            bIsVisible = Value
        End Set
    End Property

    Public Property IsDefault() As Boolean
        Get
            Return bIsDefault
        End Get
        Set(ByVal Value As Boolean)
            bIsDefault = Value
        End Set
    End Property


    Public Property NormID() As Integer
        Get
            Return iNormID
        End Get
        Set(ByVal Value As Integer)
            iNormID = Value
        End Set
    End Property

End Class
