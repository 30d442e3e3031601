' Declares the enumerations shared across the program: symbol kinds, real-time feed status and
' fields, chart, script, signal, stop, text-layout and report codes. Most carry a Guid attribute,
' which gives the type a fixed identity for COM interop. Many members are aliases that reuse
' another member's value, so the different names used around the program map to one number. A
' member without an explicit value takes the previous member's value plus one, so inserting or
' reordering members renumbers everything after them. Some enums are bit sets combined with Or and
' tested with And; the others are plain codes compared with =.
Option Strict On
Option Explicit On
''' <summary>
''' Symbol kinds. No member has the value 0, so a new variable of this type, which starts at 0,
''' matches none of them; enuSymbolTypeInvalid and its alias enuNone are -1. Because most values
''' carry several names, ToString and Enum.GetName may return any one of them, so compare values
''' rather than names.
''' </summary>
<System.Runtime.InteropServices.Guid("14677085-5444-4430-915E-61D0874D94AB")> _
Public Enum enuSymbolType
    enuSymbolTypeInvalid = -1
    enuSymbolTypeStock = 1
    enuSymbolTypeGroup = 2
    enuSymbolTypeIndex = 3
    enuSymbolTypeStockSpread = 4
    enuSymbolTypeCommodity = 5
    enuSymbolTypeFuture = 6
    enuSymbolTypeFutureSpread = 7
    enuSymbolTypeFund = 8
    enuSymbolTypeComposite = 9
    enuSymbolTypeOption = 10
    enuSymbolTypeForex = 11
    enuSymbolTypeForexBase = 12
    enuSymbolTypeOptionableEquity = 13
    enuSymbolTypeOptionableEquityV2 = 14
    ' Names the other parts use for the members above
    SYMBOL_STOCK = enuSymbolTypeStock
    SYMBOL_FUTURE = enuSymbolTypeFuture
    [Option] = enuSymbolTypeOption
    Stock = enuSymbolTypeStock
    enuComposite = enuSymbolTypeComposite
    Future = enuSymbolTypeFuture
    enuIndex = enuSymbolTypeIndex
    enuFutureSpread = enuSymbolTypeFutureSpread
    enuOption = enuSymbolTypeOption
    FutureSpread = enuSymbolTypeFutureSpread
    StockSpread = enuSymbolTypeStockSpread
    eFUTURE = enuSymbolTypeFuture
    eStock = enuSymbolTypeStock
    eForex = enuSymbolTypeForex
    Forex = enuSymbolTypeForex
    eOption = enuSymbolTypeOption
    stOption = enuSymbolTypeOption
    CommodityFutures = enuSymbolTypeCommodity
    CommonStock = enuSymbolTypeStock
    Equity = enuSymbolTypeStock
    nstEquity = enuSymbolTypeStock
    FuturesSymbol = enuSymbolTypeFuture
    Indexes = enuSymbolTypeIndex
    MutualFund = enuSymbolTypeFund
    SYMBOL_MUTUALFUND = enuSymbolTypeFund
    OptionContract = enuSymbolTypeOption
    Options = enuSymbolTypeOption
    enuOptions = enuSymbolTypeOption
    SYMBOL_FX = enuSymbolTypeForex
    eFX = enuSymbolTypeForex
    ForexType = enuSymbolTypeForex
    enuNone = enuSymbolTypeInvalid
    Market = enuSymbolTypeIndex
    enuSpread = enuSymbolTypeStockSpread
    GeneralSymbol = enuSymbolTypeStock
    enuSingle = enuSymbolTypeStock
    enuSecurity = enuSymbolTypeStock
    enuActive = enuSymbolTypeStock
    enuClassification = enuSymbolTypeGroup
    ' Members the other parts use that this list lacked
    SYMBOL_BATS_ETFS = 15
    SYMBOL_NYSE_EURONEXT_ETFS = 16
    SYMBOL_INDEXOPTION = 17
    BUILDING_BLOCKS = 20
    CASH_CONTRIBUTION = 21
    enuOptionSpread = 22
    enuCustom = 23
    enuSynthetic = 24
    enuContinuousContainer = 25
    enuStockDividendAdjusted = 26
    enuMergerAdjusted = 27
    CryptoCFD = 28
    enuCombination = 29
    enuFundDerivative = 30
    SymbolType_OptionPointer = enuSymbolTypeOption
    FutureCFD = 31
    enuImplVol = 32
    enuOptionsModeled = 33
    enuFundamental = 34
    ' Names the other parts use for the members just added
    IndexOption = SYMBOL_INDEXOPTION
    eCUSTOM = enuCustom
End Enum

