Option Compare Text

Imports Microsoft.VisualBasic

''' <summary>
''' One respondent's row for the group report. Every score starts at Double.MinValue, which marks it
''' as absent. AggReportDepressionScreen.AddScore skips a row while MCS or MH_NBS still holds that
''' value. A missing score must therefore stay at MinValue and not be stored as 0, or it would be
''' counted as a real score.
''' </summary>
Public Class AggReportRawData

#Region " Private Variables "

    ''' <summary>
    ''' Integer.MinValue stands for an age that was never set.
    ''' </summary>
    Private _Age As Integer = Integer.MinValue
    ''' <summary>
    ''' MakeReport trims and uppercases this before passing it to GetGender. A row whose gender
    ''' GetGender does not map to "M" or "F" is left out of every table.
    ''' </summary>
    Private _Gender As String = String.Empty
    Private _SystemUserID As String = String.Empty
    Private _SessionID As String = String.Empty
    Private _Timepoint As String = String.Empty
    ''' <summary>
    ''' The same MinValue sentinel applies to every score below. A stored 0 is a real score; for MCS
    ''' it falls at or under the at-risk cut-off of 42.
    ''' </summary>
    Private _PF_NBS As Double = Double.MinValue
    Private _RP_NBS As Double = Double.MinValue
    Private _BP_NBS As Double = Double.MinValue
    Private _GH_NBS As Double = Double.MinValue
    Private _VT_NBS As Double = Double.MinValue
    Private _SF_NBS As Double = Double.MinValue
    Private _RE_NBS As Double = Double.MinValue
    ''' <summary>
    ''' MH_NBS feeds both its own scale and the depression screen, where it is checked only for SF36
    ''' surveys.
    ''' </summary>
    Private _MH_NBS As Double = Double.MinValue
    Private _PCS As Double = Double.MinValue
    ''' <summary>
    ''' MCS feeds three tables: the MCS scale, the better/same/worse trend and the depression
    ''' screen.
    ''' </summary>
    Private _MCS As Double = Double.MinValue
    Private _MedicalExpenditure As Double = Double.MinValue

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets or sets the Age property.
    ''' </summary>
    Public Property Age() As Integer
        Get
            Return _Age
        End Get
        Set(ByVal value As Integer)
            _Age = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Gender property.
    ''' </summary>
    Public Property Gender() As String
        Get
            Return _Gender
        End Get
        Set(ByVal value As String)
            _Gender = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the SystemUserID property.
    ''' </summary>
    Public Property SystemUserID() As String
        Get
            Return _SystemUserID
        End Get
        Set(ByVal value As String)
            _SystemUserID = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the SessionID property.
    ''' </summary>
    Public Property SessionID() As String
        Get
            Return _SessionID
        End Get
        Set(ByVal value As String)
            _SessionID = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Timepoint property.
    ''' </summary>
    Public Property Timepoint() As String
        Get
            Return _Timepoint
        End Get
        Set(ByVal value As String)
            _Timepoint = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the PF_NBS property.
    ''' </summary>
    Public Property PF_NBS() As Double
        Get
            Return _PF_NBS
        End Get
        Set(ByVal value As Double)
            _PF_NBS = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the RP_NBS property.
    ''' </summary>
    Public Property RP_NBS() As Double
        Get
            Return _RP_NBS
        End Get
        Set(ByVal value As Double)
            _RP_NBS = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the BP_NBS property.
    ''' </summary>
    Public Property BP_NBS() As Double
        Get
            Return _BP_NBS
        End Get
        Set(ByVal value As Double)
            _BP_NBS = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the GH_NBS property.
    ''' </summary>
    Public Property GH_NBS() As Double
        Get
            Return _GH_NBS
        End Get
        Set(ByVal value As Double)
            _GH_NBS = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the VT_NBS property.
    ''' </summary>
    Public Property VT_NBS() As Double
        Get
            Return _VT_NBS
        End Get
        Set(ByVal value As Double)
            _VT_NBS = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the SF_NBS property.
    ''' </summary>
    Public Property SF_NBS() As Double
        Get
            Return _SF_NBS
        End Get
        Set(ByVal value As Double)
            _SF_NBS = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the RE_NBS property.
    ''' </summary>
    Public Property RE_NBS() As Double
        Get
            Return _RE_NBS
        End Get
        Set(ByVal value As Double)
            _RE_NBS = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the MH_NBS property.
    ''' </summary>
    Public Property MH_NBS() As Double
        Get
            Return _MH_NBS
        End Get
        Set(ByVal value As Double)
            _MH_NBS = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the PCS property.
    ''' </summary>
    Public Property PCS() As Double
        Get
            Return _PCS
        End Get
        Set(ByVal value As Double)
            _PCS = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the MCS property.
    ''' </summary>
    Public Property MCS() As Double
        Get
            Return _MCS
        End Get
        Set(ByVal value As Double)
            _MCS = value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the MedicalExpenditure property.
    ''' </summary>
    Public Property MedicalExpenditure() As Double
        Get
            Return _MedicalExpenditure
        End Get
        Set(ByVal value As Double)
            _MedicalExpenditure = value
        End Set
    End Property

#End Region

End Class
