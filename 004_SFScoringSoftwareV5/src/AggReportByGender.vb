' Aggregates the rows in oAggReport.RawData into two parallel sets of report objects, one for male
' and one for female respondents. Each set holds ten AggReportScale aggregators, two
' AggReportBetterSameWorse aggregators fed the PCS and MCS scores, and one
' AggReportDepressionScreen. MakeReport must run before the properties return filled objects. It
' first loads each aggregator with its scale code and gender, then walks the raw rows once and
' sends each row to the male or female set according to its gender. Option Compare Text makes the
' string matches below case-insensitive.
Option Compare Text

Imports Microsoft.VisualBasic

Public Class AggReportByGender

#Region " Private Variables "

    ''' <summary>
    ''' Every aggregator is created here with New, so MakeReport can run without any setter having
    ''' been called. A setter replaces the instance that MakeReport will load and fill, and
    ''' assigning Nothing to any of them makes MakeReport throw a NullReferenceException.
    ''' </summary>
    Private _PCSReportScaleMale As New AggReportScale
    Private _MCSReportScaleMale As New AggReportScale
    Private _PFReportScaleMale As New AggReportScale
    Private _RPReportScaleMale As New AggReportScale
    Private _BPReportScaleMale As New AggReportScale
    Private _GHReportScaleMale As New AggReportScale
    Private _VTReportScaleMale As New AggReportScale
    Private _SFReportScaleMale As New AggReportScale
    Private _REReportScaleMale As New AggReportScale
    Private _MHReportScaleMale As New AggReportScale
    Private _PCSReportBetterSameWorseMale As New AggReportBetterSameWorse
    Private _MCSReportBetterSameWorseMale As New AggReportBetterSameWorse
    Private _DepressionScreenMale As New AggReportDepressionScreen
    ''' <summary>
    ''' The female fields mirror the male ones one for one. Adding a scale means adding it to both
    ''' field groups, both property groups and both halves of MakeReport, or the two genders'
    ''' reports will no longer line up.
    ''' </summary>
    Private _PCSReportScaleFemale As New AggReportScale
    Private _MCSReportScaleFemale As New AggReportScale
    Private _PFReportScaleFemale As New AggReportScale
    Private _RPReportScaleFemale As New AggReportScale
    Private _BPReportScaleFemale As New AggReportScale
    Private _GHReportScaleFemale As New AggReportScale
    Private _VTReportScaleFemale As New AggReportScale
    Private _SFReportScaleFemale As New AggReportScale
    Private _REReportScaleFemale As New AggReportScale
    Private _MHReportScaleFemale As New AggReportScale
    Private _PCSReportBetterSameWorseFemale As New AggReportBetterSameWorse
    Private _MCSReportBetterSameWorseFemale As New AggReportBetterSameWorse
    Private _DepressionScreenFemale As New AggReportDepressionScreen

#End Region