''' <summary>
''' Only Failure, NotInitialized and Success have explicit values. The rest count up from Success,
''' so enuRTServerClosed is 2 and enuRTReconnecting is 14, and inserting a member shifts every later
''' code. A new variable starts at 0, which is enuRTNotInitialized.
''' </summary>
<System.Runtime.InteropServices.Guid("CE579D63-230F-4132-BF60-B4539626A882")> _
Public Enum enuRTStatusCode
    enuRTFailure = -1
    enuRTNotInitialized = 0
    enuRTSuccess = 1
    enuRTServerClosed
    enuRTLogoff
    enuRTLogonFailed
    enuRTLogonOK
    enuRTMaxConnectionsReached
    enuRTUserNotFound
    enuRTPasswordNotFound
    enuRTSymbolNotFound
    enuRTTimeout
    enuRTConnectFailed
    enuRTInitializePending
    enuRTDisconnected
    enuRTReconnecting
End Enum

''' <summary>
''' Numbered from 1 in implicit steps, ending with enuRTAskTime at 22. No member is 0, so an unset
''' value names no statistic.
''' </summary>
<System.Runtime.InteropServices.Guid("07C5B08D-41B7-4519-9CD3-20BF1EA1A4E8")> _
Public Enum enuRTStatistic
    enuRTOpen = 1
    enuRTHigh
    enuRTLow
    enuRTLast
    enuRTPrevClose
    enuRTBid
    enuRTAsk
    enuRTVolume
    enuRTOpenInt
    enuRTTradeSize
    enuRTBidSize
    enuRTAskSize
    enuRTBidExchange
    enuRTAskExchange
    enuRTTradeTime
    enuRT52WeekHigh
    enuRT52WeekLow
    enuRTNet
    enuRTNetPct
    enuRTBidIndicator
    enuRTBidTime
    enuRTAskTime
End Enum

<System.Runtime.InteropServices.Guid("AB55357C-8264-47CF-9A2F-987A9562331A")> _
Public Enum enuRTStartup
    enuAlways = 0   ' RTStartup = Always
    enuRTProfile = 1 ' Use ARM/RT profile
    enuManual = 2    'Manual
End Enum
''' <summary>
''' enuInvalid is -1, so a new variable starts at 0, which is enuStocks and not enuInvalid.
''' </summary>
<System.Runtime.InteropServices.Guid("E1A02164-98C9-406B-B56C-3239F5B38176")> _
Public Enum enuProfileType
    enuInvalid = -1
    enuStocks = 0
    enuFutures = 1
    enuFunds = 2
End Enum


''' <summary>
''' Back through FrontFront take 0 to 3 implicitly, and the explicit 4 of
''' genuZOrderChartAndDataPanel continues that run. A member inserted among the first four would
''' push enuZOrderFrontFront to 4, where it would collide with it.
''' </summary>
<System.Runtime.InteropServices.Guid("2A1394D8-9824-442C-9D37-244063253DB6")> _
Public Enum enuZOrder
    enuZOrderBack
    enuZOrderMiddle
    enuZOrderFront
    enuZOrderFrontFront
    ' Members the other parts use that this list lacked
    genuZOrderChartAndDataPanel = 4
End Enum
''' <summary>
''' Each service is one bit. enuServiceAll is &amp;H0FFFF&amp;, which is 65535 and sets those three
''' bits plus every other bit up to bit 15, so (x And enuServiceHistorical) &lt;&gt; 0 holds for
''' enuServiceAll. The trailing &amp; makes the literal a Long, and its value fits the Integer base
''' type.
''' </summary>
<System.Runtime.InteropServices.Guid("070E4942-AB1E-4DCC-B3BC-A20D25C4D990")> _
Public Enum enuService
    enuServiceQuotes = &H1
    enuServiceIntraday = &H2
    enuServiceHistorical = &H4
    enuServiceAll = &H0FFFF&
End Enum

''' <summary>
''' FlagsAttribute marks these as combinable bits: enuRealTime Or enuEndOfDay is 3, and ToString
''' prints both names. enuUndefined is 0, which is the empty set and the default.
''' </summary>
<System.Runtime.InteropServices.Guid("08A8EF9E-C74F-4874-BC82-D895EEEF5A50"), System.FlagsAttribute()> _
Public Enum enuMarketType
    enuUndefined = 0
    enuRealTime = &H1
    enuEndOfDay = &H2
    enuWeekly = &H4
    enuMonthly = &H8
End Enum

''' <summary>
''' enuTransformDailyWeeklyMonthly (&amp;H6) is DailyWeekly Or WeeklyMonthly. The EMA members add
''' bit &amp;H20, which has no member of its own: &amp;H24 is &amp;H20 Or WeeklyMonthly, and
''' &amp;H26 is &amp;H20 Or &amp;H6. So the test (x And enuTransformWeeklyMonthly) &lt;&gt; 0 is
''' true for all four members that hold &amp;H4.
''' </summary>
<System.Runtime.InteropServices.Guid("2A0905B5-BCA2-4FD1-91DD-DC191D818E61"), System.FlagsAttribute()> _
Public Enum enuPatChartTransform
    enuTransformNone = &H0
    enuTransformCopy = &H1
    enuTransformDailyWeekly = &H2
    enuTransformWeeklyMonthly = &H4
    enuTransformDailyWeeklyMonthly = &H6
    enuTransformWeeklyMonthlyEMA = &H24
    enuTransformDailyWeeklyMonthlyEMA = &H26
End Enum
<System.Runtime.InteropServices.Guid("CB7DC0BC-3991-4187-AAEF-C8FFA981AC9A")> _
Public Enum enuSimulationPeriod
    enuBackTest = 0
    enuForwardTest = 1
    enuBoth = 2
    enuDateRange = 3
End Enum
<System.Runtime.InteropServices.Guid("32D0D79C-A99C-4807-97CB-1C4BB71F033A")> _
Public Enum enuReleaseType
    ALPHARELEASE = 0
    BETARELEASE = 1
    AUTOBUILD = 2
    PRERELEASE = 3
    OFFICIALRELEASE = 4
    ' Names the other parts use for the members above
    enuReleaseTypeRelease = OFFICIALRELEASE
End Enum

''' <summary>
''' enuTrident has no explicit value and follows enumQuad, so it is 2.
''' </summary>
<System.Runtime.InteropServices.Guid("BF07AC8F-A19C-41A5-A6BE-76DE93C94D0A")> _
  Public Enum enuPartitionType
    enumGrid = 0
    enumQuad = 1
    enuTrident
End Enum

