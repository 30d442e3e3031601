Imports System.Drawing
Imports VTUtility100.modOptionsUtils
Imports VTGraphs100

''' <summary>
''' The option finder's search: each option template's long and short plans are laid on the
''' symbol's chain at the current bar (and, with a plan's search space on, every other choice of
''' contracts for its option legs that the search space allows), and each candidate is valued with
''' the option model at the target (a price at a time, a range, a double range, or the expiration)
''' against its entry, its risk at the loss levels and the margin it takes. The results are ranked
''' by the sort comparers.
''' </summary>
Friend Class COptionFinder

    ''' <summary>The most strategies one template side is tried with when its search space is searched.</summary>
    Private Const MAX_COMBINATIONS As Integer = 2000

    Private ReadOnly moTradePlanManager As ITradePlanManager
    Private ReadOnly moDP As CNSDPBase

    Friend Sub New(ByVal oTradePlanManager As ITradePlanManager, ByVal oDP As CNSDPBase)
        moTradePlanManager = oTradePlanManager
        moDP = oDP
    End Sub

#Region "Search"

    ''' <summary>The candidates of one template at bar nRec (the plans of the direction asked for).</summary>
    Friend Function Find(ByVal oTemplate As ITradePlanTemplate, ByVal oSettings As IOptionFinderSettings, ByVal aTarget() As PointF, _
                         ByVal nDirection As IOptionFinderSettings.enuOptionFinderDirection, ByVal fInitialQuantity As Single, ByVal nRec As Integer) As List(Of COptionFinderResult)
        Dim colResults As New List(Of COptionFinderResult)
        If oTemplate Is Nothing OrElse moDP Is Nothing OrElse moDP.NumRec <= 0 Then Return colResults
        AddCandidates(colResults, oTemplate, oSettings, aTarget, nDirection, fInitialQuantity)
        Return colResults
    End Function

    ''' <summary>
    ''' The candidates of every template; with a fixed trade size dFixedAmount is the quantity, else
    ''' it is the money each candidate may take (its margin sizes the quantity).
    ''' </summary>
    Friend Function Find(ByVal colTemplates As List(Of ITradePlanTemplate), ByVal oSettings As IOptionFinderSettings, ByVal aTarget() As PointF, _
                         ByVal nDirection As IOptionFinderSettings.enuOptionFinderDirection, ByVal fInitialQuantity As Single, _
                         ByVal bIsFixedTradeSize As Boolean, ByVal dFixedAmount As Double, ByVal nHwnd As IntPtr) As List(Of COptionFinderResult)
        Dim colResults As New List(Of COptionFinderResult)
        Dim fQuantity As Single = fInitialQuantity
        If colTemplates Is Nothing OrElse moDP Is Nothing OrElse moDP.NumRec <= 0 Then Return colResults
        If bIsFixedTradeSize AndAlso dFixedAmount > 0 Then fQuantity = CSng(dFixedAmount)
        For Each oTemplate As ITradePlanTemplate In colTemplates
            AddCandidates(colResults, oTemplate, oSettings, aTarget, nDirection, fQuantity)
        Next
        If Not bIsFixedTradeSize AndAlso dFixedAmount > 0 Then
            For Each oResult As COptionFinderResult In colResults
                If oResult.Margin > 0 Then oResult.CalculatorQuantity = CSng(Math.Floor(fQuantity * dFixedAmount / oResult.Margin))
            Next
        End If
        Return colResults
    End Function

    ''' <summary>
    ''' The strategies of the template's long plan (unless the direction is bearish) and short plan
    ''' (unless it is bullish): its legs as the plan picks them from the chain, and, with the plan's
    ''' search space on, the other choices of contracts for its option legs that the search space
    ''' allows. Those above the settings' max margin or max risk, or (with the filters applied)
    ''' outside the filters, are left out.
    ''' </summary>
    Private Sub AddCandidates(ByVal colResults As List(Of COptionFinderResult), ByVal oTemplate As ITradePlanTemplate, ByVal oSettings As IOptionFinderSettings, _
                              ByVal aTarget() As PointF, ByVal nDirection As IOptionFinderSettings.enuOptionFinderDirection, ByVal fQuantity As Single)
        Dim oDailyDP As CNSDPBase = DailyOf(moDP)
        For Each bLong As Boolean In New Boolean() {True, False}
            If bLong AndAlso (nDirection = IOptionFinderSettings.enuOptionFinderDirection.enuBearish OrElse nDirection = IOptionFinderSettings.enuOptionFinderDirection.enuNeutralBearish) Then Continue For
            If Not bLong AndAlso (nDirection = IOptionFinderSettings.enuOptionFinderDirection.enuBullish OrElse nDirection = IOptionFinderSettings.enuOptionFinderDirection.enuNeutralBullish) Then Continue For
            Dim oSource As ITradePlan = If(bLong, oTemplate.LongPlan, oTemplate.ShortPlan)
            If oSource Is Nothing Then Continue For
            Dim oPlan As ITradePlan = moTradePlanManager.CloneTradePlan(oSource)
            oPlan.Symbol = moDP.Symbol
            oPlan.Country = moDP.Country
            oPlan.Exchange = moDP.Exchange
            oPlan.SymbolType = moDP.SymbolType
            oPlan.Periodicity = moDP.Periodicity
            oPlan.Compression = moDP.Compression
            oPlan.InitialQuantity = fQuantity
            ' A template stands at step 0, before its entry: its strategy is what it holds once step
            ' 0 has led on, entered now at the chain's quotes.
            For Each oCondition As ITradeCondition In oPlan.Steps(0).Conditions
                If oCondition.NextStep > 0 AndAlso oCondition.NextStep < oPlan.Steps.Count Then
                    oPlan.CurrentStep = oCondition.NextStep
                    Exit For
                End If
            Next
            Dim colPositions As List(Of CPositionInfo) = CTradePlanUtils.GetPositionInfo(oPlan, moDP)
            If colPositions Is Nothing OrElse colPositions.Count = 0 Then Continue For
            For nLeg As Integer = 0 To colPositions.Count - 1
                If colPositions(nLeg).Contract Is Nothing Then Continue For
                Dim oQuote As IOptionContract = moDP.OptionData.GetOptionContract(colPositions(nLeg).Contract.Symbol)
                If oQuote IsNot Nothing Then colPositions(nLeg) = WithContract(colPositions(nLeg), oQuote)
            Next
            ' Without a target drawn on the chart, the settings' target for the plan's side.
            Dim aSideTarget() As PointF = GetTargetPoints(bLong, moDP, oSettings, aTarget, moDP.NumRec - 1, nDirection, False)
            For Each colCandidate As List(Of CPositionInfo) In SearchSpace(oPlan.OptionSearchSettings, colPositions, oDailyDP, aSideTarget)
                Dim oResult As COptionFinderResult = BuildResult(oTemplate, oDailyDP, moDP, oSettings, aSideTarget, colCandidate, True)
                If oResult Is Nothing Then Continue For
                oResult.LongPlan = bLong
                If oSettings IsNot Nothing Then
                    If oResult.Margin > oSettings.CalcMarginMax OrElse oResult.RiskDollar > oSettings.CalcRiskMax Then Continue For
                    If oSettings.ApplyFilters AndAlso Not PassesFilters(oResult, oSettings) Then Continue For
                End If
                colResults.Add(oResult)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The legs as the plan picks them, then, with the search space on, each other choice of
    ''' contracts for the option legs: a leg's strike may move down by StrikeMinOffset and up by
    ''' StrikeMaxOffset strikes of its expiration, its expiration back by ExpMinOffset and on by
    ''' ExpMaxOffset expirations; without AllowCrossATM a leg stays in (or out of) the money as
    ''' picked, without AllowExpiration no expiration comes before the target's last time. Each
    ''' distance keeps its two legs' strikes (counted in the underlier's strike step) and
    ''' expirations (counted in expirations) within its bounds; each equivalency compares the strike
    ''' distances of its two pairs of legs.
    ''' </summary>
    Private Function SearchSpace(ByVal oSearch As IOptionSearchSettings, ByVal colPositions As List(Of CPositionInfo), ByVal oDailyDP As CNSDPBase, _
                                 ByVal aTarget() As PointF) As List(Of List(Of CPositionInfo))
        Dim colCandidates As New List(Of List(Of CPositionInfo)) From {colPositions}
        Dim colChoices As New List(Of List(Of IOptionContract))
        Dim anIndex() As Integer
        Dim nLeg As Integer
        Dim fClose As Single
        Dim fBase As Single
        Dim fIncrement As Single
        Dim dTarget As Date

        If oSearch Is Nothing OrElse Not oSearch.SearchOptionSpace OrElse moDP.OptionData Is Nothing OrElse Not moDP.OptionData.HasChain Then Return colCandidates
        fClose = oDailyDP.Close(oDailyDP.NumRec - 1)
        CalculateBaseStrikeAndIncrement(fClose, True, True, fBase, fIncrement)
        dTarget = oDailyDP.Date(oDailyDP.NumRec - 1)
        If aTarget IsNot Nothing AndAlso aTarget.Length > 0 Then dTarget = TargetDate(oDailyDP, aTarget.Max(Function(p) p.X), dTarget)

        For Each oPosition As CPositionInfo In colPositions
            colChoices.Add(LegChoices(oPosition, oSearch, fClose, dTarget))
        Next
        ReDim anIndex(colPositions.Count - 1)
        Do
            Dim colCandidate As New List(Of CPositionInfo)
            For nLeg = 0 To colPositions.Count - 1
                colCandidate.Add(If(colChoices(nLeg) Is Nothing, colPositions(nLeg), WithContract(colPositions(nLeg), colChoices(nLeg)(anIndex(nLeg)))))
            Next
            If Not SameContracts(colCandidate, colPositions) AndAlso Allowed(colCandidate, oSearch, fIncrement) Then colCandidates.Add(colCandidate)
            ' the next combination: the last leg's choice turns fastest
            nLeg = colPositions.Count - 1
            While nLeg >= 0
                If colChoices(nLeg) IsNot Nothing AndAlso anIndex(nLeg) < colChoices(nLeg).Count - 1 Then Exit While
                anIndex(nLeg) = 0
                nLeg -= 1
            End While
            If nLeg < 0 Then Exit Do
            anIndex(nLeg) += 1
        Loop While colCandidates.Count < MAX_COMBINATIONS
        Return colCandidates
    End Function

    ''' <summary>The contracts an option leg may take in the search space (Nothing for a stock leg or a contract not in the chain).</summary>
    Private Function LegChoices(ByVal oPosition As CPositionInfo, ByVal oSearch As IOptionSearchSettings, ByVal fClose As Single, ByVal dTarget As Date) As List(Of IOptionContract)
        Dim colChoices As New List(Of IOptionContract)
        Dim oOption As IOption = oPosition.Contract
        If oOption Is Nothing Then Return Nothing
        Dim colExpirations As SortedList(Of Date, IOptionContract()) = moDP.OptionData.GetSortedChainGroupedByDate(oOption.Call, Date.MaxValue)
        Dim nExpiration As Integer = colExpirations.IndexOfKey(oOption.ExpirationDate)
        If nExpiration < 0 Then Return Nothing
        Dim bITM As Boolean = If(oOption.Call, oOption.StrikePrice < fClose, oOption.StrikePrice > fClose)
        For nOther As Integer = Math.Max(0, nExpiration - Math.Abs(oSearch.ExpMinOffset)) To Math.Min(colExpirations.Count - 1, nExpiration + Math.Abs(oSearch.ExpMaxOffset))
            If Not oSearch.AllowExpiration AndAlso colExpirations.Keys(nOther) < dTarget Then Continue For
            Dim aoContracts() As IOptionContract = colExpirations.Values(nOther)
            Dim afStrikes() As Single = aoContracts.Select(Function(o) o.Contract.StrikePrice).Distinct.OrderBy(Function(f) f).ToArray
            Dim nStrike As Integer = NearestIndex(afStrikes, oOption.StrikePrice)
            For nOtherStrike As Integer = Math.Max(0, nStrike - Math.Abs(oSearch.StrikeMinOffset)) To Math.Min(afStrikes.Length - 1, nStrike + Math.Abs(oSearch.StrikeMaxOffset))
                Dim fStrike As Single = afStrikes(nOtherStrike)
                If Not oSearch.AllowCrossATM AndAlso If(oOption.Call, fStrike < fClose, fStrike > fClose) <> bITM Then Continue For
                colChoices.Add(aoContracts.First(Function(o) o.Contract.StrikePrice = fStrike))
            Next
        Next
        If colChoices.Count = 0 Then Return Nothing
        Return colChoices
    End Function

    Private Shared Function NearestIndex(ByVal afStrikes() As Single, ByVal fStrike As Single) As Integer
        Dim nBest As Integer
        For i As Integer = 1 To afStrikes.Length - 1
            If Math.Abs(afStrikes(i) - fStrike) < Math.Abs(afStrikes(nBest) - fStrike) Then nBest = i
        Next
        Return nBest
    End Function

    ''' <summary>The leg in a contract of the chain: its quote, entered now at the ask when bought and the bid when sold, and the plan's generic choice for it.</summary>
    Private Function WithContract(ByVal oLeg As CPositionInfo, ByVal oContract As IOptionContract) As CPositionInfo
        Dim oPosition As New CPositionInfo With {.Symbol = oContract.Contract.Symbol, .Country = oLeg.Country, .Exchange = oLeg.Exchange, .SymbolType = oLeg.SymbolType, _
                                                 .OrderClass = oLeg.OrderClass, .LegID = oLeg.LegID, .Contract = oContract.Contract, .Quantity = oLeg.Quantity, _
                                                 .Open = oLeg.Open, .StockPriceAtEntry = moDP.Close(moDP.NumRec - 1), .Bid = oContract.Bid, .Ask = oContract.Ask, _
                                                 .Volume = oContract.PrevVolume, .IVActual = oContract.IV, .IV = oLeg.IV, .Interest = oLeg.Interest, .OptionRoll = oLeg.OptionRoll}
        Dim bITM As Boolean
        Dim nExpiration As Integer
        Dim nOffset As Integer
        Dim bWeekly As Boolean
        oPosition.EntryPrice = If(oLeg.Quantity >= 0, oContract.Ask, oContract.Bid)
        If oPosition.EntryPrice <= 0 Then oPosition.EntryPrice = oContract.Last
        If GetGenericTradePlanSettings(oContract.Contract, moDP, moDP.NumRec - 1, bITM, nExpiration, nOffset, bWeekly) Then
            oPosition.OptionITM = bITM
            oPosition.OptionExpiration = nExpiration
            oPosition.OptionOffsetAmount = nOffset
        End If
        Return oPosition
    End Function

    Private Shared Function SameContracts(ByVal colA As List(Of CPositionInfo), ByVal colB As List(Of CPositionInfo)) As Boolean
        For i As Integer = 0 To colA.Count - 1
            If colA(i).Contract Is colB(i).Contract Then Continue For
            If colA(i).Contract Is Nothing OrElse colB(i).Contract Is Nothing OrElse colA(i).Contract.Symbol <> colB(i).Contract.Symbol Then Return False
        Next
        Return True
    End Function

    ''' <summary>Whether the legs keep the search space's distances and equivalencies.</summary>
    Private Function Allowed(ByVal colLegs As List(Of CPositionInfo), ByVal oSearch As IOptionSearchSettings, ByVal fIncrement As Single) As Boolean
        For Each oDistance As IOptionSearchDistance In oSearch.Distances
            Dim o1 As IOption = LegContract(colLegs, oDistance.Leg1), o2 As IOption = LegContract(colLegs, oDistance.Leg2)
            If o1 Is Nothing OrElse o2 Is Nothing Then Continue For
            Dim nStrikes As Integer = Math.Abs(StrikeSteps(o1, o2, fIncrement))
            Dim nExpirations As Integer = Math.Abs(ExpirationSteps(o1, o2))
            If nStrikes < oDistance.MinStrikeDistance OrElse nStrikes > oDistance.MaxStrikeDistance Then Return False
            If nExpirations < oDistance.MinExpirationDistance OrElse nExpirations > oDistance.MaxExpirationDistance Then Return False
        Next
        For Each oEquivalency As IOptionSearchEquivalency In oSearch.Equivalencies
            Dim oA1 As IOption = LegContract(colLegs, oEquivalency.LegA1), oA2 As IOption = LegContract(colLegs, oEquivalency.LegA2)
            Dim oB1 As IOption = LegContract(colLegs, oEquivalency.LegB1), oB2 As IOption = LegContract(colLegs, oEquivalency.LegB2)
            If oA1 Is Nothing OrElse oA2 Is Nothing OrElse oB1 Is Nothing OrElse oB2 Is Nothing Then Continue For
            Dim nA As Integer = Math.Abs(StrikeSteps(oA1, oA2, fIncrement)), nB As Integer = Math.Abs(StrikeSteps(oB1, oB2, fIncrement))
            Select Case oEquivalency.LegOperator
                Case IOptionSearchEquivalency.enuLegOperator.enuLess : If Not nA < nB Then Return False
                Case IOptionSearchEquivalency.enuLegOperator.enuLessOrEqual : If Not nA <= nB Then Return False
                Case IOptionSearchEquivalency.enuLegOperator.enuEqual : If Not nA = nB Then Return False
                Case IOptionSearchEquivalency.enuLegOperator.enuGreaterOrEqual : If Not nA >= nB Then Return False
                Case IOptionSearchEquivalency.enuLegOperator.enuGreater : If Not nA > nB Then Return False
            End Select
        Next
        Return True
    End Function

    Private Shared Function LegContract(ByVal colLegs As List(Of CPositionInfo), ByVal nLegID As Integer) As IOption
        For Each oLeg As CPositionInfo In colLegs
            If oLeg.LegID = nLegID Then Return oLeg.Contract
        Next
        Return Nothing
    End Function

    Private Shared Function StrikeSteps(ByVal o1 As IOption, ByVal o2 As IOption, ByVal fIncrement As Single) As Integer
        Return CInt(Math.Round((o2.StrikePrice - o1.StrikePrice) / fIncrement))
    End Function

    Private Function ExpirationSteps(ByVal o1 As IOption, ByVal o2 As IOption) As Integer
        Dim colDates As IList(Of Date) = moDP.OptionData.GetSortedChainGroupedByDate(o1.Call, Date.MaxValue).Keys
        Return colDates.IndexOf(o2.ExpirationDate) - colDates.IndexOf(o1.ExpirationDate)
    End Function

    ''' <summary>The settings' filters: the margin and total value, and each option leg's price, volume, bid/ask spread and implied volatility.</summary>
    Private Shared Function PassesFilters(ByVal oResult As COptionFinderResult, ByVal oSettings As IOptionFinderSettings) As Boolean
        If oResult.Margin > oSettings.MarginMax OrElse oResult.Margin < oSettings.MarginMin Then Return False
        If oResult.TotalValue > oSettings.GainTotalValueMax OrElse oResult.TotalValue < oSettings.GainTotalValueMin Then Return False
        For Each oLeg As CPositionInfo In oResult.Positions
            If oLeg.Contract Is Nothing Then Continue For
            If oLeg.EntryPrice < oSettings.PriceMin OrElse oLeg.EntryPrice > oSettings.PriceMax Then Return False
            If oLeg.Volume < oSettings.VolumeMin OrElse oLeg.Volume > oSettings.VolumeMax Then Return False
            If oLeg.Ask - oLeg.Bid < oSettings.BidAskSpreadMin OrElse oLeg.Ask - oLeg.Bid > oSettings.BidAskSpreadMax Then Return False
            If oLeg.IVActual < oSettings.IVMin OrElse oLeg.IVActual > oSettings.IVMax Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Values the positions at the target: the value at entry, the average value over the target
    ''' points (their prices on their dates), the gain in money and against the margin (bMargined) or
    ''' the entry value, the risk (what is lost now at the worse of the two loss levels: the
    ''' settings' adjusted loss amounts below and above the close), the reward to risk, and the
    ''' positions' greeks now. Nothing when there is no bar.
    ''' </summary>
    Friend Shared Function BuildResult(ByVal oTemplate As ITradePlanTemplate, ByVal oDailyDP As CNSDPBase, ByVal oDP As CNSDPBase, ByVal oSettings As IOptionFinderSettings, _
                                       ByVal aTarget() As PointF, ByVal colPositions As List(Of CPositionInfo), ByVal bMargined As Boolean) As COptionFinderResult
        Dim oResult As New COptionFinderResult
        Dim oSeries As CNSDPBase = If(oDailyDP, oDP)
        Dim nRec As Integer
        Dim fClose As Single
        Dim dNow As Date
        Dim dValue As Double
        Dim fLossBelow As Single
        Dim fLossAbove As Single
        Dim dBelow As Double
        Dim dAbove As Double
        Dim fDelta As Single, fGamma As Single, fTheta As Single, fVega As Single

        If oSeries Is Nothing OrElse oSeries.NumRec <= 0 Then Return Nothing
        colPositions = If(colPositions, New List(Of CPositionInfo))
        nRec = oSeries.NumRec - 1
        fClose = oSeries.Close(nRec)
        dNow = oSeries.Date(nRec)
        oResult.Template = oTemplate
        oResult.CurrentRec = If(oDP Is Nothing, nRec, oDP.NumRec - 1)
        oResult.DailyRecord = nRec
        oResult.Positions.AddRange(colPositions)
        oResult.TargetPoints = aTarget
        oResult.ValueAtEntry = CTradeStats.PositionValueAtEntry(colPositions)
        oResult.Margin = CTradeStats.Margin(colPositions, 1)
        oResult.CalculatorQuantity = 1

        If aTarget Is Nothing OrElse aTarget.Length = 0 Then aTarget = New PointF() {New PointF(oSeries.TBO(nRec), fClose)}
        For Each tPoint As PointF In aTarget
            dValue += CTradeStats.PositionValueWithIV(colPositions, nRec, 0, dNow, TargetDate(oSeries, tPoint.X, dNow), dNow, fClose, tPoint.Y, 0)
        Next
        oResult.TotalValue = dValue / aTarget.Length
        oResult.MultiplierDate = TargetDate(oSeries, aTarget.Max(Function(p) p.X), dNow)
        oResult.ProfitLevel = aTarget.Max(Function(p) p.Y)

        For Each oPosition As CPositionInfo In colPositions
            If oPosition.Contract Is Nothing Then
                oResult.Delta += oPosition.Quantity
            Else
                modOptionsUtils.OptionCalculateDeltaGammaTheta(oPosition.Contract.Call, fClose, oPosition.Contract.StrikePrice, CTradeStats.InterestOf(oPosition, nRec), CTradeStats.IVOf(oPosition, nRec), dNow, oPosition.Contract.ExpirationDate, fDelta, fGamma, fTheta)
                modOptionsUtils.OptionCalculateVega(oPosition.Contract.Call, fClose, oPosition.Contract.StrikePrice, CTradeStats.InterestOf(oPosition, nRec), CTradeStats.IVOf(oPosition, nRec), oPosition.Contract.ExpirationDate, dNow, fVega)
                oResult.Delta += oPosition.Quantity * fDelta
                oResult.Gamma += oPosition.Quantity * fGamma
                oResult.Theta += oPosition.Quantity * fTheta
                oResult.Vega += oPosition.Quantity * fVega
                oResult.TheoreticalLast += oPosition.Quantity * CTradeStats.LegValue(oPosition, fClose, dNow, CTradeStats.IVOf(oPosition, nRec), CTradeStats.InterestOf(oPosition, nRec))
            End If
        Next
        oResult.IsLongBias = oResult.Delta >= 0

        fLossBelow = fClose
        fLossAbove = fClose
        If oSettings IsNot Nothing Then
            fLossBelow = CSng(fClose - Math.Abs(oSettings.AdjustedLossAmount1))
            fLossAbove = CSng(fClose + Math.Abs(If(oSettings.AdjustedLossAmount2 = 0, oSettings.AdjustedLossAmount1, oSettings.AdjustedLossAmount2)))
        End If
        dBelow = CTradeStats.PositionValueWithIV(colPositions, nRec, 0, dNow, dNow, dNow, fClose, fLossBelow, 0)
        dAbove = CTradeStats.PositionValueWithIV(colPositions, nRec, 0, dNow, dNow, dNow, fClose, fLossAbove, 0)
        oResult.LossLevel = If(dBelow <= dAbove, fLossBelow, fLossAbove)
        oResult.GainDollar = oResult.TotalValue - oResult.ValueAtEntry
        oResult.RiskDollar = Math.Max(0, oResult.ValueAtEntry - Math.Min(dBelow, dAbove))
        Dim dBase As Double = If(bMargined, oResult.Margin, Math.Abs(oResult.ValueAtEntry))
        If dBase <> 0 Then
            oResult.GainPercent = 100 * oResult.GainDollar / dBase
            oResult.RiskPercent = 100 * oResult.RiskDollar / dBase
        End If
        If oResult.RiskDollar <> 0 Then oResult.RewardRisk = oResult.GainDollar / oResult.RiskDollar
        Return oResult
    End Function

    Private Shared Function TargetDate(ByVal oDP As CNSDPBase, ByVal fTBO As Single, ByVal dDefault As Date) As Date
        Dim dDate As Date = oDP.ConvertTBOToDate(CInt(fTBO), oDP.Periodicity, oDP.Compression)
        Return If(dDate = Date.MinValue OrElse dDate < dDefault, dDefault, dDate)
    End Function

    Private Shared Function DailyOf(ByVal oDP As CNSDPBase) As CNSDPBase
        If oDP Is Nothing Then Return Nothing
        If oDP.Periodicity = enuPeriodicity.enuPeriodDaily AndAlso oDP.Compression = 1 Then Return oDP
        Return If(oDP.GetDP(enuDPConfirmation.enuDPConfirmationTimeFrame, enuPeriodicity.enuPeriodDaily, 1), oDP)
    End Function