#Region " Public Property Calls "

    ''' <summary>
    ''' The properties hand out the live aggregator instances, so callers get the same objects
    ''' MakeReport fills. Reading them before MakeReport yields aggregators that have not been
    ''' loaded or fed.
    ''' </summary>
    Public Property PCSReportScaleMale() As AggReportScale
        Get
            Return _PCSReportScaleMale
        End Get
        Set(ByVal Value As AggReportScale)
            _PCSReportScaleMale = Value
        End Set
    End Property

    Public Property MCSReportScaleMale() As AggReportScale
        Get
            Return _MCSReportScaleMale
        End Get
        Set(ByVal Value As AggReportScale)
            _MCSReportScaleMale = Value
        End Set
    End Property

    Public Property PFReportScaleMale() As AggReportScale
        Get
            Return _PFReportScaleMale
        End Get
        Set(ByVal Value As AggReportScale)
            _PFReportScaleMale = Value
        End Set
    End Property

    Public Property RPReportScaleMale() As AggReportScale
        Get
            Return _RPReportScaleMale
        End Get
        Set(ByVal Value As AggReportScale)
            _RPReportScaleMale = Value
        End Set
    End Property

    Public Property BPReportScaleMale() As AggReportScale
        Get
            Return _BPReportScaleMale
        End Get
        Set(ByVal Value As AggReportScale)
            _BPReportScaleMale = Value
        End Set
    End Property

    Public Property GHReportScaleMale() As AggReportScale
        Get
            Return _GHReportScaleMale
        End Get
        Set(ByVal Value As AggReportScale)
            _GHReportScaleMale = Value
        End Set
    End Property

    Public Property VTReportScaleMale() As AggReportScale
        Get
            Return _VTReportScaleMale
        End Get
        Set(ByVal Value As AggReportScale)
            _VTReportScaleMale = Value
        End Set
    End Property

    Public Property SFReportScaleMale() As AggReportScale
        Get
            Return _SFReportScaleMale
        End Get
        Set(ByVal Value As AggReportScale)
            _SFReportScaleMale = Value
        End Set
    End Property

    Public Property REReportScaleMale() As AggReportScale
        Get
            Return _REReportScaleMale
        End Get
        Set(ByVal Value As AggReportScale)
            _REReportScaleMale = Value
        End Set
    End Property

    Public Property MHReportScaleMale() As AggReportScale
        Get
            Return _MHReportScaleMale
        End Get
        Set(ByVal Value As AggReportScale)
            _MHReportScaleMale = Value
        End Set
    End Property

    Public Property PCSReportBetterSameWorseMale() As AggReportBetterSameWorse
        Get
            Return _PCSReportBetterSameWorseMale
        End Get
        Set(ByVal Value As AggReportBetterSameWorse)
            _PCSReportBetterSameWorseMale = Value
        End Set
    End Property

    Public Property MCSReportBetterSameWorseMale() As AggReportBetterSameWorse
        Get
            Return _MCSReportBetterSameWorseMale
        End Get
        Set(ByVal Value As AggReportBetterSameWorse)
            _MCSReportBetterSameWorseMale = Value
        End Set
    End Property

    Public Property DepressionScreenMale() As AggReportDepressionScreen
        Get
            Return _DepressionScreenMale
        End Get
        Set(ByVal Value As AggReportDepressionScreen)
            _DepressionScreenMale = Value
        End Set
    End Property


    Public Property PCSReportScaleFemale() As AggReportScale
        Get
            Return _PCSReportScaleFemale
        End Get
        Set(ByVal Value As AggReportScale)
            _PCSReportScaleFemale = Value
        End Set
    End Property

    Public Property MCSReportScaleFemale() As AggReportScale
        Get
            Return _MCSReportScaleFemale
        End Get
        Set(ByVal Value As AggReportScale)
            _MCSReportScaleFemale = Value
        End Set
    End Property

    Public Property PFReportScaleFemale() As AggReportScale
        Get
            Return _PFReportScaleFemale
        End Get
        Set(ByVal Value As AggReportScale)
            _PFReportScaleFemale = Value
        End Set
    End Property

    Public Property RPReportScaleFemale() As AggReportScale
        Get
            Return _RPReportScaleFemale
        End Get
        Set(ByVal Value As AggReportScale)
            _RPReportScaleFemale = Value
        End Set
    End Property

    Public Property BPReportScaleFemale() As AggReportScale
        Get
            Return _BPReportScaleFemale
        End Get
        Set(ByVal Value As AggReportScale)
            _BPReportScaleFemale = Value
        End Set
    End Property

    Public Property GHReportScaleFemale() As AggReportScale
        Get
            Return _GHReportScaleFemale
        End Get
        Set(ByVal Value As AggReportScale)
            _GHReportScaleFemale = Value
        End Set
    End Property

    Public Property VTReportScaleFemale() As AggReportScale
        Get
            Return _VTReportScaleFemale
        End Get
        Set(ByVal Value As AggReportScale)
            _VTReportScaleFemale = Value
        End Set
    End Property

    Public Property SFReportScaleFemale() As AggReportScale
        Get
            Return _SFReportScaleFemale
        End Get
        Set(ByVal Value As AggReportScale)
            _SFReportScaleFemale = Value
        End Set
    End Property

    Public Property REReportScaleFemale() As AggReportScale
        Get
            Return _REReportScaleFemale
        End Get
        Set(ByVal Value As AggReportScale)
            _REReportScaleFemale = Value
        End Set
    End Property

    Public Property MHReportScaleFemale() As AggReportScale
        Get
            Return _MHReportScaleFemale
        End Get
        Set(ByVal Value As AggReportScale)
            _MHReportScaleFemale = Value
        End Set
    End Property

    Public Property PCSReportBetterSameWorseFemale() As AggReportBetterSameWorse
        Get
            Return _PCSReportBetterSameWorseFemale
        End Get
        Set(ByVal Value As AggReportBetterSameWorse)
            _PCSReportBetterSameWorseFemale = Value
        End Set
    End Property

    Public Property MCSReportBetterSameWorseFemale() As AggReportBetterSameWorse
        Get
            Return _MCSReportBetterSameWorseFemale
        End Get
        Set(ByVal Value As AggReportBetterSameWorse)
            _MCSReportBetterSameWorseFemale = Value
        End Set
    End Property

    Public Property DepressionScreenFemale() As AggReportDepressionScreen
        Get
            Return _DepressionScreenFemale
        End Get
        Set(ByVal Value As AggReportDepressionScreen)
            _DepressionScreenFemale = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs in two phases that must stay in this order: first each aggregator gets its scale code
    ''' and gender through LoadScale or LoadNorms, then each raw row is added. Nothing here clears
    ''' earlier totals, and LoadNorms does not reset the depression screen counts. A second call on
    ''' the same instance therefore counts every row again in the depression screens.
    ''' </summary>
    Public Sub MakeReport()

        '****Make SF36 Scales****
        _PCSReportScaleMale.LoadScale("PCS", "Male")
        _MCSReportScaleMale.LoadScale("MCS", "Male")
        _PFReportScaleMale.LoadScale("PF", "Male")
        _RPReportScaleMale.LoadScale("RP", "Male")
        _BPReportScaleMale.LoadScale("BP", "Male")
        _GHReportScaleMale.LoadScale("GH", "Male")
        _VTReportScaleMale.LoadScale("VT", "Male")
        _SFReportScaleMale.LoadScale("SF", "Male")
        _REReportScaleMale.LoadScale("RE", "Male")
        _MHReportScaleMale.LoadScale("MH", "Male")

        '****Make MCS/PCS better, same worse scales****
        _PCSReportBetterSameWorseMale.LoadScale("PCS", "Male")
        ' The same PCS and MCS values later feed both the plain scale aggregators and these
        ' better/same/worse aggregators, so each is loaded under the matching scale code.
        _MCSReportBetterSameWorseMale.LoadScale("MCS", "Male")

        '****Make depression screen table****
        _DepressionScreenMale.LoadNorms("Male")

        '****Make SF36 Scales****
        _PCSReportScaleFemale.LoadScale("PCS", "Female")
        ' The female block mirrors the male block with the gender string "Female". For the
        ' depression screen this string becomes the Item value in an XPath query, which matches
        ' exactly regardless of Option Compare Text.
        _MCSReportScaleFemale.LoadScale("MCS", "Female")
        _PFReportScaleFemale.LoadScale("PF", "Female")
        _RPReportScaleFemale.LoadScale("RP", "Female")
        _BPReportScaleFemale.LoadScale("BP", "Female")
        _GHReportScaleFemale.LoadScale("GH", "Female")
        _VTReportScaleFemale.LoadScale("VT", "Female")
        _SFReportScaleFemale.LoadScale("SF", "Female")
        _REReportScaleFemale.LoadScale("RE", "Female")
        _MHReportScaleFemale.LoadScale("MH", "Female")

        '****Make MCS/PCS better, same worse scales****
        _PCSReportBetterSameWorseFemale.LoadScale("PCS", "Female")
        _MCSReportBetterSameWorseFemale.LoadScale("MCS", "Female")

        '****Make depression screen table****
        _DepressionScreenFemale.LoadNorms("Female")

        ' Before any row is read, both depression screens have loaded their norms. LoadNorms
        ' throws if the lookup file has no entry for the current scoring module or gender, so a
        ' bad lookup stops the report before any row is counted.
        Dim oAggReportRawData As AggReportRawData
        For Each oAggReportRawData In oAggReport.RawData

            ' The gender text is upper-cased and trimmed before GetGender maps it. Only results
            ' equal to "M" or "F" (case-insensitive under Option Compare Text) are counted. A row
            ' with any other result is left out of every aggregator, including the depression
            ' screen sample sizes.
            Select Case GetGender(Trim(UCase(oAggReportRawData.Gender)))
                Case "M"
                    ' PCS and MCS go in as stored, while the eight subscales use the _NBS fields.
                    ' Unset fields keep AggReportRawData's default of Double.MinValue and are
                    ' passed on unchanged, leaving each aggregator to deal with them.
                    _PCSReportScaleMale.AddScore(oAggReportRawData.PCS)
                    _MCSReportScaleMale.AddScore(oAggReportRawData.MCS)
                    _PFReportScaleMale.AddScore(oAggReportRawData.PF_NBS)
                    _RPReportScaleMale.AddScore(oAggReportRawData.RP_NBS)
                    _BPReportScaleMale.AddScore(oAggReportRawData.BP_NBS)
                    _GHReportScaleMale.AddScore(oAggReportRawData.GH_NBS)
                    _VTReportScaleMale.AddScore(oAggReportRawData.VT_NBS)
                    _SFReportScaleMale.AddScore(oAggReportRawData.SF_NBS)
                    _REReportScaleMale.AddScore(oAggReportRawData.RE_NBS)
                    _MHReportScaleMale.AddScore(oAggReportRawData.MH_NBS)
                    _PCSReportBetterSameWorseMale.AddScore(oAggReportRawData.PCS)
                    _MCSReportBetterSameWorseMale.AddScore(oAggReportRawData.MCS)
                    ' The depression screen takes MCS and MH_NBS together and counts the row only
                    ' when both are set. A row missing either value adds nothing to the screen,
                    ' even though it is still passed to the other aggregators.
                    _DepressionScreenMale.AddScore(oAggReportRawData.MCS, oAggReportRawData.MH_NBS)
                Case "F"
                    _PCSReportScaleFemale.AddScore(oAggReportRawData.PCS)
                    _MCSReportScaleFemale.AddScore(oAggReportRawData.MCS)
                    _PFReportScaleFemale.AddScore(oAggReportRawData.PF_NBS)
                    _RPReportScaleFemale.AddScore(oAggReportRawData.RP_NBS)
                    _BPReportScaleFemale.AddScore(oAggReportRawData.BP_NBS)
                    _GHReportScaleFemale.AddScore(oAggReportRawData.GH_NBS)
                    _VTReportScaleFemale.AddScore(oAggReportRawData.VT_NBS)
                    _SFReportScaleFemale.AddScore(oAggReportRawData.SF_NBS)
                    _REReportScaleFemale.AddScore(oAggReportRawData.RE_NBS)
                    _MHReportScaleFemale.AddScore(oAggReportRawData.MH_NBS)
                    _PCSReportBetterSameWorseFemale.AddScore(oAggReportRawData.PCS)
                    _MCSReportBetterSameWorseFemale.AddScore(oAggReportRawData.MCS)
                    ' As in the male branch, the depression screen decides at-risk status inside
                    ' AddScore. For example, a row with MCS 45 and MH_NBS 35 counts as at risk
                    ' only when oAggReport.BaseSurveyType is SF36.
                    _DepressionScreenFemale.AddScore(oAggReportRawData.MCS, oAggReportRawData.MH_NBS)
            End Select

        Next

    End Sub

#End Region

End Class
