' Carries one product module's descriptive data, the license terms kept in the project file, and
' license state worked out at run time, all as plain properties with no logic of its own. Callers
' must fill the runtime values themselves: ExpirationDate and IsExpired are not derived here from
' PurchaseDate, LicenseTermExpires or LicenseTermDays, and the two alert strings are stored as
' given.
Option Compare Text
Option Explicit On
Option Strict On
Public Class ProductModule

    'Loading from a project
    Private sName As String
    Private sDisplayText As String
    Private sPublicKey As String
    Private bHasUI As Boolean

    'Saving in project file
    Private sProductKey As String
    Private dtePurchaseDate As Date
    Private bLicenseTermExpires As Boolean
    ''' <summary>
    ''' Term length in days; this class never adds it to PurchaseDate, so a caller that needs the
    ''' end date computes it and stores it through ExpirationDate.
    ''' </summary>
    Private iLicenseTermDays As Integer

    'Runtime properties
    Private bIsExpired As Boolean = False
    ''' <summary>
    ''' Left at the default Date value (Date.MinValue) until a caller assigns it.
    ''' </summary>
    Private dteExpirationDate As Date
    Private sExpiryAlert As String
    Private sLicenseRequiredAlert As String

    'Loading from a project
    Public Property DisplayText() As String
        Get
            Return sDisplayText
        End Get
        Set(ByVal value As String)
            sDisplayText = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal value As String)
            sName = value
        End Set
    End Property


    Public Property HasUI() As Boolean
        Get
            Return bHasUI
        End Get
        Set(ByVal value As Boolean)
            bHasUI = value
        End Set
    End Property

    'Saving in project file
    Public Property ProductKey() As String
        Get
            Return sProductKey
        End Get
        Set(ByVal value As String)
            sProductKey = value
        End Set
    End Property
    Public Property PurchaseDate() As Date
        Get
            Return dtePurchaseDate
        End Get
        Set(ByVal value As Date)
            dtePurchaseDate = value
        End Set
    End Property

    Public Property ExpirationDate() As Date
        Get
            Return dteExpirationDate
        End Get
        Set(ByVal value As Date)
            dteExpirationDate = value
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from LicenseTermDays, so a nonzero day count does not by itself mean the term
    ''' expires.
    ''' </summary>
    Public Property LicenseTermExpires() As Boolean
        Get
            Return bLicenseTermExpires
        End Get
        Set(ByVal value As Boolean)
            bLicenseTermExpires = value
        End Set
    End Property


    Public Property LicenseTermDays() As Integer
        Get
            Return iLicenseTermDays
        End Get
        Set(ByVal value As Integer)
            iLicenseTermDays = value
        End Set
    End Property

    Public Property IsExpired() As Boolean
        Get
            Return bIsExpired
        End Get
        Set(ByVal value As Boolean)
            bIsExpired = value
        End Set
    End Property


    Public Property ExpiryAlert() As String
        Get
            Return sExpiryAlert
        End Get
        Set(ByVal value As String)
            sExpiryAlert = value
        End Set
    End Property

    Public Property LicenseRequiredAlert() As String
        Get
            Return sLicenseRequiredAlert
        End Get
        Set(ByVal value As String)
            sLicenseRequiredAlert = value
        End Set
    End Property
End Class
