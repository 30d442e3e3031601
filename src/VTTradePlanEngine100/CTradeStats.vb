''' <summary>
''' What a set of positions (stock legs and option legs) is worth: at entry, on a bar, or at a price
''' and date with the option model; the margin they take and the cost of their bid/ask spreads.
''' Option legs are valued with the model of modOptionsUtils at their implied volatility.
''' </summary>
Friend Class CTradeStats

    ''' <summary>The legs at their entry prices.</summary>
    Friend Shared Function PositionValueAtEntry(ByVal colPositions As List(Of CPositionInfo)) As Double
        Dim dValue As Double
        If colPositions Is Nothing Then Return 0
        For Each oPosition As CPositionInfo In colPositions
            dValue += oPosition.Quantity * oPosition.EntryPrice
        Next
        Return dValue
    End Function

    ''' <summary>The legs on bar nRec of the underlying's series: stock at the close, options at the model value there.</summary>
    Friend Shared Function PositionValue(ByVal colPositions As List(Of CPositionInfo), ByVal oDP As CNSDPBase, ByVal nRec As Integer) As Double
        Dim dValue As Double
        If colPositions Is Nothing OrElse oDP Is Nothing OrElse nRec < 0 OrElse nRec >= oDP.NumRec Then Return 0
        For Each oPosition As CPositionInfo In colPositions
            dValue += oPosition.Quantity * LegValue(oPosition, oDP.Close(nRec), oDP.Date(nRec), IVOf(oPosition, nRec), InterestOf(oPosition, nRec))
        Next
        Return dValue
    End Function

    ''' <summary>
    ''' The legs with the underlying at fPrice on dDate: options at the model value with the implied
    ''' volatility of the entry bar, raised by fIVMultiplier (a fraction) from dMultiplierDate on,
    ''' less fCommissionsPerContract for each option contract.
    ''' </summary>
    Friend Shared Function PositionValueWithIV(ByVal colPositions As List(Of CPositionInfo), ByVal nEntryRec As Integer, ByVal fIVMultiplier As Single, _
                                               ByVal dEntryDate As Date, ByVal dDate As Date, ByVal dMultiplierDate As Date, _
                                               ByVal fEntryPrice As Single, ByVal fPrice As Single, ByVal fCommissionsPerContract As Single) As Double
        Dim dValue As Double
        Dim fIV As Single
        If colPositions Is Nothing Then Return 0
        For Each oPosition As CPositionInfo In colPositions
            If oPosition.Contract Is Nothing Then
                dValue += oPosition.Quantity * fPrice
            Else
                fIV = IVOf(oPosition, nEntryRec)
                If dDate >= dMultiplierDate Then fIV *= (1 + fIVMultiplier)
                dValue += oPosition.Quantity * LegValue(oPosition, fPrice, dDate, fIV, InterestOf(oPosition, nEntryRec))
                dValue -= Math.Abs(oPosition.Quantity / Math.Max(oPosition.Contract.Unit, 1)) * fCommissionsPerContract
            End If
        Next
        Return dValue
    End Function

    ''' <summary>
    ''' The margin the legs take (their quantities scaled by fScale): half the value of stock legs,
    ''' the premium of bought options, and the premium plus a fifth of the underlying's value for
    ''' sold options.
    ''' </summary>
    Friend Shared Function Margin(ByVal colPositions As List(Of CPositionInfo), ByVal fScale As Single) As Double
        Dim dMargin As Double
        If colPositions Is Nothing Then Return 0
        For Each oPosition As CPositionInfo In colPositions
            If oPosition.Contract Is Nothing Then
                dMargin += Math.Abs(oPosition.Quantity * fScale * oPosition.EntryPrice) * 0.5
            ElseIf oPosition.Quantity >= 0 Then
                dMargin += oPosition.Quantity * fScale * oPosition.EntryPrice
            Else
                dMargin += Math.Abs(oPosition.Quantity * fScale) * (oPosition.EntryPrice + 0.2 * oPosition.StockPriceAtEntry)
            End If
        Next
        Return dMargin
    End Function

    ''' <summary>What crossing the option legs' bid/ask spreads costs: half the spread on each contract unit.</summary>
    Friend Shared Function CalcOptionBidAskSpread(ByVal colPositions As List(Of CPositionInfo)) As Single
        Dim dSpread As Double
        If colPositions Is Nothing Then Return 0
        For Each oPosition As CPositionInfo In colPositions
            If oPosition.Contract IsNot Nothing AndAlso oPosition.Ask >= oPosition.Bid Then
                dSpread += Math.Abs(oPosition.Quantity) * (oPosition.Ask - oPosition.Bid) / 2
            End If
        Next
        Return CSng(dSpread)
    End Function

    ''' <summary>One unit of the leg: the underlying's price for a stock leg, the model value for an option leg.</summary>
    Friend Shared Function LegValue(ByVal oPosition As CPositionInfo, ByVal fUnderlying As Single, ByVal dDate As Date, ByVal fIV As Single, ByVal fInterest As Single) As Single
        Dim fValue As Single
        If oPosition.Contract Is Nothing Then Return fUnderlying
        modOptionsUtils.CalculateOptionValue(oPosition.Contract.Call, fUnderlying, oPosition.Contract.StrikePrice, fInterest, fIV, dDate, oPosition.Contract.ExpirationDate, fValue)
        Return fValue
    End Function

    Friend Shared Function IVOf(ByVal oPosition As CPositionInfo, ByVal nRec As Integer) As Single
        If oPosition.IV IsNot Nothing AndAlso nRec >= 0 AndAlso nRec < oPosition.IV.Length AndAlso oPosition.IV(nRec) > 0 Then Return oPosition.IV(nRec)
        Return CSng(oPosition.IVActual)
    End Function

    Friend Shared Function InterestOf(ByVal oPosition As CPositionInfo, ByVal nRec As Integer) As Single
        If oPosition.Interest IsNot Nothing AndAlso nRec >= 0 AndAlso nRec < oPosition.Interest.Length Then Return oPosition.Interest(nRec)
        Return 0
    End Function

End Class
