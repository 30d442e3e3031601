''' <summary>
''' Base of the stop plug-ins. A stop keeps its unit (points, percent of price or ATRs), which price of
''' the entry bar it measures from (EntryCalcOption), whether it tests the close or the high/low, and
''' its parameters; ParameterValue(0) is the distance. CalculateExit works out the stop level from
''' those and the first bar after the entry, up to the bar the caller asks about, that reaches it; a
''' plug-in with its own rule overrides it.
''' </summary>
Public MustInherit Class CStopBase
    Inherits CPlottableBase

    ''' <summary>The index of each parameter of the stop: ePoints is its distance.</summary>
    Public Enum enuStopParameters
        ePoints = 0
    End Enum

    Private mnEntryCalcOption As INSStops.enuEntryCalcOptions = INSStops.enuEntryCalcOptions.enuUseEntry
    Private mnUnit As enuPriceUnit = enuPriceUnit.enuPriceUnitPoints
    Private mbUseClosePrice As Boolean
    Private mbActive As Boolean

    Public Overridable Property EntryCalcOption() As INSStops.enuEntryCalcOptions
        Get
            Return mnEntryCalcOption
        End Get
        Set(ByVal value As INSStops.enuEntryCalcOptions)
            mnEntryCalcOption = value
        End Set
    End Property

    Public Overridable Property Unit() As enuPriceUnit
        Get
            Return mnUnit
        End Get
        Set(ByVal value As enuPriceUnit)
            mnUnit = value
        End Set
    End Property

    Public Overridable Property UseClosePrice() As Boolean
        Get
            Return mbUseClosePrice
        End Get
        Set(ByVal value As Boolean)
            mbUseClosePrice = value
        End Set
    End Property

    ''' <summary>
    ''' The trade condition's StopAlwaysActive, which it sets before each CalculateExit: True to test
    ''' the stop from the entry bar on, False to let a stop that arms (a trailing stop, past its
    ''' threshold) wait until it is armed. The fixed stop of this base does not arm and ignores it.
    ''' </summary>
    Public Overridable Property Active() As Boolean
        Get
            Return mbActive
        End Get
        Set(ByVal value As Boolean)
            mbActive = value
        End Set
    End Property

    ''' <summary>True once the stop's rule is ready to run.</summary>
    Public Overridable ReadOnly Property Compiled() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>True for a stop loss (below a long entry), False for a profit stop (above it).</summary>
    Public Overridable ReadOnly Property StopLossType() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>The stop gives a price level.</summary>
    Public Overridable ReadOnly Property PriceBased() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>The stop needs the open positions to work out its level.</summary>
    Public Overridable ReadOnly Property PositionBased() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property AlwaysAbove() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property AlwaysBelow() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Works out the stop level for a trade entered on nEntryRec at fEntryPrice and the first later
    ''' bar whose low (high for a short; the close with UseClosePrice) reaches it. tExitInfo.nExitBar
    ''' comes in as the last bar to test and goes out as the bar that reached the level, with
    ''' nSigExit set; when none up to it has, both stay as they came in.
    ''' </summary>
    Public Overridable Sub CalculateExit(ByVal bLong As Boolean, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, _
                                         ByVal nEntryRec As Integer, ByVal fEntryPrice As Single, ByVal bFinal As Boolean, _
                                         ByVal anLongAdvisor() As Short, ByVal anShortAdvisor() As Short, _
                                         ByVal aoPositions() As CPositionInfo, ByRef tExitInfo As INSStops.TypeExitInfo)
        Dim fBase As Single
        Dim fOffset As Single
        Dim fLevel As Single
        Dim bBelow As Boolean
        Dim bReached As Boolean
        Dim nRec As Integer

        If oDP Is Nothing OrElse nEntryRec < 0 OrElse nEntryRec >= oDP.NumRec Then Exit Sub

        Select Case mnEntryCalcOption
            Case INSStops.enuEntryCalcOptions.enuUseClose
                fBase = oDP.Close(nEntryRec)
            Case INSStops.enuEntryCalcOptions.enuUseOpen
                fBase = oDP.Open(nEntryRec)
            Case INSStops.enuEntryCalcOptions.enuUseHighLow
                fBase = If(bLong, oDP.Low(nEntryRec), oDP.High(nEntryRec))
            Case Else
                fBase = fEntryPrice
        End Select

        Select Case mnUnit
            Case enuPriceUnit.enuPriceUnitPercent
                fOffset = fBase * ParameterValue(0) / 100
            Case enuPriceUnit.enuPriceUnitATR
                fOffset = oDP.ATR(nEntryRec) * ParameterValue(0)
            Case Else
                fOffset = ParameterValue(0)
        End Select

        ' A long's stop loss and a short's profit stop lie below the entry.
        bBelow = (bLong = StopLossType)
        fLevel = If(bBelow, fBase - fOffset, fBase + fOffset)

        tExitInfo.bActive = True
        tExitInfo.nActiveBar = nEntryRec
        tExitInfo.bDirection = bLong
        tExitInfo.fThreshold = fOffset
        If StopLossType Then
            tExitInfo.fCurrentLossLevel = fLevel
            tExitInfo.fNextLossLevel = fLevel
        Else
            tExitInfo.fCurrentProfitLevel = fLevel
            tExitInfo.fNextProfitLevel = fLevel
        End If

        For nRec = nEntryRec + 1 To Math.Min(tExitInfo.nExitBar, oDP.NumRec - 1)
            If bBelow Then
                bReached = (If(mbUseClosePrice, oDP.Close(nRec), oDP.Low(nRec)) <= fLevel)
            Else
                bReached = (If(mbUseClosePrice, oDP.Close(nRec), oDP.High(nRec)) >= fLevel)
            End If
            If bReached Then
                tExitInfo.nExitBar = nRec
                tExitInfo.nSigExit = If(StopLossType, enuStops.enuStopFixedLoss, enuStops.enuStopFixedProfit)
                Exit For
            End If
        Next nRec
    End Sub

End Class
