Imports DravoNo

''' <summary>
''' The loaded profile as this library reads it (modGlobals.goProfile): its mode (end-of-day,
''' real-time or test) and its market date, which is fixed when the profile replays a past day.
''' </summary>
Public Class CProfile

    Private mnProfileMode As enuProfileMode = enuProfileMode.enuEOD
    Private mdMarketDate As Date
    Private mbFixedMarketDate As Boolean

    Public Property ProfileMode() As enuProfileMode
        Get
            Return mnProfileMode
        End Get
        Set(ByVal value As enuProfileMode)
            mnProfileMode = value
        End Set
    End Property

    Public ReadOnly Property IsEODProfile() As Boolean
        Get
            Return mnProfileMode = enuProfileMode.enuEOD
        End Get
    End Property

    Public Property MarketDate() As Date
        Get
            Return mdMarketDate
        End Get
        Set(ByVal value As Date)
            mdMarketDate = value
        End Set
    End Property

    Public Property FixedMarketDate() As Boolean
        Get
            Return mbFixedMarketDate
        End Get
        Set(ByVal value As Boolean)
            mbFixedMarketDate = value
        End Set
    End Property

    ''' <summary>The default trade period for bars of a periodicity and compression.</summary>
    Public Shared Function GetDefaultTP(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CTradePeriod
        Return New CTradePeriod(nPeriodicity, nCompression)
    End Function

    ''' <summary>Places a moment on the bars of one period.</summary>
    Public Class CTradePeriod

        Private ReadOnly mnPeriodicity As enuPeriodicity
        Private ReadOnly mnCompression As Short

        Friend Sub New(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
            mnPeriodicity = nPeriodicity
            mnCompression = nCompression
        End Sub

        ''' <summary>
        ''' The start of the bar that holds dDate: for minute bars the start of its
        ''' compression-minute slot of the day; other bars keep the moment as it is.
        ''' </summary>
        Public Function MakeTradeDate(ByVal dDate As Date) As Date
            If mnPeriodicity = enuPeriodicity.enuPeriodMinutes AndAlso mnCompression > 0 Then
                Dim nMinutes As Integer = CInt(Math.Floor(dDate.TimeOfDay.TotalMinutes))
                Return dDate.Date.AddMinutes(nMinutes - (nMinutes Mod mnCompression))
            End If
            Return dDate
        End Function

    End Class

End Class
