Imports DravoNo

''' <summary>
''' A bar period: periodicity and compression (e.g. 5-minute, daily), with the base period that
''' it is built from. A new CPeriod is invalid (enuPeriodInvalid) until initialized.
''' </summary>
Public Class CPeriod
    Implements IComparable(Of CPeriod)

    Private mnPeriodicity As enuPeriodicity = enuPeriodicity.enuPeriodInvalid
    Private mnCompression As Short
    Private mnBasePeriodicity As enuPeriodicity = enuPeriodicity.enuPeriodInvalid
    Private mnBaseCompression As Short

    Public Sub New()
    End Sub

    Public Sub New(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        Initialize(nPeriodicity, nCompression, nPeriodicity, nCompression)
    End Sub

    Public Sub Initialize(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nBasePeriodicity As enuPeriodicity, ByVal nBaseCompression As Short)
        mnPeriodicity = nPeriodicity
        mnCompression = nCompression
        mnBasePeriodicity = nBasePeriodicity
        mnBaseCompression = nBaseCompression
    End Sub

    Public ReadOnly Property Periodicity() As enuPeriodicity
        Get
            Return mnPeriodicity
        End Get
    End Property

    Public ReadOnly Property Compression() As Short
        Get
            Return mnCompression
        End Get
    End Property

    Public ReadOnly Property BasePeriodicity() As enuPeriodicity
        Get
            Return mnBasePeriodicity
        End Get
    End Property

    Public ReadOnly Property BaseCompression() As Short
        Get
            Return mnBaseCompression
        End Get
    End Property

    Public ReadOnly Property TimeBased() As Boolean
        Get
            Return Not IsNonTimeBased(mnPeriodicity)
        End Get
    End Property

    Public ReadOnly Property Intraday() As Boolean
        Get
            Return IsIntradayPeriodicity(mnPeriodicity)
        End Get
    End Property

    ''' <summary>Shorter periods first: by periodicity (ticks, minutes, daily … yearly), then compression.</summary>
    Public Function CompareTo(ByVal oOther As CPeriod) As Integer Implements IComparable(Of CPeriod).CompareTo
        If mnPeriodicity <> oOther.Periodicity Then Return mnPeriodicity.CompareTo(oOther.Periodicity)
        Return mnCompression.CompareTo(oOther.Compression)
    End Function

    ''' <summary>Range, volume, Renko, Kagi, point-and-figure … bars: not built on time.</summary>
    Public Shared Function IsNonTimeBased(ByVal nPeriodicity As enuPeriodicity) As Boolean
        Return nPeriodicity < enuPeriodicity.enuPeriodTicks AndAlso nPeriodicity <> enuPeriodicity.enuPeriodInvalid
    End Function

    Public Shared Function IsIntradayPeriodicity(ByVal nPeriodicity As enuPeriodicity) As Boolean
        Return nPeriodicity = enuPeriodicity.enuPeriodTicks OrElse nPeriodicity = enuPeriodicity.enuPeriodMinutes
    End Function

End Class
