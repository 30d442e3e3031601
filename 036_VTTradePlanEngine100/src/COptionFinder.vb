Imports System.Drawing

''' <summary>
''' The option finder's search: each option template's long and short plans are laid on the
''' symbol's chain at the current bar, and each candidate is valued with the option model at the
''' target (a price at a time, a range, a double range, or the expiration) against its entry, its
''' risk at the loss level and the margin it takes. The results are ranked by the sort comparers.
''' </summary>
Friend Class COptionFinder

    Private Const SECTION_SETTINGS As String = "OptionFinderSettings"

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
    ''' The candidates of every template; with a fixed trade size nFixedAmount is the quantity, else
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
            Dim colPositions As List(Of CPositionInfo) = CTradePlanUtils.GetPositionInfo(oPlan, moDP)
            If colPositions Is Nothing OrElse colPositions.Count = 0 Then Continue For
            Dim oResult As COptionFinderResult = BuildResult(oTemplate, oDailyDP, moDP, oSettings, aTarget, colPositions, True)
            If oResult Is Nothing Then Continue For
            oResult.LongPlan = bLong
            If oSettings IsNot Nothing AndAlso oSettings.ApplyFilters AndAlso Not PassesFilters(oResult, oSettings) Then Continue For
            colResults.Add(oResult)
        Next
    End Sub

    Private Shared Function PassesFilters(ByVal oResult As COptionFinderResult, ByVal oSettings As IOptionFinderSettings) As Boolean
        If oSettings.MarginMax > 0 AndAlso oResult.Margin > oSettings.MarginMax Then Return False
        If oResult.Margin < oSettings.MarginMin Then Return False
        If oSettings.GainTotalValueMax > 0 AndAlso oResult.TotalValue > oSettings.GainTotalValueMax Then Return False
        If oResult.TotalValue < oSettings.GainTotalValueMin Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Values the positions at the target: the value at entry, the average value over the target
    ''' points (their prices on their dates), the gain in money and against the margin (bMargined) or
    ''' the entry value, the loss at the loss level (the settings' loss amount below the close for a
    ''' long bias, above it for a short one), the reward to risk, and the positions' greeks now.
    ''' Nothing when there is no bar.
    ''' </summary>
    Friend Shared Function BuildResult(ByVal oTemplate As ITradePlanTemplate, ByVal oDailyDP As CNSDPBase, ByVal oDP As CNSDPBase, ByVal oSettings As IOptionFinderSettings, _
                                       ByVal aTarget() As PointF, ByVal colPositions As List(Of CPositionInfo), ByVal bMargined As Boolean) As COptionFinderResult
        Dim oResult As New COptionFinderResult
        Dim oSeries As CNSDPBase = If(oDailyDP, oDP)
        Dim nRec As Integer
        Dim fClose As Single
        Dim dNow As Date
        Dim dValue As Double
        Dim fLossLevel As Single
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
        oResult.MultiplierDate = TargetDate(oSeries, aTarget(aTarget.Length - 1).X, dNow)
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

        fLossLevel = CSng(If(oSettings Is Nothing, 0, oSettings.LossAmount))
        fLossLevel = If(oResult.IsLongBias, fClose - fLossLevel, fClose + fLossLevel)
        oResult.LossLevel = fLossLevel
        oResult.GainDollar = oResult.TotalValue - oResult.ValueAtEntry
        oResult.RiskDollar = Math.Max(0, oResult.ValueAtEntry - CTradeStats.PositionValueWithIV(colPositions, nRec, 0, dNow, dNow, dNow, fClose, fLossLevel, 0))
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
    ''' ones the settings give at bar nRec (bDraw then tells the caller to draw them): a point; a
    ''' range as a 3 by 3 grid between its two prices and now and its time; a double range as a 4 by
    ''' 4 grid over its four prices; the expiration as the close at the nearest expiration.
    ''' </summary>
    Friend Shared Function GetTargetPoints(ByVal bLong As Boolean, ByVal oDP As CNSDPBase, ByVal oSettings As IOptionFinderSettings, ByVal aPoints() As PointF, _
                                           ByVal nRec As Integer, ByVal nDirection As IOptionFinderSettings.enuOptionFinderDirection, ByRef bDraw As Boolean) As PointF()
        Dim nTBO As Integer
        Dim colPoints As New List(Of PointF)

        If aPoints IsNot Nothing AndAlso aPoints.Length > 0 Then
            bDraw = False
            Return aPoints
        End If
        If oDP Is Nothing OrElse oSettings Is Nothing OrElse nRec < 0 OrElse nRec >= oDP.NumRec Then Return Nothing
        nTBO = oDP.TBO(nRec)
        Select Case oSettings.TargetType
            Case IOptionFinderSettings.enuOptionTargetType.enuPoint
                colPoints.Add(New PointF(nTBO + Bars(oSettings.PointTime), FormulaPrice(oSettings.PointPrice, oDP, nRec, bLong)))
            Case IOptionFinderSettings.enuOptionTargetType.enuRange
                Grid(colPoints, nTBO, nTBO + Bars(oSettings.RangeTime2), New Single() {FormulaPrice(oSettings.RangePrice1, oDP, nRec, bLong), FormulaPrice(oSettings.RangePrice2, oDP, nRec, bLong)}, 3)
            Case IOptionFinderSettings.enuOptionTargetType.enuDoubleRange
                Grid(colPoints, nTBO, nTBO + Bars(oSettings.DoubleRangeTime2), New Single() {FormulaPrice(oSettings.DoubleRangePrice1, oDP, nRec, bLong), FormulaPrice(oSettings.DoubleRangePrice2, oDP, nRec, bLong), _
                                                                                              FormulaPrice(oSettings.DoubleRangePrice3, oDP, nRec, bLong), FormulaPrice(oSettings.DoubleRangePrice4, oDP, nRec, bLong)}, 4)
            Case Else
                Dim dExpiration As Date = oDP.Date(nRec).AddMonths(1)
                If oDP.OptionData IsNot Nothing AndAlso oDP.OptionData.HasChain Then
                    For Each oContract As IOptionContract In oDP.OptionData.Chain(True)
                        If oContract.Contract.ExpirationDate >= oDP.Date(nRec) AndAlso oContract.Contract.ExpirationDate < dExpiration Then dExpiration = oContract.Contract.ExpirationDate
                    Next
                End If
                colPoints.Add(New PointF(oDP.ConvertDateToTBO(dExpiration, oDP.Periodicity, oDP.Compression), oDP.Close(nRec)))
        End Select
        bDraw = True
        Return colPoints.ToArray
    End Function

    ''' <summary>nCount by nCount points from (nFromTBO, the lowest price) to (nToTBO, the highest).</summary>
    Private Shared Sub Grid(ByVal colPoints As List(Of PointF), ByVal nFromTBO As Integer, ByVal nToTBO As Integer, ByVal afPrices() As Single, ByVal nCount As Integer)
        Dim fLow As Single = afPrices.Min
        Dim fHigh As Single = afPrices.Max
        For nX As Integer = 0 To nCount - 1
            For nY As Integer = 0 To nCount - 1
                colPoints.Add(New PointF(nFromTBO + CSng(nToTBO - nFromTBO) * nX / (nCount - 1), fLow + (fHigh - fLow) * nY / (nCount - 1)))
            Next
        Next
    End Sub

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
    ''' Evaluates the saved option finder setting sName (a price formula: a number, "n%" of the close
    ''' or "n ATR") at bar nRec: bOffset takes the number as a distance from the close (up for a
    ''' bullish direction, down for a bearish one), bDistance gives the distance itself.
    ''' </summary>
    Friend Shared Function CalculateTargetFormula(ByVal sName As String, ByVal nRec As Integer, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, _
                                                  ByVal bOffset As Boolean, ByVal bDistance As Boolean, ByVal nTargetType As IOptionFinderSettings.enuOptionTargetType, _
                                                  ByVal nDirection As IOptionFinderSettings.enuOptionFinderDirection) As Single
        Dim sFormula As String
        Dim fAmount As Single
        If oDP Is Nothing OrElse nRec < 0 OrElse nRec >= oDP.NumRec Then Return 0
        Dim oIni As New CIni(EvveRen.CDBUtils.BrokerageDBPath, EvveRen.CDBUtils.INITableName)
        sFormula = oIni.LoadData(SECTION_SETTINGS, sName, String.Empty)
        oIni.Dispose()
        fAmount = FormulaAmount(sFormula, oDP, nRec)
        If bDistance OrElse Not bOffset Then
            If bDistance Then Return Math.Abs(fAmount)
            Return fAmount
        End If
        Return If(nDirection = IOptionFinderSettings.enuOptionFinderDirection.enuBearish OrElse nDirection = IOptionFinderSettings.enuOptionFinderDirection.enuNeutralBearish, _
                  oDP.Close(nRec) - fAmount, oDP.Close(nRec) + fAmount)
    End Function

    Private Shared Function FormulaPrice(ByVal sFormula As String, ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal bLong As Boolean) As Single
        Dim fAmount As Single = FormulaAmount(sFormula, oDP, nRec)
        Return If(bLong, oDP.Close(nRec) + fAmount, oDP.Close(nRec) - fAmount)
    End Function

    Private Shared Function FormulaAmount(ByVal sFormula As String, ByVal oDP As CNSDPBase, ByVal nRec As Integer) As Single
        Dim sText As String = If(sFormula, String.Empty).Trim.ToUpperInvariant
        Dim fNumber As Single
        If sText.EndsWith("%") Then
            If Single.TryParse(sText.TrimEnd("%"c), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, fNumber) Then Return oDP.Close(nRec) * fNumber / 100
        ElseIf sText.EndsWith("ATR") Then
            If Single.TryParse(sText.Substring(0, sText.Length - 3).Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, fNumber) Then Return oDP.ATR(nRec) * fNumber
        ElseIf Single.TryParse(sText, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, fNumber) Then
            Return fNumber
        End If
        Return 0
    End Function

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