''' <summary>
''' Undefined is 0 and so is the default. The rest run implicitly from ChartingNavigation at 1 to
''' FormTradeList at 9.
''' </summary>
<System.Runtime.InteropServices.Guid("FB06381F-101A-4B7D-A1DB-424157D3BDC5")> _
Public Enum enuLoadChartSource
    Undefined = 0
    ChartingNavigation
    LinksPanel
    PortfolioViewer
    ScanPanel
    TradeManager
    WatchPanel
    DialogPortfolioPerformance
    DialogScanSettings
    FormTradeList
End Enum
<System.Runtime.InteropServices.Guid("E60C9171-0841-4392-A372-4EDBA2F0BEE8")> _
Public Enum enuIndicatorNumberType
    enuIndicatorNumberNone = 0
    enuIndicatorNumberSingle
    enuIndicatorNumberSpread
    enuIndicatorNumberRatio
End Enum

''' <summary>
''' There are no explicit values: enuSystemClassOscillator is 0, so a new or unset variable reads as
''' Oscillator, and there is no separate "none" value. Divergence is 4.
''' </summary>
<System.Runtime.InteropServices.Guid("F86A4C69-7EFA-4B78-8F18-57A0AD58F6B2")> _
Public Enum enuSystemClass
    enuSystemClassOscillator
    enuSystemClassMovingAverage
    enuSystemClassTrend
    enuSystemClassPattern
    enuSystemClassDivergence
End Enum

''' <summary>
''' Shorts is 1, Longs is 2 and Both is 3, so Both equals enuShorts Or enuLongs, though the type
''' carries no FlagsAttribute. The value 0 names no member.
''' </summary>
<System.Runtime.InteropServices.Guid("27EA9876-7CAE-43DF-AD65-3023A85ADBBF")> _
Public Enum enuTradeTypes
    enuShorts = 1
    enuLongs
    enuBoth
End Enum

<System.Runtime.InteropServices.Guid("D7474BFD-0094-4BB9-BF4D-8DC90B2521B4")> _
Public Enum enuVotingStrategy
    enuVotingStrategyClassicOT = 0
    enuVotingStrategySystemsOnly
    enuVotingStrategyARM2R2
    enuVotingStrategyARM2R3
    enuVotingStrategyARM2R4
End Enum


''' <summary>
''' enuRecalcChartAll is 1 Or 2, which is 3, so testing (x And enuRecalcChartRefresh) &lt;&gt; 0 is
''' true for both Refresh and All.
''' </summary>
<System.Runtime.InteropServices.Guid("FB3A88D0-8B27-43E9-B979-96F9B476FDAF")> _
Public Enum enuRecalcChart
    enuRecalcChartSystemPlot = 1
    enuRecalcChartRefresh = 2
    enuRecalcChartAll = enuRecalcChartSystemPlot Or enuRecalcChartRefresh
End Enum
    ''' <summary>
    ''' enuScanListAll is 0 and thus the default; the implicit run ends with enuScanListFocusList at
    ''' 4.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("A71DF584-17A2-4182-817C-0B7FD6C8189B")> _
Public Enum enuScanList
        enuScanListAll = 0
        enuScanListCurrent
        enuScanListMySymbols   ' Watch List
        enuScanListSpecific
        enuScanListFocusList
    End Enum

    <System.Runtime.InteropServices.Guid("000134DF-8BFE-4C41-9CF2-8922BC3A584D")> _
    Public Enum enuMatchFuncForm
        enuInvalid = 0
        enuProperty = 1
        enuFunction = 2
    End Enum

    ''' <summary>
    ''' After enuCompileAll = 1, every member counts up by one, ending with
    ''' enuCompileQuickIndicators at 23; TempProject and Screen take 24 and 25 explicitly to follow
    ''' it. Inserting a member anywhere in the implicit run would shift the later values and make
    ''' enuCompileQuickIndicators collide with TempProject at 24.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("781EDF07-81A8-4423-9A02-70A556B9BB1F")> _
Public Enum enuVBACompileProject
        enuCompileInvalid = 0
        enuCompileAll = 1
        enuCompileAllUserDefined
        enuCompileAllUserDefinedGlobal
        enuCompileAllLists
        enuCompileAllStrategies
        enuCompileAllColorCharts
        enuCompileAllTradePlans
        enuCompileAllSetups
        enuCompileGlobal
        enuCompileOuterloop
        enuCompileUserDefined
        enuCompileLists
        enuCompileStrategies
        enuCompileColorCharts
        enuCompileTradePlans
        enuCompileSetups
        enuCompileOptionTargets
        enuCompileTradeScopes
        enuCompileDynamicTrends
        enuCompileDSSSignalRanks
        enuCompileDSSMarketFilters
        enuCompileAlerts
        enuCompileQuickIndicators
        ' Names the other parts use for the members above
        TradePlan = enuCompileTradePlans
        enuStrategyScript = enuCompileStrategies
        ' Members the other parts use that this list lacked
        TempProject = 24
        Screen = 25
    End Enum


    ''' <summary>
    ''' enuStartEnum and enuEndEnum are aliases that mark the first (1) and last (21) of the
    ''' choosable types, so a range from one to the other covers exactly those. enuSystem follows
    ''' the alias enuStartEnum and so is 2. A new choosable type placed after enuQuickIndicator
    ''' needs enuEndEnum re-pointed to it; otherwise it would fall outside the range and share 22
    ''' with enuAny, which is implicitly enuEndEnum + 1.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("5BDF702C-4CA0-4DCD-834D-BA27B7121456")> _
