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
    Public Overrides ReadOnly Property Compiled() As Boolean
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

    ''' <summary>True for a stop that gives a profit level (this base: one that is not a stop loss).</summary>
    Public Overridable ReadOnly Property ProfitLevelType() As Boolean
        Get
            Return Not StopLossType
        End Get
    End Property

    ''' <summary>Whether the stop works its level out from the entry as EntryCalcOption says (this base does).</summary>
    Public Overridable ReadOnly Property CalcOptionUsed() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>Whether the stop arms (Active, Threshold); this base's fixed stop does not.</summary>
    Public Overridable ReadOnly Property ActiveOptionUsed() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>The number of lines the stop draws: its level.</summary>
    Public Overridable ReadOnly Property NumLines() As Integer
        Get
            Return 1
        End Get
    End Property

    ''' <summary>Parameter nParam as a number (this base's parameters are numbers).</summary>
    Public Overridable ReadOnly Property ParameterFixedValue(ByVal nParam As Integer) As Single
        Get
            Return ParameterValue(nParam)
        End Get
    End Property

    ''' <summary>The distance from the entry at which an arming stop arms, in the stop's unit.</summary>
    Public Overridable Property Threshold() As Single

    ''' <summary>
    ''' Sets parameter 0 so that the stop's level for an entry of fEntry on nEntryRec is fLevel:
    ''' their distance in the stop's unit (points, percent of the entry, ATRs of the entry bar).
    ''' </summary>
    Public Overridable Sub CalculateParam(ByVal fEntry As Single, ByVal fLevel As Single, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, _
                                          ByVal nEntryRec As Integer, ByVal nLastRec As Integer, ByVal bLong As Boolean, ByVal aoPositions() As CPositionInfo)
        ParameterValue(0) = InUnit(Math.Abs(fEntry - fLevel), fEntry, oDP, nEntryRec)
    End Sub

    ''' <summary>Sets Threshold from a distance in points (fThreshold) for an entry of fEntry on nEntryRec.</summary>
    Public Overridable Sub CalculateThreshold(ByVal fEntry As Single, ByVal fThreshold As Single, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, _
                                              ByVal nEntryRec As Integer, ByVal nLastRec As Integer, ByVal bLong As Boolean, ByVal aoPositions() As CPositionInfo)
        Threshold = InUnit(Math.Abs(fThreshold), fEntry, oDP, nEntryRec)
    End Sub

    Private Function InUnit(ByVal fPoints As Single, ByVal fEntry As Single, ByVal oDP As CNSDPBase, ByVal nRec As Integer) As Single
        Select Case mnUnit
            Case enuPriceUnit.enuPriceUnitPercent
                If fEntry <> 0 Then Return fPoints * 100 / fEntry
            Case enuPriceUnit.enuPriceUnitATR
                If oDP IsNot Nothing AndAlso nRec >= 0 AndAlso nRec < oDP.NumRec AndAlso oDP.ATR(nRec) <> 0 Then Return fPoints / oDP.ATR(nRec)
        End Select
        Return fPoints
    End Function

    ''' <summary>Orders stops by name, then by their parameters' values.</summary>
    Public Overridable Function CompareTo(ByVal oStop As CStopBase) As Integer
        Dim nResult As Integer
        Dim nParam As Integer
        If oStop Is Nothing Then Return 1
        nResult = String.Compare(Name, oStop.Name, StringComparison.OrdinalIgnoreCase)
        If nResult <> 0 Then Return nResult
        nResult = NumParameters.CompareTo(oStop.NumParameters)
        If nResult <> 0 Then Return nResult
        For nParam = 0 To NumParameters - 1
            nResult = ParameterValue(nParam).CompareTo(oStop.ParameterValue(nParam))
            If nResult <> 0 Then Return nResult
        Next nParam
        Return 0
    End Function

    ''' <summary>
    ''' Draws the stop's level over the price bars for each entry in oSignals, from the entry's
    ''' record to the exit that follows it (or the last bar), in the stop's line colour, style and
    ''' width.
    ''' </summary>
    Public Overridable Sub Plot(ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, _
                                ByVal oSystemPlot As CSystemPlotBase, ByVal anLongScore() As Short, ByVal anShortScore() As Short)
        Dim nIndex As Integer
        Dim nNext As Integer
        Dim nEndRec As Integer
        Dim tSignal As CSignalsBase.TypeSignal
        Dim tExit As INSStops.TypeExitInfo
        Dim bLong As Boolean
        Dim fLevel As Single
        Dim afValues() As Single

        If oDP Is Nothing OrElse oSignals Is Nothing OrElse oSystemPlot Is Nothing OrElse oDP.NumRec <= 0 Then Exit Sub
        For nIndex = 0 To oSignals.SignalCount - 1
            tSignal = oSignals.SignalAt(nIndex)
            If (tSignal.nSignal And (enuSignals.enuSignalsLong Or enuSignals.enuSignalsShort)) = 0 Then Continue For
            If tSignal.nRec < 0 OrElse tSignal.nRec >= oDP.NumRec Then Continue For
            bLong = (tSignal.nSignal And enuSignals.enuSignalsLong) <> 0
            nEndRec = oDP.NumRec - 1
            For nNext = nIndex + 1 To oSignals.SignalCount - 1
                If (oSignals.SignalAt(nNext).nSignal And enuSignals.enuSignalsExit) <> 0 Then
                    nEndRec = Math.Min(nEndRec, Math.Max(tSignal.nRec, oSignals.SignalAt(nNext).nRec))
                    Exit For
                End If
            Next nNext
            tExit = Nothing
            tExit.nExitBar = nEndRec
            CalculateExit(bLong, oDP, oIndicators, tSignal.nRec, tSignal.fPrice, True, anLongScore, anShortScore, tSignal.aoPositions, tExit)
            fLevel = If(StopLossType, tExit.fCurrentLossLevel, tExit.fCurrentProfitLevel)
            ReDim afValues(nEndRec - tSignal.nRec)
            For nNext = 0 To afValues.Length - 1
                afValues(nNext) = fLevel
            Next nNext
            oSystemPlot.PlotPriceIndicator(tSignal.nRec, nEndRec, afValues, System.Drawing.ColorTranslator.ToWin32(LineColor(0)), LineStyle(0), LineWidth(0))
        Next nIndex
    End Sub

End Class