#End Region

#Region "Target"

    ''' <summary>
    ''' The target's points as (TBO, price): those drawn on the chart when there are some, else the
    ''' ones the settings give at bar nRec (bDraw then tells the caller to draw them), laid out as the
    ''' drawing objects give theirs: a point at its time and price; a range from its first time and
    ''' price to its second (3 by 3 points); a double range over its two times and four prices (16
    ''' points); the expiration as the close at the nearest expiration. The prices are the close moved
    ''' by the settings' price formulas: down for a short plan or a bearish direction, around the
    ''' close for both directions, else up; a double range's formulas carry their own signs.
    ''' </summary>
    Friend Shared Function GetTargetPoints(ByVal bLong As Boolean, ByVal oDP As CNSDPBase, ByVal oSettings As IOptionFinderSettings, ByVal aPoints() As PointF, _
                                           ByVal nRec As Integer, ByVal nDirection As IOptionFinderSettings.enuOptionFinderDirection, ByRef bDraw As Boolean) As PointF()
        Dim nTBO As Integer
        Dim fClose As Single
        Dim fSign As Single = 1
        Dim fCentre As Single

        If aPoints IsNot Nothing AndAlso aPoints.Length > 0 Then
            bDraw = False
            Return aPoints
        End If
        If oDP Is Nothing OrElse oSettings Is Nothing OrElse nRec < 0 OrElse nRec >= oDP.NumRec Then Return Nothing
        nTBO = oDP.TBO(nRec)
        fClose = oDP.Close(nRec)
        If Not bLong OrElse nDirection = IOptionFinderSettings.enuOptionFinderDirection.enuBearish OrElse nDirection = IOptionFinderSettings.enuOptionFinderDirection.enuNeutralBearish Then fSign = -1
        bDraw = True
        Select Case oSettings.TargetType
            Case IOptionFinderSettings.enuOptionTargetType.enuPoint
                If nDirection = IOptionFinderSettings.enuOptionFinderDirection.enuBoth Then fSign = 0
                Return CDrawTarget.Points(nTBO + Bars(oSettings.PointTime), fClose + fSign * FormulaAmount(oSettings.PointPrice, oDP, nRec))
            Case IOptionFinderSettings.enuOptionTargetType.enuRange
                Dim f1 As Single = FormulaAmount(oSettings.RangePrice1, oDP, nRec), f2 As Single = FormulaAmount(oSettings.RangePrice2, oDP, nRec)
                If nDirection = IOptionFinderSettings.enuOptionFinderDirection.enuBoth Then fCentre = (f1 + f2) / 2
                Return CDrawRectangle.Points(nTBO + Bars(oSettings.RangeTime1), fClose + fSign * (f1 - fCentre), nTBO + Bars(oSettings.RangeTime2), fClose + fSign * (f2 - fCentre))
            Case IOptionFinderSettings.enuOptionTargetType.enuDoubleRange
                Return CDrawOutsideRange.Points(nTBO + Bars(oSettings.DoubleRangeTime1), nTBO + Bars(oSettings.DoubleRangeTime2), _
                                                fClose + FormulaAmount(oSettings.DoubleRangePrice1, oDP, nRec), fClose + FormulaAmount(oSettings.DoubleRangePrice2, oDP, nRec), _
                                                fClose + FormulaAmount(oSettings.DoubleRangePrice3, oDP, nRec), fClose + FormulaAmount(oSettings.DoubleRangePrice4, oDP, nRec))
            Case Else
                Dim dExpiration As Date = oDP.Date(nRec).AddMonths(1)
                If oDP.OptionData IsNot Nothing AndAlso oDP.OptionData.HasChain Then
                    For Each oContract As IOptionContract In oDP.OptionData.Chain(True)
                        If oContract.Contract.ExpirationDate >= oDP.Date(nRec) AndAlso oContract.Contract.ExpirationDate < dExpiration Then dExpiration = oContract.Contract.ExpirationDate
                    Next
                End If
                Return CDrawTarget.Points(oDP.ConvertDateToTBO(dExpiration, oDP.Periodicity, oDP.Compression), fClose)
        End Select
    End Function

    ''' <summary>The direction the target points: bullish above the close at nRec, bearish below, neutral around it.</summary>
    Friend Shared Function GetDirection(ByVal aTarget() As PointF, ByVal oDP As CNSDPBase, ByVal oSettings As IOptionFinderSettings, ByVal nRec As Integer) As IOptionFinderSettings.enuOptionFinderDirection
        Dim fClose As Single
        Dim fLow As Single
        Dim fHigh As Single
        If oDP Is Nothing OrElse nRec < 0 OrElse nRec >= oDP.NumRec OrElse aTarget Is Nothing OrElse aTarget.Length = 0 Then
            Return If(oSettings Is Nothing, IOptionFinderSettings.enuOptionFinderDirection.enuNeutral, oSettings.OptionFinderDirection)
        End If
        fClose = oDP.Close(nRec)
        fLow = aTarget.Min(Function(p) p.Y)
        fHigh = aTarget.Max(Function(p) p.Y)
        If fLow > fClose Then Return IOptionFinderSettings.enuOptionFinderDirection.enuBullish
        If fHigh < fClose Then Return IOptionFinderSettings.enuOptionFinderDirection.enuBearish
        Return IOptionFinderSettings.enuOptionFinderDirection.enuNeutral
    End Function

    ''' <summary>
    ''' Evaluates the option finder setting sName (a price formula, see FormulaAmount, as saved or
    ''' by its default) at bar nRec: bDistance gives the distance it names, else bOffset the close
    ''' moved by it (down for a bearish direction, else up), else the amount itself.
    ''' </summary>
    Friend Shared Function CalculateTargetFormula(ByVal sName As String, ByVal nRec As Integer, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, _
                                                  ByVal bOffset As Boolean, ByVal bDistance As Boolean, ByVal nTargetType As IOptionFinderSettings.enuOptionTargetType, _
                                                  ByVal nDirection As IOptionFinderSettings.enuOptionFinderDirection) As Single
        Dim oSettings As New COptionFinderSettings
        Dim fAmount As Single
        If oDP Is Nothing OrElse nRec < 0 OrElse nRec >= oDP.NumRec Then Return 0
        oSettings.Load(EvveRen.CDBUtils.BrokerageDBPath, EvveRen.CDBUtils.INITableName)
        fAmount = FormulaAmount(CStr(CallByName(oSettings, sName, CallType.Get)), oDP, nRec)
        If bDistance Then Return Math.Abs(fAmount)
        If Not bOffset Then Return fAmount
        Return If(nDirection = IOptionFinderSettings.enuOptionFinderDirection.enuBearish OrElse nDirection = IOptionFinderSettings.enuOptionFinderDirection.enuNeutralBearish, _
                  oDP.Close(nRec) - fAmount, oDP.Close(nRec) + fAmount)
    End Function

    ''' <summary>
    ''' The amount a price formula gives at bar nRec: numbers, "n%" (n percent of the close),
    ''' ATR(n) (the n-bar average true range; ATR alone, 14 bars), + - * / and parentheses, as in
    ''' "2 * ATR(14)" or "- 2.5%". 0 for an empty formula or one that cannot be read.
    ''' </summary>
    Friend Shared Function FormulaAmount(ByVal sFormula As String, ByVal oDP As CNSDPBase, ByVal nRec As Integer) As Single
        Dim oReader As New CFormulaReader(If(sFormula, String.Empty).ToUpperInvariant, oDP, nRec)
        Dim dValue As Double
        If Not oReader.Read(dValue) Then Return 0
        Return CSng(dValue)
    End Function

    ''' <summary>Reads a price formula by recursive descent (expression, term, factor).</summary>
    Private Class CFormulaReader
        Private ReadOnly msText As String
        Private ReadOnly moDP As CNSDPBase
        Private ReadOnly mnRec As Integer
        Private mnPos As Integer

        Friend Sub New(ByVal sText As String, ByVal oDP As CNSDPBase, ByVal nRec As Integer)
            msText = sText
            moDP = oDP
            mnRec = nRec
        End Sub

        Friend Function Read(ByRef dValue As Double) As Boolean
            If msText.Trim.Length = 0 OrElse Not Expression(dValue) Then Return False
            SkipSpaces()
            Return mnPos = msText.Length
        End Function

        Private Function Expression(ByRef dValue As Double) As Boolean
            Dim dNext As Double
            If Not Term(dValue) Then Return False
            Do
                SkipSpaces()
                If Take("+"c) Then
                    If Not Term(dNext) Then Return False
                    dValue += dNext
                ElseIf Take("-"c) Then
                    If Not Term(dNext) Then Return False
                    dValue -= dNext
                Else
                    Return True
                End If
            Loop
        End Function

        Private Function Term(ByRef dValue As Double) As Boolean
            Dim dNext As Double
            If Not Factor(dValue) Then Return False
            Do
                SkipSpaces()
                If Take("*"c) Then
                    If Not Factor(dNext) Then Return False
                    dValue *= dNext
                ElseIf Take("/"c) Then
                    If Not Factor(dNext) OrElse dNext = 0 Then Return False
                    dValue /= dNext
                Else
                    Return True
                End If
            Loop
        End Function

        Private Function Factor(ByRef dValue As Double) As Boolean
            Dim nStart As Integer
            Dim dPeriods As Double = CNSDPBase.ATR_PERIODS
            SkipSpaces()
            If Take("-"c) Then
                If Not Factor(dValue) Then Return False
                dValue = -dValue
                Return True
            End If
            If Take("+"c) Then Return Factor(dValue)
            If Take("("c) Then
                If Not Expression(dValue) Then Return False
                SkipSpaces()
                Return Take(")"c)
            End If
            If String.CompareOrdinal(msText, mnPos, "ATR", 0, 3) = 0 Then
                mnPos += 3
                SkipSpaces()
                If Take("("c) Then
                    If Not Expression(dPeriods) Then Return False
                    SkipSpaces()
                    If Not Take(")"c) OrElse dPeriods < 1 Then Return False
                End If
                dValue = moDP.ATREx(mnRec, CInt(dPeriods))
                Return True
            End If
            nStart = mnPos
            While mnPos < msText.Length AndAlso (Char.IsDigit(msText(mnPos)) OrElse msText(mnPos) = "."c)
                mnPos += 1
            End While
            If Not Double.TryParse(msText.Substring(nStart, mnPos - nStart), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dValue) Then Return False
            SkipSpaces()
            If Take("%"c) Then dValue = moDP.Close(mnRec) * dValue / 100
            Return True
        End Function

        Private Function Take(ByVal ch As Char) As Boolean
            If mnPos < msText.Length AndAlso msText(mnPos) = ch Then
                mnPos += 1
                Return True
            End If
            Return False
        End Function

        Private Sub SkipSpaces()
            While mnPos < msText.Length AndAlso Char.IsWhiteSpace(msText(mnPos))
                mnPos += 1
            End While
        End Sub
    End Class

    Private Shared Function Bars(ByVal sTime As String) As Integer
        Dim nBars As Integer
        Integer.TryParse(If(sTime, String.Empty).Trim, nBars)
        Return Math.Max(nBars, 0)
    End Function

#End Region

#Region "Ranking"

    Friend Shared Function RankByToShortString(ByVal nObjective As IOptionSearchSettings.enuOptionSearchObjective) As String
        Select Case nObjective
            Case IOptionSearchSettings.enuOptionSearchObjective.enuMargin : Return TL("Margin")
            Case IOptionSearchSettings.enuOptionSearchObjective.enuGainPercent : Return TL("Gain %")
            Case IOptionSearchSettings.enuOptionSearchObjective.enuGainDollar : Return TL("Gain $")
            Case IOptionSearchSettings.enuOptionSearchObjective.enuRiskDollar : Return TL("Risk $")
            Case IOptionSearchSettings.enuOptionSearchObjective.enuRiskPercent : Return TL("Risk %")
            Case IOptionSearchSettings.enuOptionSearchObjective.enuRewardRisk : Return TL("Reward/Risk")
            Case IOptionSearchSettings.enuOptionSearchObjective.enuTotalValue : Return TL("Total Value")
        End Select
        Return nObjective.ToString
    End Function

    Friend Shared Function SortResutsByGainDollarDesc(ByVal a As COptionFinderResult, ByVal b As COptionFinderResult) As Integer
        Return b.GainDollar.CompareTo(a.GainDollar)
    End Function
    Friend Shared Function SortResutsByGainDollarAsc(ByVal a As COptionFinderResult, ByVal b As COptionFinderResult) As Integer
        Return a.GainDollar.CompareTo(b.GainDollar)
    End Function
    Friend Shared Function SortResutsByGainPercentDesc(ByVal a As COptionFinderResult, ByVal b As COptionFinderResult) As Integer
        Return b.GainPercent.CompareTo(a.GainPercent)
    End Function
    Friend Shared Function SortResutsByGainPercentAsc(ByVal a As COptionFinderResult, ByVal b As COptionFinderResult) As Integer
        Return a.GainPercent.CompareTo(b.GainPercent)
    End Function
    Friend Shared Function SortResutsByMarginDesc(ByVal a As COptionFinderResult, ByVal b As COptionFinderResult) As Integer
        Return b.Margin.CompareTo(a.Margin)
    End Function
    Friend Shared Function SortResutsByMarginAsc(ByVal a As COptionFinderResult, ByVal b As COptionFinderResult) As Integer
        Return a.Margin.CompareTo(b.Margin)
    End Function
    Friend Shared Function SortResutsByRiskDollarDesc(ByVal a As COptionFinderResult, ByVal b As COptionFinderResult) As Integer
        Return b.RiskDollar.CompareTo(a.RiskDollar)
    End Function
    Friend Shared Function SortResutsByRiskDollarAsc(ByVal a As COptionFinderResult, ByVal b As COptionFinderResult) As Integer
        Return a.RiskDollar.CompareTo(b.RiskDollar)
    End Function
    Friend Shared Function SortResutsByRiskPercentDesc(ByVal a As COptionFinderResult, ByVal b As COptionFinderResult) As Integer
        Return b.RiskPercent.CompareTo(a.RiskPercent)
    End Function
    Friend Shared Function SortResutsByRiskPercentAsc(ByVal a As COptionFinderResult, ByVal b As COptionFinderResult) As Integer
        Return a.RiskPercent.CompareTo(b.RiskPercent)
    End Function
    Friend Shared Function SortResutsByRewardRiskDesc(ByVal a As COptionFinderResult, ByVal b As COptionFinderResult) As Integer
        Return b.RewardRisk.CompareTo(a.RewardRisk)
    End Function
    Friend Shared Function SortResutsByRewardRiskAsc(ByVal a As COptionFinderResult, ByVal b As COptionFinderResult) As Integer
        Return a.RewardRisk.CompareTo(b.RewardRisk)
    End Function

#End Region

End Class