Public Enum enumVBAScriptType
        enuInvalid = 0
        'List choosable types here
        enuIndicator = 1
        enuStartEnum = enuIndicator
        enuSystem
        enuStop
        enuFloatFunc
        enuBoolFunc
        enuTechFormula
        enuColorChartsFunc
        enuNamedFormulas
        enuOmniPilot
        enuFilter
        enuTradePlans
        enuMeasurement
        enuSetupFunc
        enuOptionTarget
        enuTradeScopeFloat
        enuTradeScopeBool
        enuDynamicTrendFunc
        enuDSSSignalRankFunc
        enuDSSMarketFilterFunc
        enuAlertFunc
        enuQuickIndicator
        enuEndEnum = enuQuickIndicator
        'List other (unchoosable types here)
        enuAny
        ' Names the other parts use for the members above
        Strategy = enuSystem
        vbaScriptStrategy = enuSystem
        Formula = enuTechFormula
        CAction = enuTradePlans
    End Enum

    ''' <summary>
    ''' All ten values are explicit, 0 to 9, so reordering these lines does not renumber them.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("FB10E0E6-50DE-4FAE-8356-8E14090CB65C")> _
    Public Enum enuSymbolTestPriority
        enuPriorityChart = 0
        enuPriorityManualTest = 1
        enuPriorityTrain = 2
        enuPriorityBulkChartPendingSignal = 3
        enuPriorityBulkChartOpenTrade = 4
        enuPriorityBulkPendingSignal = 5
        enuPriorityBulkOpenTrade = 6
        enuPriorityBulkChartNoPendingSignal = 7
        enuPriorityBulkNewSignal = 8
        enuPriorityBulk = 9
    End Enum
    <System.Runtime.InteropServices.Guid("F71E8FDC-4D4E-421C-9A7E-A408EE3086C4")> _
    Public Enum enuNamedFormulaSignalsType
        enuNamedFormulaSignalsNone = 0
        enuNamedFormulaSignalsBoth
        enuNamedFormulaSignalsLE
        enuNamedFormulaSignalsLX
        enuNamedFormulaSignalsSE
        enuNamedFormulaSignalsSX
    End Enum
    ''' <summary>
    ''' Both is 0 and the default. [Long] and [Short] are bracketed because Long and Short are VB
    ''' keywords; they alias 1 and 2.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("ABF16B51-6781-4695-883E-83F685929340")> _
    Public Enum enuSignalAlertDirections
        Both = 0
        SigLong
        SigShort
        ' Names the other parts use for the members above
        [Long] = SigLong
        [Short] = SigShort
    End Enum

    ''' <summary>
    ''' Every non-alias member is a distinct bit, so values combine with Or and are tested with And;
    ''' for example, enuSignalsLong Or enuSignalsPendingShort is &amp;H2001. The type has no
    ''' FlagsAttribute, so ToString on such a combination gives the number. Bits &amp;H80 and
    ''' &amp;H100 are not assigned.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("10FFA2B4-071A-4A4A-928E-6735BF90DA88")> _
    Public Enum enuSignals
        enuSignalsNone = 0
        enuSignalsLong = &H1
        enuSignalsShort = &H2
        enuSignalsExit = &H4
        enuSignalsReinforcingLong = &H200
        enuSignalsReinforcingShort = &H400
        enuSignalsTradingLong = &H4000
        enuSignalsTradingShort = &H8000&
        enuSignalsPendingLong = &H1000
        enuSignalsPendingShort = &H2000
        enuSignalsPendingExit = &H800
        ' Names the other parts use for the members above
        NewSignalLong = enuSignalsLong
        NewSignalShort = enuSignalsShort
        ReinforcingSignalLong = enuSignalsReinforcingLong
        ReinforcingSignalShort = enuSignalsReinforcingShort
        FormingSignalLong = enuSignalsPendingLong
        FormingSignalShort = enuSignalsPendingShort
        LastInSignalLong = enuSignalsTradingLong
        LastInSignalShort = enuSignalsTradingShort
        BuyEntry = enuSignalsLong
        SellEntry = enuSignalsShort
        BuyReinforce1 = enuSignalsReinforcingLong
        SellReinforce1 = enuSignalsReinforcingShort
        enuBuySymbolSignal = enuSignalsLong
        enuSellSignal = enuSignalsShort
        enuExitSignal = enuSignalsExit
        ' Members the other parts use that this list lacked
        BuyEntrySoft = &H8
        BuyReinforce1Soft = &H10
        SellEntrySoft = &H20
        SellReinforce1Soft = &H40
    End Enum

    ''' <summary>
    ''' There are no explicit values: enuAccumDist is 0 and enuSignalsList is 31, and each member's
    ''' number is its position, so inserting one renumbers all that follow. The member enuSignals is
    ''' separate from the enuSignals enumeration and is reached as enuAlertType.enuSignals.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("5F39F379-8AAB-44b1-A253-5B1CF5B3BF7B")> _
    Public Enum enuAlertType
        enuAccumDist
        enuAMA
        enuBollingerBands
        enuDataCallout
        enuDataCalloutList
        enuDataCrossOver
        enuDataCrossOverList
        enuDynamicTrends
        enuDynamicTrendsList
        enuDSS
        enuDSSList
        enuEasyTrend
        enuEasyTrendList
        enuEaseOfMovement
        enuIncementalTrendLine
        enuPatterns
        enuPatternsList
        enuMoneyFlowIndex
        enuPivotPoint
        enuRangeBound
        enuStatisticalAction
        enuStatisticalBandWidth
        enuStochastic
        enuStochasticSignalGenerator
        enuStochasticMomentumIndex
        enuStopLimit
        enuSupportResistance
        enuTrendLine
        enuValueObjectAverage
        enuValueObjectOscillator
        enuSignals
        enuSignalsList
    End Enum

    ''' <summary>
    ''' The alignment values overlap rather than each being one bit: enuTextFormatLeft is &amp;H0
    ''' And &amp;H8, which is 0, and enuTextFormatRight is &amp;H2 And &amp;HA, which is 2, while
    ''' enuTextFormatCenter is &amp;H1 Or &amp;H4, which is 5. From enuTextFormatWordBreak on, each
    ''' option is one bit to be added with Or. Every value matches the same-named member of
    ''' enuTextFormat.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("0023DFCB-69E9-4bd0-85CF-4F740CC079F5")> _
    Public Enum enuPlotStetToolBarTextFormat
        enuTextFormatLeftTop = &H0
        enuTextFormatLeftBottom = &H8
        enuTextFormatLeft = enuTextFormatLeftTop And enuTextFormatLeftBottom
        enuTextFormatTop = enuTextFormatLeftTop
        enuTextFormatRightTop = &H2
        enuTextFormatRightBottom = &HA
        enuTextFormatRight = enuTextFormatRightTop And enuTextFormatRightBottom
        enuTextFormatBottom = enuTextFormatLeftBottom
        enuTextFormatHCenter = &H1
        enuTextFormatVCenter = &H4
        enuTextFormatCenter = enuTextFormatHCenter Or enuTextFormatVCenter
        enuTextFormatWordBreak = &H10
        enuTextFormatSingleLine = &H20
        enuTextFormatExpandTabs = &H40
        enuTextFormatTabStop = &H80
        enuTextFormatNoClip = &H100
        enuTextFormatExternalLeading = &H200
        enuTextFormatCalcRect = &H400
        enuTextFormatNoPrefix = &H800
        enuTextFormatPathEllipsis = &H4000
        enuTextFormatEndEllipsis = &H8000&
        enuTextFormatWordEllipsis = &H40000
    End Enum

    <System.Runtime.InteropServices.Guid("2AD8CBF1-5433-4836-8D34-AF89C8EFBA92")> _
    Public Enum enuPlotStetPosition
        enuCenter = 0
        enuLeft = 1
        enuRight = 2
        enuAbove = 3
        enuBelow = 4
        enuChartTopLeft = 5
        enuChartBottomCenter = 6
        enuChartTopCenter = 7
        enuChartBottomRight = 8
        enuChartBottomLeft = 9
    End Enum

    <System.Runtime.InteropServices.Guid("18D1CC8A-845E-4c3c-A658-DAE2FDF6B748")> _
    Public Enum enuPlotStetStyle
        enuRegular = 0
        enuBold = 1
        enuItalic = 2
        enuBoldItalic = 3
    End Enum
