Option Compare Text
Option Explicit On 
Option Strict On

''' <summary>
''' Holds one AggReportScale per exported score column, each created up front so AddScore can be
''' called without setup.
''' </summary>
Public Class AggReportTabledDataGroup

    ''' <summary>
    ''' The ten score fields and the medical expenditure field follow one pattern. Each is built by
    ''' its own declaration when the group is constructed, and each is reached only through its
    ''' matching property, so no two columns share a field.
    ''' </summary>
    Private _PCSReportScale As New AggReportScale
    Private _MCSReportScale As New AggReportScale
    Private _PFReportScale As New AggReportScale
    Private _RPReportScale As New AggReportScale
    Private _BPReportScale As New AggReportScale
    Private _GHReportScale As New AggReportScale
    Private _VTReportScale As New AggReportScale
    Private _SFReportScale As New AggReportScale
    Private _REReportScale As New AggReportScale
    Private _MHReportScale As New AggReportScale
    ''' <summary>
    ''' Medical expenditure is averaged the same way as the scores.
    ''' </summary>
    Private _MedicalExpenditureReportScale As New AggReportScale


    ''' <summary>
    ''' Each setter replaces the whole scale, so any scores already added to the old instance are no
    ''' longer reported.
    ''' </summary>
    Public Property PCSReportScale As AggReportScale
        Get
            ' The getter returns the stored field directly and creates nothing here, so the value
            ' seen is whatever the declaration or the last set left.
            Return _PCSReportScale
        End Get
        Set(ByVal Value As AggReportScale)
            ' The setter stores the value as given with no check, so assigning Nothing leaves this
            ' column holding Nothing until it is set again.
            _PCSReportScale = Value
        End Set
    End Property


    ''' <summary>
    ''' This follows the same pattern as PCSReportScale: one backing field, read and replaced only
    ''' through this property.
    ''' </summary>
    Public Property MCSReportScale As AggReportScale
        Get
            Return _MCSReportScale
        End Get
        Set(ByVal Value As AggReportScale)
            _MCSReportScale = Value
        End Set
    End Property

    Public Property PFReportScale As AggReportScale
        Get
            Return _PFReportScale
        End Get
        Set(ByVal Value As AggReportScale)
            _PFReportScale = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing this scale changes only its own field and does not touch any other column's field.
    ''' </summary>
    Public Property RPReportScale As AggReportScale
        Get
            Return _RPReportScale
        End Get
        Set(ByVal Value As AggReportScale)
            _RPReportScale = Value
        End Set
    End Property

    Public Property BPReportScale As AggReportScale
        Get
            Return _BPReportScale
        End Get
        Set(ByVal Value As AggReportScale)
            _BPReportScale = Value
        End Set
    End Property

    Public Property GHReportScale As AggReportScale
        Get
            Return _GHReportScale
        End Get
        Set(ByVal Value As AggReportScale)
            _GHReportScale = Value
        End Set
    End Property

    Public Property VTReportScale As AggReportScale
        Get
            Return _VTReportScale
        End Get
        Set(ByVal Value As AggReportScale)
            _VTReportScale = Value
        End Set
    End Property

    Public Property SFReportScale As AggReportScale
        Get
            Return _SFReportScale
        End Get
        Set(ByVal Value As AggReportScale)
            _SFReportScale = Value
        End Set
    End Property

    Public Property REReportScale As AggReportScale
        Get
            Return _REReportScale
        End Get
        Set(ByVal Value As AggReportScale)
            _REReportScale = Value
        End Set
    End Property

    ''' <summary>
    ''' The last of the ten score columns; the group holds no list or count of them, so each column
    ''' is reached only by its own property.
    ''' </summary>
    Public Property MHReportScale As AggReportScale
        Get
            Return _MHReportScale
        End Get
        Set(ByVal Value As AggReportScale)
            _MHReportScale = Value
        End Set
    End Property

    ''' <summary>
    ''' This is kept apart from the ten score scales, so replacing it leaves every score column
    ''' untouched.
    ''' </summary>
    Public Property MedicalExpenditureReportScale As AggReportScale
        Get
            Return _MedicalExpenditureReportScale
        End Get
        Set(ByVal Value As AggReportScale)
            _MedicalExpenditureReportScale = Value
        End Set
    End Property

End Class
