Imports DravoNo

''' <summary>
''' Option helpers for the trade plans.
''' </summary>
Public Module modOptionsUtils

    ''' <summary>
    ''' Reads back, for one option of oDP's option chain, the generic choice that a trade plan
    ''' keeps for an option leg (as the order editor offers it): in or out of the money, the
    ''' expiration "C" (0) or "C +n" (n), and the strike offset "+n". At bar nRec:
    ''' bITM is True when the contract is in the money at the close (a call below it, a put above);
    ''' nExpiration counts the expirations of the chain, from the bar's date on, that come before the
    ''' contract's (weekly expirations only when the contract is a weekly);
    ''' nOffset counts the other strikes of that expiration that are on the same side of the close
    ''' and nearer to it (0: the nearest in or out of the money strike);
    ''' bUseWeeklyOptions is True for a weekly contract.
    ''' False, with the ByRef values untouched, when there is no contract, no bar nRec, no chain, or
    ''' the chain lacks the contract's expiration, or that expiration is before the bar's date.
    ''' </summary>
    Public Function GetGenericTradePlanSettings(ByVal oOption As IOption, ByVal oDP As CNSDPBase, ByVal nRec As Integer, _
                                                ByRef bITM As Boolean, ByRef nExpiration As Integer, ByRef nOffset As Integer, _
                                                ByRef bUseWeeklyOptions As Boolean) As Boolean
        Dim dicChain As SortedList(Of Date, IOptionContract())
        Dim fClose As Single
        Dim dDate As Date
        Dim bInTheMoney As Boolean
        Dim nExp As Integer
        Dim nStrikes As Integer
        Dim afSeen As New List(Of Single)

        If oOption Is Nothing Then Return False
        If oDP Is Nothing OrElse oDP.OptionData Is Nothing Then Return False
        If nRec < 0 OrElse nRec >= oDP.NumRec Then Return False

        fClose = oDP.Close(nRec)
        dDate = oDP.Date(nRec).Date
        If oOption.ExpirationDate.Date < dDate Then Return False

        dicChain = oDP.OptionData.GetSortedChainGroupedByDate(oOption.Call, Date.MaxValue)
        If dicChain Is Nothing OrElse Not dicChain.ContainsKey(oOption.ExpirationDate) Then Return False

        For Each kvExpiration As KeyValuePair(Of Date, IOptionContract()) In dicChain
            If kvExpiration.Key = oOption.ExpirationDate Then Exit For
            If kvExpiration.Key.Date >= dDate AndAlso (oOption.IsWeekly OrElse HasRegularContract(kvExpiration.Value)) Then nExp += 1
        Next

        bInTheMoney = IsInTheMoney(oOption.Call, oOption.StrikePrice, fClose)
        For Each oOther As IOptionContract In dicChain(oOption.ExpirationDate)
            Dim fStrike As Single = oOther.Contract.StrikePrice
            If afSeen.Contains(fStrike) Then Continue For
            afSeen.Add(fStrike)
            If IsInTheMoney(oOption.Call, fStrike, fClose) = bInTheMoney AndAlso _
               Math.Abs(fStrike - fClose) < Math.Abs(oOption.StrikePrice - fClose) Then nStrikes += 1
        Next

        bITM = bInTheMoney
        nExpiration = nExp
        nOffset = nStrikes
        bUseWeeklyOptions = oOption.IsWeekly
        Return True
    End Function

    Private Function IsInTheMoney(ByVal bCall As Boolean, ByVal fStrike As Single, ByVal fPrice As Single) As Boolean
        If bCall Then Return fStrike < fPrice
        Return fStrike > fPrice
    End Function

    Private Function HasRegularContract(ByVal aoContracts() As IOptionContract) As Boolean
        For Each oContract As IOptionContract In aoContracts
            If Not oContract.Contract.IsWeekly Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The Black-Scholes value of one option at dDate: fUnderlying the underlying price, fInterest the
    ''' yearly interest rate and fIV the implied volatility, both as fractions (0.05 for 5%); the time
    ''' left runs in calendar days over 365. On or after the expiration the value is what the option
    ''' is worth when exercised.
    ''' </summary>
    Public Sub CalculateOptionValue(ByVal bCall As Boolean, ByVal fUnderlying As Single, ByVal fStrike As Single, ByVal fInterest As Single, _
                                    ByVal fIV As Single, ByVal dDate As Date, ByVal dExpiration As Date, ByRef fValue As Single)
        Dim dD1, dD2, dYears As Double

        If Not GetD1D2(fUnderlying, fStrike, fInterest, fIV, dDate, dExpiration, dD1, dD2, dYears) Then
            fValue = CSng(Math.Max(0, If(bCall, fUnderlying - fStrike, fStrike - fUnderlying)))
        ElseIf bCall Then
            fValue = CSng(fUnderlying * NormalCdf(dD1) - fStrike * Math.Exp(-fInterest * dYears) * NormalCdf(dD2))
        Else
            fValue = CSng(fStrike * Math.Exp(-fInterest * dYears) * NormalCdf(-dD2) - fUnderlying * NormalCdf(-dD1))
        End If
    End Sub

    ''' <summary>
    ''' Delta, gamma and theta of one option, in the units of CalculateOptionValue; theta is the value
    ''' lost in one calendar day. On or after the expiration: delta 1 (-1 for a put) in the money, else
    ''' 0, and no gamma or theta.
    ''' </summary>
    Public Sub OptionCalculateDeltaGammaTheta(ByVal bCall As Boolean, ByVal fUnderlying As Single, ByVal fStrike As Single, ByVal fInterest As Single, _
                                              ByVal fIV As Single, ByVal dDate As Date, ByVal dExpiration As Date, _
                                              ByRef fDelta As Single, ByRef fGamma As Single, ByRef fTheta As Single)
        Dim dD1, dD2, dYears, dDecay, dCarry As Double

        If Not GetD1D2(fUnderlying, fStrike, fInterest, fIV, dDate, dExpiration, dD1, dD2, dYears) Then
            fDelta = If(IsInTheMoney(bCall, fStrike, fUnderlying), If(bCall, 1, -1), 0)
            fGamma = 0
            fTheta = 0
            Return
        End If
        dDecay = -fUnderlying * NormalPdf(dD1) * fIV / (2 * Math.Sqrt(dYears))
        dCarry = fInterest * fStrike * Math.Exp(-fInterest * dYears)
        If bCall Then
            fDelta = CSng(NormalCdf(dD1))
            fTheta = CSng((dDecay - dCarry * NormalCdf(dD2)) / 365)
        Else
            fDelta = CSng(NormalCdf(dD1) - 1)
            fTheta = CSng((dDecay + dCarry * NormalCdf(-dD2)) / 365)
        End If
        fGamma = CSng(NormalPdf(dD1) / (fUnderlying * fIV * Math.Sqrt(dYears)))
    End Sub

    ''' <summary>
    ''' Vega of one option: the value gained when the implied volatility rises by one point (0.01).
    ''' The expiration comes before the date here, as its caller passes them. 0 on or after the expiration.
    ''' </summary>
    Public Sub OptionCalculateVega(ByVal bCall As Boolean, ByVal fUnderlying As Single, ByVal fStrike As Single, ByVal fInterest As Single, _
                                   ByVal fIV As Single, ByVal dExpiration As Date, ByVal dDate As Date, ByRef fVega As Single)
        Dim dD1, dD2, dYears As Double

        fVega = 0
        If GetD1D2(fUnderlying, fStrike, fInterest, fIV, dDate, dExpiration, dD1, dD2, dYears) Then
            fVega = CSng(fUnderlying * NormalPdf(dD1) * Math.Sqrt(dYears) / 100)
        End If
    End Sub

    ''' <summary>
    ''' The Black-Scholes d1 and d2, and the years left; False when no time is left.
    ''' </summary>
    Private Function GetD1D2(ByVal fUnderlying As Single, ByVal fStrike As Single, ByVal fInterest As Single, ByVal fIV As Single, _
                             ByVal dDate As Date, ByVal dExpiration As Date, ByRef dD1 As Double, ByRef dD2 As Double, ByRef dYears As Double) As Boolean
        dYears = (dExpiration.Date - dDate.Date).TotalDays / 365
        If dYears <= 0 Then Return False
        dD1 = (Math.Log(fUnderlying / fStrike) + (fInterest + fIV * fIV / 2) * dYears) / (fIV * Math.Sqrt(dYears))
        dD2 = dD1 - fIV * Math.Sqrt(dYears)
        Return True
    End Function

    Private Function NormalPdf(ByVal dX As Double) As Double
        Return Math.Exp(-dX * dX / 2) / Math.Sqrt(2 * Math.PI)
    End Function

    ''' <summary>
    ''' The standard normal distribution, by Abramowitz and Stegun 26.2.17 (error below 7.5E-8).
    ''' </summary>
    Private Function NormalCdf(ByVal dX As Double) As Double
        Dim dT As Double = 1 / (1 + 0.2316419 * Math.Abs(dX))
        Dim dTail As Double = NormalPdf(dX) * dT * (0.31938153 + dT * (-0.356563782 + dT * (1.781477937 + dT * (-1.821255978 + dT * 1.330274429))))
        Return If(dX >= 0, 1 - dTail, dTail)
    End Function

    ''' <summary>
    ''' The option symbol of a contract in the listed (OCC) form that the option chains use: the
    ''' underlying padded with spaces to six characters, the expiration as yyMMdd, C or P, and the
    ''' strike in thousandths over eight digits ("IBM   150117C00100000").
    ''' </summary>
    Public Function BuildOptionName(ByVal bCall As Boolean, ByVal sUnderlying As String, ByVal dExpiration As Date, ByVal fStrike As Single) As String
        Return sUnderlying.Trim.ToUpperInvariant.PadRight(6) & dExpiration.ToString("yyMMdd", Globalization.CultureInfo.InvariantCulture) & If(bCall, "C", "P") & _
               CLng(Math.Round(fStrike * 1000.0#)).ToString("00000000", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' A short description of an option symbol for lists and boxes: underlying, expiration, strike
    ''' and Call or Put ("IBM Jan 17 2015 100 Call"; bLongDate: the day of the week too). A symbol that
    ''' is not an option symbol comes back as it is.
    ''' </summary>
    Public Function OptionContractDescriptionShort(ByVal sOptionSymbol As String, ByVal bLongDate As Boolean) As String
        Dim oMatch As System.Text.RegularExpressions.Match
        Dim dExpiration As Date

        If String.IsNullOrEmpty(sOptionSymbol) Then Return String.Empty
        oMatch = System.Text.RegularExpressions.Regex.Match(sOptionSymbol, "^(?<root>.{1,6}?)\s*(?<date>\d{6})(?<side>[CP])(?<strike>\d{8})$")
        If Not oMatch.Success OrElse Not Date.TryParseExact(oMatch.Groups("date").Value, "yyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dExpiration) Then Return sOptionSymbol
        Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0} {1} {2} {3}", oMatch.Groups("root").Value.Trim, _
                             dExpiration.ToString(If(bLongDate, "ddd MMM dd yyyy", "MMM dd yyyy"), Globalization.CultureInfo.InvariantCulture), _
                             CDbl(oMatch.Groups("strike").Value) / 1000.0#, If(oMatch.Groups("side").Value = "C", "Call", "Put"))
    End Function

    ''' <summary>
    ''' The strike step that listed options of an underlying at fPrice have (2.5 below 25, 5 below
    ''' 200, else 10) and the strike at the money: the nearest one (bNearest), else the nearest one
    ''' in the money (at or below the price for a call, at or above it for a put).
    ''' </summary>
    Public Sub CalculateBaseStrikeAndIncrement(ByVal fPrice As Single, ByVal bCall As Boolean, ByVal bNearest As Boolean, _
                                               ByRef fBaseStrike As Single, ByRef fIncrement As Single)
        fIncrement = If(fPrice < 25, 2.5F, If(fPrice < 200, 5.0F, 10.0F))
        If bNearest Then
            fBaseStrike = CSng(Math.Round(fPrice / fIncrement) * fIncrement)
        ElseIf bCall Then
            fBaseStrike = CSng(Math.Floor(fPrice / fIncrement) * fIncrement)
        Else
            fBaseStrike = CSng(Math.Ceiling(fPrice / fIncrement) * fIncrement)
        End If
    End Sub

    ''' <summary>
    ''' The underlying price at which the positions are worth fValue on bar nRec of oDP: stock legs at
    ''' the price, option legs at their model value with their implied volatility (bUseActualIV: the
    ''' quote's, else the leg's on nRec) and interest on nRec. The price is searched between a
    ''' hundredth and five times fReferencePrice, from which the search starts; bPerUnit takes fValue
    ''' as the value of one share or contract unit of each leg. False, with dPrice untouched, when the
    ''' value is not reached in that range.
    ''' </summary>
    Public Function PositionValueToPrice(ByVal fValue As Single, ByVal colPositions As List(Of CPositionInfo), ByVal oDP As CNSDPBase, ByVal nRec As Integer, _
                                         ByVal fReferencePrice As Single, ByVal bUseActualIV As Boolean, ByRef dPrice As Double, ByVal bPerUnit As Boolean) As Boolean
        Dim dLow As Double = fReferencePrice / 100
        Dim dHigh As Double = fReferencePrice * 5
        Dim dMid As Double
        Dim dLowValue As Double
        Dim dMidValue As Double
        Dim nStep As Integer

        If colPositions Is Nothing OrElse colPositions.Count = 0 OrElse oDP Is Nothing OrElse nRec < 0 OrElse nRec >= oDP.NumRec OrElse fReferencePrice <= 0 Then Return False
        dLowValue = PositionsValue(colPositions, oDP, nRec, dLow, bUseActualIV, bPerUnit) - fValue
        If Math.Sign(dLowValue) = Math.Sign(PositionsValue(colPositions, oDP, nRec, dHigh, bUseActualIV, bPerUnit) - fValue) Then Return False
        For nStep = 1 To 100
            dMid = (dLow + dHigh) / 2
            dMidValue = PositionsValue(colPositions, oDP, nRec, dMid, bUseActualIV, bPerUnit) - fValue
            If Math.Abs(dMidValue) < 0.0001 Then Exit For
            If Math.Sign(dMidValue) = Math.Sign(dLowValue) Then
                dLow = dMid
                dLowValue = dMidValue
            Else
                dHigh = dMid
            End If
        Next nStep
        dPrice = dMid
        Return True
    End Function

    Private Function PositionsValue(ByVal colPositions As List(Of CPositionInfo), ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal dUnderlying As Double, _
                                    ByVal bUseActualIV As Boolean, ByVal bPerUnit As Boolean) As Double
        Dim dValue As Double
        Dim fOption As Single
        Dim fIV As Single
        Dim fInterest As Single

        For Each oPosition As CPositionInfo In colPositions
            If oPosition.Contract Is Nothing Then
                dValue += dUnderlying * If(bPerUnit, Math.Sign(oPosition.Quantity), oPosition.Quantity)
            Else
                fIV = If(bUseActualIV OrElse oPosition.IV Is Nothing OrElse nRec >= oPosition.IV.Length, CSng(oPosition.IVActual), oPosition.IV(nRec))
                fInterest = If(oPosition.Interest Is Nothing OrElse nRec >= oPosition.Interest.Length, 0, oPosition.Interest(nRec))
                CalculateOptionValue(oPosition.Contract.Call, CSng(dUnderlying), oPosition.Contract.StrikePrice, fInterest, fIV, oDP.Date(nRec), oPosition.Contract.ExpirationDate, fOption)
                dValue += fOption * If(bPerUnit, Math.Sign(oPosition.Quantity), oPosition.Quantity)
            End If
        Next
        Return dValue
    End Function

End Module