<System.Runtime.InteropServices.Guid("F84A1BC5-CBED-478f-8383-B3FDF59653BB")> _
Public Enum enuCandleStylePlotStyle
        enuCandleStyleOHLC = 0
        enuCandleStyleClose = 1
        enuCandleStyleLine = 2
        enuCandleStyleCurve = 3
        enuCandleStyleBoltLine = 4
        enuCandleStyleDots = 5
    End Enum

    ''' <summary>
    ''' The values are implicit, 0 to 3: enuHighest2 is 2 and enuHighest1 is 3, so comparing by
    ''' number ranks enuHighest1 above enuHighest2.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("DE00F8B9-0772-465A-A4D3-DFD8A1626A9E")> _
Public Enum enumNotifyPriority
        enuLowest = 0
        enuMedium
        enuHighest2
        enuHighest1
    End Enum

    <System.Runtime.InteropServices.Guid("60355DCF-483B-47B6-A4AB-153277993A0F")> _
Public Enum enumRunType
        enuPartialRun = 1
        enuFullRun = 2
    End Enum

    ''' <summary>
    ''' enuSystemPlotTypeNone is -1, so a new variable starts at 0, which is enuSystemPlotTypeFull;
    ''' Annotation is 1 and Both is 2.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("769F3030-6A0D-4349-9B8E-77C1323C443E")> _
 Public Enum enuSystemPlotType
        enuSystemPlotTypeNone = -1
        enuSystemPlotTypeFull = 0
        enuSystemPlotTypeAnnotation
        enuSystemPlotTypeBoth
    End Enum

    <System.Runtime.InteropServices.Guid("FDB735F6-0C27-4CBF-934B-BB8CFF351775")> _
 Public Enum enuSystemPalette
        enuSystemPaletteGreen = 0
        enuSystemPaletteBrightPurple
        enuSystemPaletteDarkRed
        enuSystemPaletteDarkGrey
        enuSystemPaletteBrightRed
        enuSystemPaletteWhite
        enuSystemPaletteBlue
    End Enum

    <System.Runtime.InteropServices.Guid("602109D4-A6B9-42F5-8962-F3B198ABDDB1")> _
 Public Enum enuSystemSignalsMethod
        enuSystemSignalsMethodOFF = 0
        enuSystemSignalsMethodANY
        enuSystemSignalsMethodALL
        enuSystemSignalsMethodPERCENT
    End Enum

    ''' <summary>
    ''' As Short gives a 16-bit base type, so every value must fit in a Short; the codes run
    ''' explicitly from 100 to 111.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("3849EB02-F2A3-4156-9EED-E08B6B807339")> _
Public Enum enuTrendlineProp As Short
        enuLinePropStyle = 100
        enuLinePropWidth = 101
        enuLinePropColor = 102
        enuLinePropDate1 = 103
        enuLinePropDate2 = 104
        enuLinePropPrice1 = 105
        enuLinePropPrice2 = 106
        enuLinePropTag = 107
        enuLinePropAlert = 108
        enuLinePropAlertEnabled = 109
        enuGraphPoints = 110
        enuInRange = 111
    End Enum
    <System.Runtime.InteropServices.Guid("DC1D8F9A-5018-473c-ADD6-D87F6C2A014A")> _
 Public Enum enuDataType
        enuDataTypeEOD = 0
        enuDataTypeRT
    End Enum

    ''' <summary>
    ''' Each value is its position from 0: enuDataValueClose is 6, enuDataValueVolume is 7 and
    ''' enuDataValueAHPrice is 18. The members marked as not used still hold their slots, so
    ''' removing one would renumber the rest.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("2BE31B90-BA12-40f3-A229-6C895DC1489A")> _
Public Enum enuDataValue
        enuDataValueBid = 0
        enuDataValueAsk
        enuDataValueLast
        enuDataValueOpen
        enuDataValueLow
        enuDataValueHigh
        enuDataValueClose
        enuDataValueVolume
        enuDataValuePredClose
        enuDataValuePredHigh
        enuDataValuePredLow
        enuDataValueONOpen             ' not presently used
        enuDataValueONClose            ' not presently used
        enuDataValueTickVolume
        enuDataValue_52wkLow
        enuDataValue_52wkLowDate
        enuDataValue_52wkHigh
        enuDataValue_52wkHighDate
        enuDataValueAHPrice
    End Enum

    ''' <summary>
    ''' Open is 0, High 1, Low 2 and Last 3. This order differs from enuDataValue, where Low (4)
    ''' comes before High (5), so the two cannot be converted into each other by number.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("C325BA8D-D9BE-4af3-A83E-6EC6CD848B1E")> _
    Public Enum enuOHLCData
        enuOpen = 0
        enuHigh
        enuLow
        enuLast
    End Enum


    <System.Runtime.InteropServices.Guid("62684C79-5F11-40f2-88D7-0E21C5972EA9")> _
    Public Enum enuOptionTargetMethod
        enuOptionTargetReturn = 0
        enuOptionTargetStockPrice
    End Enum

    ''' <summary>
    ''' enuPriceDerived is -1, so a new variable starts at 0, which is enuPriceDefined.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("4FC2EAB6-0FF7-4e9b-A76F-FD64F3120607")> _
