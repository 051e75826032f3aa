''' <summary>
''' Settings holder with no validation. Value is 0 and the flags are False until set, and nothing
''' here stops several instances from having IsDefault True.
''' </summary>
Public Class MDEMethod
    ''' <summary>
    ''' Both string fields start as Nothing rather than text, so Name and ToolTip return Nothing
    ''' until they are assigned, and callers must handle a null reference.
    ''' </summary>
    Private sName As String
    Private iValue As Integer
    Private sToolTip As String
    Private bIsVisible As Boolean
    Private bIsDefault As Boolean
    Private bIsAdvanced As Boolean
    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property
    Public Property Value() As Integer
        Get
            Return iValue
        End Get
        Set(ByVal Value As Integer)
            ' Inside this setter, the parameter named Value shadows the property of the same name,
            ' so this line stores the incoming argument instead of calling the property again.
            iValue = Value
        End Set
    End Property
    Public Property ToolTip() As String
        Get
            Return sToolTip
        End Get
        Set(ByVal Value As String)
            sToolTip = Value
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

    ''' <summary>
    ''' This property leaves out the ByVal and parentheses that the others use, but it behaves the
    ''' same way: the getter and setter pass straight through to bIsAdvanced.
    ''' </summary>
    Public Property IsAdvanced As Boolean
        Get
            Return bIsAdvanced
        End Get
        Set(value As Boolean)
            bIsAdvanced = value
        End Set
    End Property
End Class
