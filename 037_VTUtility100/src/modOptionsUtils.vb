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

End Module