Public Enum enuPositionDefinition
        enuPriceDerived = -1
        enuPriceDefined = 0
        enuSymbolDefined = 1
    End Enum

    <System.Runtime.InteropServices.Guid("0346AC85-5F9D-4955-BB3D-B899CE8104CE")> _
    Public Enum enuSortType
        enuDataSingle = 0
        enuDataInteger
        enuDataString
    End Enum

    ''' <summary>
    ''' Several names share a value: Left, Top and NoUpdateCP are all 0, so none of them can be
    ''' detected with And. enuTextAlignCenter (&amp;H6) contains the Right bit &amp;H2, and
    ''' enuTextAlignBaseLine (&amp;H18) contains the Bottom bit &amp;H8. So (x And
    ''' enuTextAlignRight) &lt;&gt; 0 is also true for Center; test Center and BaseLine first, or
    ''' compare the masked value with =.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("7F69493C-308D-4DB5-A1AD-6439026AA497")> _
Public Enum enuTextAlign
        enuTextAlignLeft = &H0
        enuTextAlignRight = &H2
        enuTextAlignCenter = &H6
        enuTextAlignTop = &H0
        enuTextAlignBottom = &H8
        enuTextAlignBaseLine = &H18
        enuTextAlignNoUpdateCP = &H0
        enuTextAlignUpdateCP = &H1
    End Enum

    ''' <summary>
    ''' The values are the same as in enuPlotStetToolBarTextFormat, plus three genu aliases: Bottom
    ''' (8), HCenter (1) and VCenter (4).
    ''' </summary>
    <System.Runtime.InteropServices.Guid("CAC4041E-EFC1-4CA9-98BF-6239EBA7BC9B")> _
    Public Enum enuTextFormat
        enuTextFormatLeftTop = &H0
        enuTextFormatLeftBottom = &H8
        enuTextFormatLeft = enuTextFormatLeftTop And enuTextFormatLeftBottom
        enuTextFormatTop = enuTextFormatLeftTop
        enuTextFormatRightTop = &H2
        enuTextFormatRightBottom = &HA
        enuTextFormatRight = enuTextFormatRightTop And enuTextFormatRightBottom
        enuTextFormatBottom = enuTextFormatLeftBottom
        enuTextFormatHCenter = &H1
        enuTextFormatVCenter = &H4
        enuTextFormatCenter = enuTextFormatHCenter Or enuTextFormatVCenter
        enuTextFormatWordBreak = &H10
        enuTextFormatSingleLine = &H20
        enuTextFormatExpandTabs = &H40
        enuTextFormatTabStop = &H80
        enuTextFormatNoClip = &H100
        enuTextFormatExternalLeading = &H200
        enuTextFormatCalcRect = &H400
        enuTextFormatNoPrefix = &H800
        enuTextFormatPathEllipsis = &H4000
        enuTextFormatEndEllipsis = &H8000&
        enuTextFormatWordEllipsis = &H40000
        ' Names the other parts use for the members above
        genuTextBottom = enuTextFormatBottom
        genuTextHCenter = enuTextFormatHCenter
        genuTextVCenter = enuTextFormatVCenter
    End Enum

    <System.Runtime.InteropServices.Guid("8B638795-1CA1-40FF-87EF-7C4BB9E804FA")> _
Public Enum enumShutdownMethod
        enuFileExit = 0
        enuExitOT
        enuUnload
        enuEnd
        enuExitProcess
        enuWMCLOSE
    End Enum


    <System.Runtime.InteropServices.Guid("CF596B47-13A4-4AB1-BDB3-51279C21B45F")> _
Public Enum enuTargetMethod
        enuTargetFibonacci = 0  ' Retr or Speed Res
        enuTargetTirone         ' Trirone Levels
        enuTargeFibExtensions   ' Fib Extensions or speed extensions, W1 to W2
        enuTargetCustom         ' User entered target
    End Enum

    <System.Runtime.InteropServices.Guid("1A820C3B-14AD-4405-84D1-E108E69EE997")> _
Public Enum enuTargetMode
        enuNone = 0   ' no targets
        enuLong       ' long position active
        enuShort      ' short position active
        enuAuto       ' Auto solution active
    End Enum

    ''' <summary>
    ''' enuTermNone, along with None and enuNone, is -1, so a new variable starts at 0, which is
    ''' enuTermShort. Medium and Long are 1 and 2, and Any and genuTermAverage take 3 and 4
    ''' explicitly to follow them.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("59713B68-4680-460E-A43F-AA68636A312A")> _
Public Enum enuTerm
        enuTermNone = -1
        enuTermShort = 0
        enuTermMedium
        enuTermLong
        ' Names the other parts use for the members above
        None = enuTermNone
        enuNone = enuTermNone
        ' Members the other parts use that this list lacked
        Any = 3
        genuTermAverage = 4
    End Enum

    <System.Runtime.InteropServices.Guid("6079E2DD-823E-4C3B-92A0-15E9A0D07A99")> _
Public Enum enuTestPeriodType
        enuTestPeriodTypeFloating = 0
        enuTestPeriodTypeFixed
    End Enum

    <System.Runtime.InteropServices.Guid("B6748EF3-8E14-4196-AFD0-8FE458755388")> _
 Public Enum enuTrackType
        enuTrackTypeVote = 0
        enuTrackTypeSystem
        enuTrackTypeFilter
    End Enum

    <System.Runtime.InteropServices.Guid("920F1EB2-3383-4C1A-8301-6852532D7421")> _
 Public Enum enuTradingSession
        enuInvalid = 0
        enuRTH = 1
        enuPreMarket = 2
        enuPostMarket = 3
    End Enum

    ''' <summary>
    ''' No member is 0, so a new variable names no unit. PointsValue shares 1 with enuUnitPrice.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("8527B2E5-1AA3-418D-A573-A71D4BE97477")> _
 Public Enum enuUnitType
        enuUnitPrice = 1
        enuUnitReturn = 2
        ' Names the other parts use for the members above
        PointsValue = enuUnitPrice
    End Enum

    ''' <summary>
    ''' Apart from enuInvalid, the values are single bits (1, 2, 4 and 8), so classes can be
    ''' combined with Or; for example, enuETF Or enuOptionable is 12. enuInvalid is 0, the default,
    ''' and has no bit.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("3BD46D47-44AF-43A3-9934-D7569493F305")> _
Public Enum enuSymbolClass
        enuInvalid = 0
        enuDefault = 1
        enuGroup = 2
        enuETF = 4
        enuOptionable = 8
    End Enum

    ''' <summary>
    ''' Each command is one bit, from 1 up to &amp;H4000, so a request combines them with Or and
    ''' tests each one with And; for example, enuSymbolAnalyze Or enuSymbolRunStrategies is 96. No
    ''' member is 0, so 0 requests nothing by name.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("001E105F-43A6-4ABD-ACDE-5FA453183E52")> _
   Public Enum enuSymbolCommand
        enuSymbolOnlyProcessIfExistingAsChart = 1
        enuInterpretSymbolAsCommand = 2
        enuSymbolCopyDataFields = 4
        enuSymbolDownloadDataOnDemand = 8
        enuSymbolDownloadDataForced = 16
        enuSymbolAnalyze = 32
        enuSymbolRunStrategies = 64
        enuSymbolRunPatterns = 128
        enuSymbolAnalyzeForceBT = &H100
        enuSymbolAnalyzeAsNeeded = &H200
        enuSymbolCacheData = &H400
        enuSymbolCalculateIndicatorColumns = &H800
        enuSymbolCalculateEasyColumns = &H1000
        enuSymbolUpdateOptionChain = &H2000
        enuSymbolUpdateOptionModeledData = &H4000
    End Enum
    <System.Runtime.InteropServices.Guid("B490B04D-8083-4F62-9514-36FCAA527C91")> _
    Public Enum enuSymbolSource
        enuPortfolio 'list of positions
        enuSymbolList 'list of symbols
        enuSymbol  'individual symbol
    End Enum

    ''' <summary>
    ''' None is 0 and so the default. This enum and enuSymPairRatioMethod carry no Guid attribute,
    ''' unlike the others.
    ''' </summary>
    Public Enum enuSpreadOperation
        None = 0
        Addition
        SubtractionAB
        SubtractionBA
        Multiplication
        DivisionAB
        DivisionBA
    End Enum

    Public Enum enuSymPairRatioMethod
        PriceRatio = 0
        BetaRatio
        Division
        ATRRatio
        SDRRatio
    End Enum

    ''' <summary>
    ''' These are codes in steps of &amp;H10, not single bits: enuStopFixedLoss (&amp;H30) equals
    ''' Reversing Or SystemDefined, so compare them with = rather than And. STOPS_NOT_USED is 0, the
    ''' value every new variable starts with.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("D3DC732E-4D60-45E9-84A1-8D0710F95220")> _
    Public Enum enuStops
        enuStopReversing = &H10
        enuStopSystemDefined = &H20
        enuStopFixedLoss = &H30
        enuStopLossPivot = &H40
        enuStopInactivity = &H50
        enuStopFixedProfit = &H60
        enuStopProfitPivot = &H70
        enuStopProfitTrail = &H80
        enuStopBreakEven = &H90
        enuStopTrailPivot = &HE0
        enuStopNextPivot = &HF0
        enuStopMovAvgXOver = &H100
        enuStop2MovAvgXOver = &H110
        enuStopEights = &H130
        enuStopUserDefined = &H140
        enuStopNBar = &H150
        enuStopTimeBoundary = &H160
        enuStopOptionExpiration = &H170
        enuStopPositionFixedLoss = &H180
        enuStopPositionFixedProfit = &H190
        enuStopPositionTrailing = &H1A0
        enuStopTRADEPLAN = &H1B0
        enuStopGENERATED = &H1C0
        enuStopEndOfData = &H1F0
        ' Members the other parts use that this list lacked
        ' The code of a TypeExitInfo whose stop has not exited: nSigExit is never set then.
        STOPS_NOT_USED = &H0
    End Enum

    ''' <summary>
    ''' The values are implicit, 0 to 14. From enuLastMonth on, each member's value is its month
    ''' count plus 2, so enu6MonthsAgo is 8 and enu12MonthsAgo is 14.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("51B4C819-B8DE-4388-92A9-D18D598BBE70")> _
    Public Enum enuDateRange
        enuThisYear = 0
        enuLastYear
        enu2YearsAgo
        enuLastMonth
        enu2MonthsAgo
        enu3MonthsAgo
        enu4MonthsAgo
        enu5MonthsAgo
        enu6MonthsAgo
        enu7MonthsAgo
        enu8MonthsAgo
        enu9MonthsAgo
        enu10MonthsAgo
        enu11MonthsAgo
        enu12MonthsAgo
    End Enum
    <System.Runtime.InteropServices.Guid("518A9C10-3758-44F0-A2E6-D5E3E62226FF")> _
    Public Enum enuSeasonalityPeriodicity
        enuSeasonalityQuarterly = 0
        enuSeasonalityMonthly
        enuSeasonalityWeekOfYear
        enuSeasonalityWeekOfQuarter
        enuSeasonalityDayOfMonth
        enuSeasonalityDayOfWeek
        enuSeasonalityHourOfWeek
        enuSeasonalityHourOfDay
    End Enum

    <System.Runtime.InteropServices.Guid("3A28A663-4CC8-4EB5-9DC2-C4D7B0C74B56")> _
    Public Enum enuSeasonalityFloatingPeriod
        enuYearly = 0
        enuQuarterly
        enuMonthly
        enuWeekly
        enuDaily
    End Enum

    ''' <summary>
    ''' enuBandPlotUndefined is 4, the last value, so a new variable starts at 0, which is
    ''' enuBandPlotPrice and not Undefined.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("0A56F7EE-39D5-4894-AB12-A337E488821E")> _
    Public Enum enuBandPlotPlacement
        enuBandPlotPrice
        enuBandPlotIndicatorMin
        enuBandPlotIndicatorMax
        enuBandPlotVolume
        enuBandPlotUndefined
    End Enum

    <System.Runtime.InteropServices.Guid("3B05A632-F774-4E66-99A8-32059A2040C1")> _
    Public Enum enuSectorPlacement
        enuAuto = 0
        enuMaxRows
        enuMaxCols
        ' Names the other parts use for the members above
        enuSectorPlacementAuto = enuAuto
        enuSectorPlacementMaxRows = enuMaxRows
        enuSectorPlacementMaxColumns = enuMaxCols
    End Enum

    ''' <summary>
    ''' enuAny is 0 and therefore the default, here and in enuStrategyOptimizationType.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("B864215A-C6B7-45C7-863E-BDDEDBDFC005")> _
    Public Enum enuStrategyExitType
        enuAny
        enuMechanical
        enuNextPivotPoint
    End Enum

    <System.Runtime.InteropServices.Guid("DFE73549-4C2F-49DB-A143-F8C44CBEE929")> _
    Public Enum enuStrategyOptimizationType
        enuAny
        enuNonOptimized
        enuOptimized
    End Enum

    ''' <summary>
    ''' The values are implicit, from enuStrategyPerformanceDetail at 0 to enuPatternReport at 21,
    ''' so inserting a report type renumbers every type after it.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("D0F81A53-6616-4276-A0E6-9F69040465E1")> _
    Public Enum enuReportTypes
        enuStrategyPerformanceDetail
        enuSymbolPerformanceDetail
        enuStrategyPerformanceSummary
        enuSymbolPerformanceSummary
        enuStrategyPortfolioSimulation
        enuSymbolPortfolioSimulation
        enuVoteLineSummary
        enuVoteLineReport
        enuSystemsSummary
        enuSystemsPerformance
        enuGARuleSummary
        enuPortfolioAccountSummary
        enuPortfolioOrdersPending
        enuPortfolioOpenPositions
        enuPortfolioClosedPositions
        enuPortfolioTransactionHistory
        enuPortfolioScheduleD
        enuPortfolioEquity
        enuTradeReport
        enuTradesStatsReport
        enuConsensusReport
        enuPatternReport
    End Enum
