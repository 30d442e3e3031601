Imports DravoNo

''' <summary>
''' Option helpers for the trade plans.
''' </summary>
Public Module modOptionsUtils

    ''' <summary>
    ''' Reads back, from one contract of oDP's option chain, the generic choice that a trade plan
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
    Public Function GetGenericTradePlanSettings(ByVal oContract As IOptionContract, ByVal oDP As CNSDPBase, ByVal nRec As Integer, _
                                                ByRef bITM As Boolean, ByRef nExpiration As Integer, ByRef nOffset As Integer, _
                                                ByRef bUseWeeklyOptions As Boolean) As Boolean
        Dim oOption As IOption
        Dim dicChain As SortedList(Of Date, IOptionContract())
        Dim fClose As Single
        Dim dDate As Date
        Dim bInTheMoney As Boolean
        Dim nExp As Integer
        Dim nStrikes As Integer
        Dim afSeen As New List(Of Single)

        If oContract Is Nothing OrElse oContract.Contract Is Nothing Then Return False
        If oDP Is Nothing OrElse oDP.OptionData Is Nothing Then Return False
        If nRec < 0 OrElse nRec >= oDP.NumRec Then Return False

        oOption = oContract.Contract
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

End Module
