Imports DravoNo

''' <summary>
''' A bar period: periodicity and compression (e.g. 5-minute, daily), with the base period that
''' it is built from. A new CPeriod is invalid (enuPeriodInvalid) until initialized.
''' </summary>
Public Class CPeriod
    Implements IComparable(Of CPeriod)
    Implements IPeriod

    ''' <summary>
    ''' Stays enuPeriodInvalid if only the parameterless constructor runs; Initialize or the
    ''' two-argument constructor sets it, and until then Compression is 0.
    ''' </summary>
    Private mnPeriodicity As enuPeriodicity = enuPeriodicity.enuPeriodInvalid
    Private mnCompression As Short
    ''' <summary>
    ''' The period the bars are built from; Calculated compares it with the period itself to tell
    ''' whether the bars are derived.
    ''' </summary>
    Private mnBasePeriodicity As enuPeriodicity = enuPeriodicity.enuPeriodInvalid
    Private mnBaseCompression As Short
    Private msDescription As String = String.Empty
    Private msDescriptionTL As String = String.Empty
    Private msShortDescription As String = String.Empty
    Private msShortDescriptionTL As String = String.Empty
    Private msXShortDescription As String = String.Empty
    Private msXShortDescriptionTL As String = String.Empty
    ''' <summary>
    ''' Kept as given: this class neither reads nor bounds it, so the caller decides what zero or a
    ''' negative count means.
    ''' </summary>
    Private mnNumBarsToLoad As Integer

    ''' <summary>
    ''' Leaves an invalid period with compression 0 and an invalid base until Initialize is called.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        ' Makes the period its own base, so Calculated is False; for example, New
        ' CPeriod(enuPeriodMinutes, 5) gets a 5-minute base as well.
        Initialize(nPeriodicity, nCompression, nPeriodicity, nCompression)
    End Sub

    ''' <summary>
    ''' Sets all four values without checking them; calling it again replaces the period and base
    ''' but leaves the descriptions and NumBarsToLoad as they were.
    ''' </summary>
    Public Sub Initialize(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nBasePeriodicity As enuPeriodicity, ByVal nBaseCompression As Short)
        mnPeriodicity = nPeriodicity
        mnCompression = nCompression
        mnBasePeriodicity = nBasePeriodicity
        mnBaseCompression = nBaseCompression
    End Sub

    Public ReadOnly Property Periodicity() As enuPeriodicity Implements IPeriod.Periodicity
        Get
            Return mnPeriodicity
        End Get
    End Property

    Public ReadOnly Property Compression() As Short Implements IPeriod.Compression
        Get
            Return mnCompression
        End Get
    End Property

    Public ReadOnly Property BasePeriodicity() As enuPeriodicity Implements IPeriod.BasePeriodicity
        Get
            Return mnBasePeriodicity
        End Get
    End Property

    Public ReadOnly Property BaseCompression() As Short Implements IPeriod.BaseCompression
        Get
            Return mnBaseCompression
        End Get
    End Property

    Public ReadOnly Property TimeBased() As Boolean Implements IPeriod.TimeBased
        Get
            ' An uninitialized period counts as time-based here, because IsNonTimeBased returns
            ' False for enuPeriodInvalid.
            Return Not IsNonTimeBased(mnPeriodicity)
        End Get
    End Property

    Public ReadOnly Property Intraday() As Boolean Implements IPeriod.Intraday
        Get
            ' Only ticks and minutes give True, so daily and longer periods, and an invalid one,
            ' are not intraday.
            Return IsIntradayPeriodicity(mnPeriodicity)
        End Get
    End Property

    ''' <summary>No parameters: the period is fully given by periodicity and compression.</summary>
    Public ReadOnly Property Parameters() As String Implements IPeriod.Parameters
        Get
            Return String.Empty
        End Get
    End Property

    ''' <summary>True when the bars are built from another (base) period.</summary>
    Public ReadOnly Property Calculated() As Boolean Implements IPeriod.Calculated
        Get
            ' A difference in either part is enough: 15-minute bars on a 5-minute base differ only
            ' in compression and give True, while 5-minute bars on a 5-minute base give False.
            Return mnPeriodicity <> mnBasePeriodicity OrElse mnCompression <> mnBaseCompression
        End Get
    End Property

    Public Property Description() As String Implements IPeriod.Description
        Get
            Return msDescription
        End Get
        Set(ByVal value As String)
            msDescription = value
        End Set
    End Property

    Public Property DescriptionTL() As String Implements IPeriod.DescriptionTL
        Get
            Return msDescriptionTL
        End Get
        Set(ByVal value As String)
            msDescriptionTL = value
        End Set
    End Property

    Public Property ShortDescription() As String Implements IPeriod.ShortDescription
        Get
            Return msShortDescription
        End Get
        Set(ByVal value As String)
            msShortDescription = value
        End Set
    End Property

    Public Property ShortDescriptionTL() As String Implements IPeriod.ShortDescriptionTL
        Get
            Return msShortDescriptionTL
        End Get
        Set(ByVal value As String)
            msShortDescriptionTL = value
        End Set
    End Property

    Public Property XShortDescription() As String Implements IPeriod.XShortDescription
        Get
            Return msXShortDescription
        End Get
        Set(ByVal value As String)
            msXShortDescription = value
        End Set
    End Property

    Public Property XShortDescriptionTL() As String Implements IPeriod.XShortDescriptionTL
        Get
            Return msXShortDescriptionTL
        End Get
        Set(ByVal value As String)
            msXShortDescriptionTL = value
        End Set
    End Property

    Public Property NumBarsToLoad() As Integer Implements IPeriod.NumBarsToLoad
        Get
            Return mnNumBarsToLoad
        End Get
        Set(ByVal value As Integer)
            mnNumBarsToLoad = value
        End Set
    End Property

    ''' <summary>Shorter periods first: by periodicity (ticks, minutes, daily … yearly), then compression.</summary>
    Public Function CompareTo(ByVal oOther As CPeriod) As Integer Implements IComparable(Of CPeriod).CompareTo
        ' Orders by the numeric value of enuPeriodicity first, so 60-minute sorts before 1-day
        ' whatever the compressions. Base period and descriptions are ignored, so two periods on
        ' different bases can compare as 0. Passing Nothing throws when Periodicity is read.
        If mnPeriodicity <> oOther.Periodicity Then Return mnPeriodicity.CompareTo(oOther.Periodicity)
        ' Same periodicity: compressions decide, so 5-minute comes before 15-minute.
        Return mnCompression.CompareTo(oOther.Compression)
    End Function

    ''' <summary>Range, volume, Renko, Kagi, point-and-figure … bars: not built on time.</summary>
    Public Shared Function IsNonTimeBased(ByVal nPeriodicity As enuPeriodicity) As Boolean
        ' Depends on the enum order: every value numbered below enuPeriodTicks counts as
        ' non-time-based, except enuPeriodInvalid, which is excluded by name.
        Return nPeriodicity < enuPeriodicity.enuPeriodTicks AndAlso nPeriodicity <> enuPeriodicity.enuPeriodInvalid
    End Function

    Public Shared Function IsIntradayPeriodicity(ByVal nPeriodicity As enuPeriodicity) As Boolean
        ' Everything else, including non-time-based and invalid periodicities, returns False.
        Return nPeriodicity = enuPeriodicity.enuPeriodTicks OrElse nPeriodicity = enuPeriodicity.enuPeriodMinutes
    End Function

End Class
