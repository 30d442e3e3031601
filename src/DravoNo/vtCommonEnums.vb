' Declares the shared enumerations for modes, bar periodicity, quote fields, chart zones, drawing,
' palettes, orders and settings. Each enum carries a Guid attribute that fixes the identifier COM
' clients see for the type. Many enums give one value several names; such names compare equal, but
' Enum.ToString or GetName on a shared value may return any of its names, so stored text should
' not depend on which one appears. The same member name can carry different numbers in different
' enums: enuMode.EndOfDay is 24 while enuPeriodicity.EndOfDay is 2, so a value is only meaningful
' with its enum. The types have no behavior of their own; their rules lie in value ranges, bit
' flags and the bound members that mark the first, last or count.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' The primary modes run 0 to 11, and 0 (STARTUP_MODE) is what an unset field of this type holds.
''' </summary>
<Guid("4618B83E-102D-4DD0-91EE-F555CE3DD853")> _
Public Enum enuMode
    STARTUP_MODE = 0
    REAL_MODE = 1
    LAB_MODE = 2
    GAME_MODE = 3
    AUTO_MODE = 4
    WELCOME_MODE = 5
    MARKET_MODE = 6
    SIGNALS_MODE = 7
    TRADES_MODE = 8
    REMOTE_MODE = 9
    SIMULATION_MODE = 10
    HOT_STRATEGY_FINDER_MODE = 11
    ' Names the other parts use for the members above
    emGameMode = GAME_MODE
    BackTest = LAB_MODE
    Game = GAME_MODE
    enuModeGame = GAME_MODE
    ReplayGame = GAME_MODE
    LiveTrading = REAL_MODE
    Real = REAL_MODE
    omLIVE = REAL_MODE
    enuModeTrading = REAL_MODE
    RealTime = REAL_MODE
    PaperTrading = SIMULATION_MODE
    TradingSimulation = SIMULATION_MODE
    enuSimulation = SIMULATION_MODE
    SimData = SIMULATION_MODE
    RealTimeRemoteMode = REMOTE_MODE
    Redirected = REMOTE_MODE
    MarketView = MARKET_MODE
    ' Members the other parts use that this list lacked
    enuModeServer = 12
    enuConnected = 13
    CREATORMODE = 14
    ProfitCurve = 15
    DUMODE = 16
    enuModeDashboard = 17
    enuModeTrainingBroker = 18
    enuModeReviewBroker = 19
    Offline = 20
    TestAccount = 21
    tMPdata = 22
    tMPtradeplan = 23
    EndOfDay = 24
    FiveMin = 25
    eOptionFinderExcel = 26
    enuEODExplorer = 27
    Paper = 28
End Enum

''' <summary>
''' Right is 0 and is therefore the default of an unset field; genuPriceScaleLeft is a second name
''' for 1.
''' </summary>
<Guid("04C0C4BE-0991-41AA-8EDF-0C27F8B7EEB0")> _
Public Enum enuPriceScalePosition
    enuPriceScaleRight = 0
    enuPriceScaleLeft = 1
    ' Names the other parts use for the members above
    genuPriceScaleLeft = enuPriceScaleLeft
End Enum

''' <summary>
''' enuInvalid is 0, so an unset field reads as invalid rather than as a price choice.
''' </summary>
<Guid("22B0C6DA-0E41-4455-85CD-F9DCBEAD5FCB")> _
Public Enum enuNTBCalcPrice
    enuInvalid = 0
    enuClose = 1
    enuHighLow = 2
    enuOpenHighLowClose = 3
End Enum

<Guid("8104DB49-6CA9-4ABD-858C-A99A271C249D")> _
Public Enum enuNeuralNetworkPass
    enuAnalyze = 0
    enuCollectDataInitialize = 1
    enuCollectData = 2
    enuCollectDataFinalize = 3
    enuTrain = 4
    enuTrainPerSymbol = 5
End Enum

<Guid("FA6B85F8-CCD7-436B-A264-7D51C0F3BC48")> _
Public Enum enuOptionType
    enuUnknown = 0
    enuWeekly = 1
    enuRegular = 2
    enuQuarterly = 3
End Enum

''' <summary>
''' Every direction is negative, from -1 down to -11, and no member is 0, so a default field value
''' matches none of them; Bullish and Bearish equal Up (-9) and Down (-10).
''' </summary>
<Guid("85AC402D-E4E1-48FB-B48C-122D43CD7CAB")> _
Public Enum enuPatternDirection
    enuLongCurrent = -1
    enuLongRecent = -2
    enuLongDistant = -3
    enuShortCurrent = -4
    enuShortRecent = -5
    enuShortDistant = -6
    enuNone = -7
    enuBoth = -8
    ' Names the other parts use for the members above
    None = enuNone
    ' Members the other parts use that this list lacked
    Up = -9
    Down = -10
    Neutral = -11
    ' Names the other parts use for the members just added
    Bullish = Up
    Bearish = Down
End Enum

''' <summary>
''' Off is 0 and is the default; levels rise 1 to 5, and only ToolbarDefined is negative, so a test
''' such as power &gt;= enuPatternPower1 excludes both Off and ToolbarDefined.
''' </summary>
<Guid("C1C348AE-A82D-443F-9E90-A2D2075532D4")> _
Public Enum enuPatternPower
    enuPatternPowerToolbarDefined = -1
    enuPatternPowerOff = 0
    enuPatternPower1 = 1
    enuPatternPower2 = 2
    enuPatternPower3 = 3
    enuPatternPower4 = 4
    enuPatternPower5 = 5
End Enum

''' <summary>
''' Non-time bar types are negative (-1 to -11), time bars take 0 to 6 and then 7 to 11, with -100
''' for invalid and 255 for all. Numeric order does not rank timeframes: Hourly is 10 and
''' Quarter_Hour 11, both above Yearly at 6. Ticks is 0, so an unset field means ticks, not invalid.
''' </summary>
<Guid("8CC2B145-A74A-42DD-A6F2-248E207B7B6E")> _
Public Enum enuPeriodicity
    enuPeriodInvalid = -100
    enuPeriodHeikinAshi = -7
    enuPeriodPointAndFigure = -6
    enuPeriodRenko = -5
    enuPeriodKagi = -4
    enuPeriodThreeLineBreak = -3
    enuPeriodRange = -2
    enuPeriodVolume = -1
    enuPeriodTicks = 0
    enuPeriodMinutes = 1
    enuPeriodDaily = 2
    enuPeriodWeekly = 3
    enuPeriodMonthly = 4
    enuPeriodQuarterly = 5
    enuPeriodYearly = 6
    enuPeriodAll = 255
    ' Names the other parts use for the members above
    Daily = enuPeriodDaily
    Monthly = enuPeriodMonthly
    Weekly = enuPeriodWeekly
    enuDaily = enuPeriodDaily
    genuHeikinAshi = enuPeriodHeikinAshi
    genuPointAndFigure = enuPeriodPointAndFigure
    genuDaily = enuPeriodDaily
    genuWeekly = enuPeriodWeekly
    genuMonthly = enuPeriodMonthly
    genuQuarterly = enuPeriodQuarterly
    genuYearly = enuPeriodYearly
    PERIODICITY_TICKS = enuPeriodTicks
    DailyBars = enuPeriodDaily
    Day = enuPeriodDaily
    EndOfDay = enuPeriodDaily
    Minute = enuPeriodMinutes
    genu1Minute = enuPeriodMinutes
    NOTSET = enuPeriodInvalid
    None = enuPeriodInvalid
    Unspecified = enuPeriodInvalid
    genu3LineBreak = enuPeriodThreeLineBreak
    genuTick = enuPeriodTicks
    AllDaily = enuPeriodDaily
    ' Members the other parts use that this list lacked
    Pivot = -8
    genuVariablePeriodicity = -9
    genuVariableDayPeriodicity = -10
    genuRangeKagi = -11
    genuAutomatic = 7
    PERIODICITY_SECONDS = 8
    Intraday = 9
    Hourly = 10
    Quarter_Hour = 11
End Enum

''' <summary>
''' Each requirement is one bit, combined with Or and tested with And. ALL is 1 Or 2 Or 4 Or 8 = 15
''' and covers only the four context checks, so bits 16 and up must be added explicitly: ALL Or
''' AllowOnlyOnce gives 47. With no Flags attribute, ToString of 47 yields the number, not member
''' names.
''' </summary>
<Guid("FC8C5C81-BDD9-4A76-AF49-57F4B8E5913A")> _
Public Enum enuProcessRequire
    None = 0
    NotInDataEvent = 1
    NotInAnalysisEvent = 2
    SameProfile = 4
    SameMode = 8
    ALL = NotInDataEvent Or NotInAnalysisEvent Or SameProfile Or SameMode
    AllowDuringExiting = 16
    AllowOnlyOnce = 32
    EmptyCallstack = 64
    NoUserInteraction = 128     ' the process should be run even if the user
    ' interacted with the mouse or keyboard during the last X seconds
    AlwaysRunThroughTheQueue = 256  ' always queue the process callback even if the next process is idle
End Enum

''' <summary>
''' Members take implicit values 0 to 6 in order, so inserting one shifts every later value.
''' </summary>
<Guid("1F43FF81-4284-4A8E-9133-4C019DE15631")> _
Public Enum enuFLColumnClass
    enucolumnClassNone
    enuColumnClassVisual
    enuColumnClassProfile
    enuColumnClassDatabase
    enuColumnClassIntraday
    enuColumnClassMTSignal ' added 01/19/07
    enuColumnClassOmniVest
 
End Enum

''' <summary>
''' Each grid is one bit from 1 to 32, so a set of grids fits in one value, e.g. GRID_FOCUS Or
''' GRID_WATCH = 17; an empty set, 0, has no member name.
''' </summary>
<Guid("35A5B264-BAC9-4D8B-ADC2-5964882CF333")> _
Public Enum enuFLGrid
    GRID_FOCUS = 1
    GRID_EASY = 2
    GRID_USER = 4
    GRID_WORDEN = 8
    GRID_WATCH = 16
    GRID_GROUP = 32
End Enum

''' <summary>
''' Each quote field is one bit, from 1 (bit 0) to 16777216 (bit 24); several fields are requested
''' by Or-ing them, so enuFieldBid Or enuFieldAsk = 96.
''' </summary>
<Guid("B7083814-0494-4011-A8E2-D80C295F94AA")> _
Public Enum enuField
    enuFieldOpen = 1
    enuFieldHigh = 2
    enuFieldLow = 4
    enuFieldLast = 8
    enuFieldPrevClose = 16
    enuFieldBid = 32
    enuFieldAsk = 64
    enuFieldVolume = 128
    enuFieldOpenInt = 256
    enuFieldTradeSize = 512
    enuFieldBidSize = 1024
    enuFieldAskSize = 2048
    enuFieldBidExchange = 4096
    enuFieldAskExchange = 8192
    enuFieldTradeTime = 16384
    enuField52WeekHigh = 32768
    enuField52WeekLow = 65536
    enuFieldNet = 131072
    enuFieldNetPct = 262144
    enuFieldBidIndicator = 524288
    enuFieldSymbolType = 1048576
    enuFieldExLast = 2097152
    enuFieldClose = 4194304
    enuFieldBidTime = 8388608
    enuFieldAskTime = 16777216
    ''' <summary>
    ''' &amp;H7FFFFFFF is the largest Int32 and sets bits 0 to 30, covering every field above and
    ''' also bits 25 to 30 that no member names.
    ''' </summary>
    enuFieldAll = &H7FFFFFFF
    ' Names the other parts use for the members above
    Close = enuFieldClose
    enuBid = enuFieldBid
    enuAsk = enuFieldAsk
    rtBid = enuFieldBid
    rtAsk = enuFieldAsk
    BestAsk = enuFieldAsk
    BestBid = enuFieldBid
    PRICE_LAST = enuFieldLast
End Enum

<Guid("02845149-A8AC-4E87-8279-D3E42BCBD52E")> _
Public Enum enuFieldType
    enuFieldTypeString = 0
    enuFieldTypeDate = 1
    enuFieldTypeBoolean = 2
    enuFieldTypeLong = 3
    enuFieldTypeSingle = 4
    enuFieldTypeDouble = 5
    enuFieldTypeBinary = 6
    ' Names the other parts use for the members above
    ftBoolean = enuFieldTypeBoolean
    ftNumber = enuFieldTypeDouble
    ' Members the other parts use that this list lacked
    ftStopParameter = 7
    Order = 8
End Enum

<Guid("3E6D0A2C-D5FB-4EBA-8994-2657E5B97F3A")> _
Public Enum enuFillStyle
    enuFillStyleTransparent = 1
    enuFillStyleOpaque = 2
End Enum

''' <summary>
''' Unlike its neighbours this enum has no Guid attribute; FilledWithClose is 0 and so the default.
''' </summary>
Public Enum enuFilledPriceType
    FilledWithClose = 0
    FilledWithOpen = 1
    FilledWithStop = 2
    FilledWithLimit = 3
End Enum

''' <summary>
''' Values are implicit 0 to 3, with enuInvalid at 0 as the unset value.
''' </summary>
<Guid("AFF5A6AB-D05F-4A20-B50E-8D953BD2AF08")> _
Public Enum enuGlobalCurrencyIndicator
    enuInvalid
    enuGlobalCurrencyBase
    enuGlobalCurrencyCounter
    enuGlobalCurrencyNotPresent
End Enum

''' <summary>
''' The properties are consecutive from -9999 to -9992, well clear of enuOutRangeProp (0 to 12) and
''' enuFulcrumProp (200 to 228), so these numbers never coincide with those property codes;
''' giGRAPH_PROP_CHARTZONE and ZoneID both name -9999.
''' </summary>
<Guid("563D5B13-5EFA-4FF0-856D-89114C634715")> _
Public Enum enuGraphProp
    enuGraphPropChartZone = -9999
    enuGraphPropDataPeriod = -9998    ' 1/28/04
    enuGraphPropDataCompression = -9997
    enuGraphType = -9996    ' 3/5/2004
    enuGraphActive = -9995
    enuGraphPoints = -9994
    enuGraphTPExchange = -9993
    enuGraphPropShowAcrossAllTimeframes = -9992
    ' Names the other parts use for the members above
    giGRAPH_PROP_CHARTZONE = enuGraphPropChartZone
    ZoneID = enuGraphPropChartZone
End Enum

''' <summary>
''' Types run contiguously 0 to 35 with Other at 0. The numbering differs from enuPCDGraphMode
''' (Fulcrum is 17 here but 15 there, Text 1 here but 5 there), so converting between the two needs
''' a name-by-name mapping.
''' </summary>
<Guid("D996FCF5-35EB-4E9C-9332-BCFBF87C8B83")> _
Public Enum enuGraphType
    enuGraphTypeOther = 0
    enuGraphTypeText = 1
    enuGraphTypeLine = 2
    enuGraphTypeSegment = 3
    enuGraphTypeRay = 4
    enuGraphTypeSupport = 5
    enuGraphTypeSystem = 6
    enuGraphTypeEights = 7
    enuGraphTypeAlert = 8
    enuGraphTypeSignalsArray = 9
    enuGraphTypeSignal = 10
    enuGraphTypeZigZag = 11
    enuGraphTypeFibonacciRetracement = 12
    enuGraphTypeRewardRisk = 13
    enuGraphTypePatternAssistant = 14
    enuGraphTypeChart = 15
    enuGraphTypeEquityCurve = 16
    enuGraphTypeFulcrum = 17
    enuGraphTypeStrategyFinderCurve = 18
    enuGraphTypePitchfork = 19
    enuGraphTypeRegressionChannel = 20
    enuGraphTypeFibonacciArc = 21
    enuGraphTypeGannFan = 22
    enuGraphTypeTironeLevels = 23
    enuGraphTypeCycleLines = 24
    enuGraphTypeFibonacciExt = 25
    enuGraphTypeRectangle = 26
    enuGraphTypeEllipse = 27
    enuGraphTypeArc = 28
    enuGraphTypeParallelLines = 29
    enuGraphTypeArrow = 30
    enuGraphTypeVLine = 31
    enuGraphTypeTarget = 32
    enuGraphTypeInsideRange = 33
    enuGraphTypeOutsideRange = 34
    enuGraphTypeSineWave = 35
    ' Names the other parts use for the members above
    enuFulcrum = enuGraphTypeFulcrum
End Enum

''' <summary>
''' Methods start at 1, so 0, the value of an unset field, matches no member.
''' </summary>
<Guid("E5EA32F7-C1F8-4134-B744-64FC381572D4")> _
Public Enum enuGroupVotingMethod
    enuMajority = 1
    enuAll = 2
    enuPercentage = 3
End Enum

''' <summary>
''' enuInvalid is 0, so an unset field reads as invalid.
''' </summary>
<Guid("11FED1E7-2E54-497B-8359-0727161F1524")> _
Public Enum enuHigherTimeframesMethod
    enuInvalid = 0
    enuAlign = 1
    enuUsePreviousBar = 2
    enuUseCurrentBar = 3
End Enum

''' <summary>
''' Each modifier is one bit, so Shift and Ctrl together read 3 and all three read 7.
''' </summary>
<Guid("AFA7FE85-C85A-4D5C-A2BA-106178AFF78B")> _
Public Enum enuKeyMasks
    enuShiftMask = 1
    enuCtrlMask = 2
    enuAltMask = 4
End Enum

''' <summary>
''' First and Last bound the drawable styles 0 to 4; First shares 0 with Solid and Last shares 4
''' with DashDotDot.
''' </summary>
<Guid("9D7E0762-1A9F-4785-B28D-99EA0C706A31")> _
Public Enum enuLineStyle
    enuLineStyleFirst = 0
    enuLineStyleSolid = 0
    enuLineStyleDash = 1
    enuLineStyleDot = 2
    enuLineStyleDashDot = 3
    enuLineStyleDashDotDot = 4
    enuLineStyleLast = 4
    ' Names the other parts use for the members above
    Solid = enuLineStyleSolid
    genuLineSolid = enuLineStyleSolid
    ' Members the other parts use that this list lacked
    genuLineRaised = 5
    genuLineInset = 6
    None = 7
End Enum

''' <summary>
''' Options start at 1, so 0 matches no member.
''' </summary>
<Guid("8418DA2D-3812-440A-B009-96014E03FBDA")> _
Public Enum enuListRunOptions
    enuCurrentList = 1
    enuAllListsInProfile = 2
End Enum

<Guid("5C71770B-E646-44C3-B941-A351DBA423BD")> _
Public Enum enuLockType
    enuLockSymbolCurrent
    enuLockSymbolSector
    enuLockSymbolGroup
    enuLockSymbolSubGroup
    enuLockSymbolIndex
    enuLockSymbolSymbol
End Enum

''' <summary>
''' enuInvalid is 0, so an unset field reads as invalid.
''' </summary>
<Guid("C414D1F0-AF94-4F99-BCF2-812A390F914D")> _
Public Enum enuModelingDataUpdate
    enuInvalid = 0
    enuOnFirstUse = 1
    enuOpenProfile = 2
    enuManual = 3
End Enum

''' <summary>
''' Has no Guid attribute; values are implicit 0 to 3 with enuDefault at 0.
''' </summary>
Public Enum enuMoneyZoneBoundaries
    enuDefault
    enuWeekly
    enuMonthly
    enuQuartly
End Enum
<Guid("C4F23F4D-ADBC-4346-988B-844FEC88797E")> _
Public Enum enuMoneyZoneHistorical
    enuHistorical = 0
    enuCurrent = 1
    enuAll = 2
End Enum
<Guid("E7828854-FFF1-4DBC-9CD7-CC37AE7180F9")> _
Public Enum enuMoneyZoneUnit
    enuMoneyZoneUnitNone = 0
    enuMoneyZoneUnitTicksPerIncrement = 1
    enuMoneyZoneUnitPointsPerIncrement = 2
    enuMoneyZoneUnitIncrements = 3
End Enum
'---------------------------------------------------------------------------------
'   enuMouseButtons
'---------------------------------------------------------------------------------
<Guid("1C3F55FD-4AE9-45D2-8085-61B7D4DBCCA0")> _
Public Enum enuMouseButtons
    ''' <summary>
    ''' Buttons are bits 1, 2 and 4, so left and right pressed together read 3; genuMouseLeft and
    ''' genuMouseRight are second names for 1 and 2.
    ''' </summary>
    enuLeftButton = 1
    enuRightButton = 2
    enuMiddleButton = 4
    ' Names the other parts use for the members above
    genuMouseLeft = enuLeftButton
    genuMouseRight = enuRightButton
End Enum

'---------------------------------------------------------------------------------
'   enuMousePointers
'---------------------------------------------------------------------------------
<Guid("02CBE9CC-2713-43A0-AD79-9DAEBB0C48FB")> _
Public Enum enuMousePointers
    ''' <summary>
    ''' Listed out of numeric order, the pointers cover every number from 0 (enuDefault) to 15 plus
    ''' 99 for enuCustom, so 16 to 98 match no member.
    ''' </summary>
    enuArrow = 1
    enuArrowHourGlass = 13
    enuArrowQuestion = 14
    enuCrossHair = 2
    enuCustom = 99
    enuDefault = 0
    enuHourGlass = 11
    enuIBeam = 3
    enuIconPointer = 4
    enuNoDrop = 12
    enuSizeAll = 15
    enuSizeNESW = 6
    enuSizeNS = 7
    enuSizeNWSE = 8
    enuSizePointer = 5
    enuSizeWE = 9
    enuUpArrow = 10
End Enum


''' <summary>
''' Invalid is -1; First shares 0 with System and Last shares 74 with Tonga, so For z = enuTZFirst
''' To enuTZLast visits 75 values including the system zone, while a loop starting at 1 skips it.
''' </summary>
<Guid("5F9E5B7F-9BD8-4A7B-BF45-29E8B1054516")> _
Public Enum enuNSTimeZone
    enuTZInvalid = -1
    enuTZFirst = 0
    enuTZSystem = 0
    enuTZDateline = 1
    enuTZSamoa = 2
    enuTZHawaiian = 3
    enuTZAlaskan = 4
    enuTZPacific = 5
    enuTZMountain = 6
    enuTZUSArizona = 7
    enuTZCanadaCentral = 8
    enuTZCentral = 9
    enuTZMexico = 10
    enuTZCentralAmerica = 11
    enuTZEastern = 12
    enuTZSAPacific = 13
    enuTZUSIndiana = 14
    enuTZAtlantic = 15
    enuTZSAWestern = 16
    enuTZPacificSA = 17
    enuTZNewfoundland = 18
    enuTZESouthAmerica = 19
    enuTZSAEastern = 20
    enuTZGreenland = 21
    enuTZMidAtlantic = 22
    enuTZAzores = 23
    enuTZCapeVerde = 24
    enuTZGMT = 25
    enuTZGreenwich = 26
    enuTZCentralEurope = 27
    enuTZRomance = 28
    enuTZCentralEuropean = 29
    enuTZWEurope = 30
    enuTZWCentralAfrica = 31
    enuTZSouthAfrica = 32
    enuTZEEurope = 33
    enuTZGTB = 34
    enuTZIsrael = 35
    enuTZEgypt = 36
    enuTZFLE = 37
    enuTZEAfrica = 38
    enuTZRussian = 39
    enuTZIran = 40
    enuTZCaucasus = 41
    enuTZArab = 42
    enuTZArabian = 43
    enuTZArabic = 44
    enuTZAfghanistan = 45
    enuTZWestAsia = 46
    enuTZEkaterinburg = 47
    enuTZIndia = 48
    enuTZNepal = 49
    enuTZSriLanka = 50
    enuTZCentralAsia = 51
    enuTZNCentralAsia = 52
    enuTZMyanmar = 53
    enuTZSEAsia = 54
    enuTZNorthAsia = 55
    enuTZNorthAsiaEast = 56
    enuTZTaipei = 57
    enuTZWAustralia = 58
    enuTZChina = 59
    enuTZSingapore = 60
    enuTZTokyo = 61
    enuTZYakutsk = 62
    enuTZKorea = 63
    enuTZCenAustralia = 64
    enuTZAUSCentral = 65
    enuTZAUSEastern = 66
    enuTZWestPacific = 67
    enuTZVladivostok = 68
    enuTZTasmania = 69
    enuTZEAustralia = 70
    enuTZCentralPacific = 71
    enuTZFiji = 72
    enuTZNewZealand = 73
    enuTZTonga = 74
    enuTZLast = 74
End Enum

<Guid("044AC032-A305-430A-A7A8-5E32E1EF1E87")> _
Public Enum enuImportType
    enuImportInvalid = -1   ' 07/07/04
    enuImportTypeExcel = 0
    enuImportTypeMDB = 1
    enuImportTypeText = 2
    ''' <summary>
    ''' Takes the next implicit value after enuImportTypeText, 3, which equals the number of real
    ''' import types because the invalid member sits at -1; a type added above this line raises it
    ''' by one.
    ''' </summary>
    NUMBER_IMPORT_TYPES
End Enum

''' <summary>
''' Unknown is 0 and the default; the kinds run contiguously to 8.
''' </summary>
<Guid("6FBE38AE-D018-4646-8D9B-E2E150B8DF2F")> _
Public Enum enuIndicatorType
    enuIndicatorTypeUnknown = 0
    enuIndicatorTypePriceBased = 1
    enuIndicatorTypePriceEnvelope = 2
    enuIndicatorTypeZeroBased = 3
    enuIndicatorTypeOscillator = 4
    enuIndicatorTypeLevel = 5
    enuIndicatorTypeAccumulation = 6
    enuIndicatorTypeCustomFilter = 7
    enuIndicatorTypeVolumeBased = 8
End Enum

''' <summary>
''' Short is the underlying type, so these values are stored in 16 bits, unlike the Integer-based
''' enums in the rest of this file.
''' </summary>
<Guid("F5F3D108-344C-4EAB-829B-8A8B48D4683E")> _
Public Enum enuLineFlags As Short
    B = 22
    'code representing "Bet The House!" ---- "High Potential"
    BF = 38
    'code representing "Position Trade" ----  "Highest Potential"
End Enum

'-------------------------------------------------------------------------------
'   Support line properties
'-------------------------------------------------------------------------------
<Guid("AD94AD49-CAE7-40BA-BD4D-A2F511653442")> _
Public Enum enuOutRangeProp As Short
    enuLinePropStyle
    enuLinePropWidth
    enuLinePropColor
    enuLinePropDate1
    enuLinePropDate2
    enuLinePropPrice1
    enuLinePropPrice2
    enuLinePropPriceR1
    enuLinePropPriceR2
    enuLinePropTag
    enuLinePropAlert
    enuLinePropAlertEnabled
    ''' <summary>
    ''' Here enuGraphPoints is 12, while enuGraphProp.enuGraphPoints is -9994; the two names carry
    ''' unrelated numbers.
    ''' </summary>
    enuGraphPoints
End Enum

''' <summary>
''' Success is 0, so a zero or unset result reads as success; the failures are 1 to 3.
''' </summary>
<Guid("A0668CE9-EEFE-4087-B665-8F672F938453")> _
Public Enum enuOrderModification
    enuOrderModificationSuccess
    enuOrderModificationUnknownError
    enuOrderModificationAlreadyExecuted
    enuOrderModificationUnknownOrder
End Enum

''' <summary>
''' GoodForDay is fixed at 1 and the rest follow implicitly, ending with ImmediateOrCancel at 5; 0
''' matches no member.
''' </summary>
<Guid("D179EA50-0FDB-411E-BFB5-AC195C2EDD96")> _
Public Enum enuOrderTimeFrame
    enuOrderTimeFrameGoodForDay = 1
    enuOrderTimeFrameGoodTillCancelled
    enuOrderTimeFrameGoodForDayAfterHours
    enuOrderTimeFrameGoodTillCancelledAfterHours
    enuOrderTimeFrameImmediateOrCancel
End Enum

''' <summary>
''' Buy is 1 and the rest follow to InLong at 6; None is 5, not 0, so 0 matches no member.
''' </summary>
<Guid("54A8C749-3F72-4506-864D-06205AF3F1D2")> _
Public Enum enuOrderTransactions
    enuOrderTransactionsBuy = 1
    enuOrderTransactionsSell
    enuOrderTransactionsSellShort
    enuOrderTransactionsCover
    enuOrderTransactionsNone
    enuOrderTransactionsInLong
End Enum

''' <summary>
''' No zone is -1 and the system plot -2; the fixed zones take 1 to 5, and 6 to 15 match no member.
''' </summary>
<Guid("33C34FC6-BE5C-49A0-A14B-CDF51C96B59A")> _
Public Enum enuPCDChartZone
    enuChartZoneNone = -1
    enuChartZoneSystemPlot = -2
    enuChartZonePricePlot = 1
    enuChartZonePriceScale = 2
    enuChartZoneVolumePlot = 3
    enuChartZoneVolumeScale = 4
    enuChartZoneStops = 5     ' 04/02/04
    ''' <summary>
    ''' The value 16 is both a member and the base of the two blocks below: plot k is 16 + k (17 to
    ''' 32) and its scale is 32 + k (33 to 48), so a scale zone is its plot zone plus
    ''' enuNumPlotAreas, e.g. Plot3 = 19 and PlotScale3 = 35.
    ''' </summary>
    enuNumPlotAreas = 16
    enuChartZonePlot1 = enuNumPlotAreas + 1
    enuChartZonePlot2 = enuNumPlotAreas + 2
    enuChartZonePlot3 = enuNumPlotAreas + 3
    enuChartZonePlot4 = enuNumPlotAreas + 4
    enuChartZonePlot5 = enuNumPlotAreas + 5
    enuChartZonePlot6 = enuNumPlotAreas + 6
    enuChartZonePlot7 = enuNumPlotAreas + 7
    enuChartZonePlot8 = enuNumPlotAreas + 8
    enuChartZonePlot9 = enuNumPlotAreas + 9
    enuChartZonePlot10 = enuNumPlotAreas + 10
    enuChartZonePlot11 = enuNumPlotAreas + 11
    enuChartZonePlot12 = enuNumPlotAreas + 12
    enuChartZonePlot13 = enuNumPlotAreas + 13
    enuChartZonePlot14 = enuNumPlotAreas + 14
    enuChartZonePlot15 = enuNumPlotAreas + 15
    enuChartZonePlot16 = enuNumPlotAreas + 16
    enuChartZonePlotScale1 = 2 * enuNumPlotAreas + 1
    enuChartZonePlotScale2 = 2 * enuNumPlotAreas + 2
    enuChartZonePlotScale3 = 2 * enuNumPlotAreas + 3
    enuChartZonePlotScale4 = 2 * enuNumPlotAreas + 4
    enuChartZonePlotScale5 = 2 * enuNumPlotAreas + 5
    enuChartZonePlotScale6 = 2 * enuNumPlotAreas + 6
    enuChartZonePlotScale7 = 2 * enuNumPlotAreas + 7
    enuChartZonePlotScale8 = 2 * enuNumPlotAreas + 8
    enuChartZonePlotScale9 = 2 * enuNumPlotAreas + 9
    enuChartZonePlotScale10 = 2 * enuNumPlotAreas + 10
    enuChartZonePlotScale11 = 2 * enuNumPlotAreas + 11
    enuChartZonePlotScale12 = 2 * enuNumPlotAreas + 12
    enuChartZonePlotScale13 = 2 * enuNumPlotAreas + 13
    enuChartZonePlotScale14 = 2 * enuNumPlotAreas + 14
    enuChartZonePlotScale15 = 2 * enuNumPlotAreas + 15
    enuChartZonePlotScale16 = 2 * enuNumPlotAreas + 16
    ''' <summary>
    ''' The Fibonacci and chevron zones take 49 to 52, just past PlotScale16 at 48, so they stay
    ''' clear of both computed blocks.
    ''' </summary>
    enuChartZoneFibST = 49      ' 5/10/04
    enuChartZoneFibMT = 50
    enuChartZoneFibLT = 51
    enuChartZoneChevron = 52      ' 5/17/05
    ' Names the other parts use for the members above
    eData = enuChartZonePricePlot
End Enum

''' <summary>
''' Draw modes run contiguously 1 to 16 with no member at 0.
''' </summary>
<Guid("0863B9CA-81D9-4EA9-B9B8-273018AF9DA7")> _
Public Enum enuPCDDrawMode
    enuDrawBlack = 1
    enuDrawNotMergePen = 2
    enuDrawMaskNotPen = 3
    enuDrawNotCopyPen = 4
    enuDrawMaskPenNot = 5
    enuDrawNot = 6
    enuDrawXorPen = 7
    enuDrawNotMaskPen = 8
    enuDrawMaskPen = 9
    enuDrawNotXorPen = 10
    enuDrawNop = 11
    enuDrawMergeNotPen = 12
    enuDrawCopyPen = 13
    enuDrawMergePenNot = 14
    enuDrawMergePen = 15
    enuDrawWhite = 16
End Enum

''' <summary>
''' None is 0 and modes run to 32; Delete (14) is a mode with no counterpart in enuGraphType.
''' </summary>
<Guid("F09151BC-D7B1-4F41-A81C-E3FD6EB19973")> _
Public Enum enuPCDGraphMode
    enuGraphModeNone = 0
    enuGraphModeLine = 1
    enuGraphModeSupport = 2
    enuGraphModeSegment = 3
    enuGraphModeRay = 4
    enuGraphModeText = 5
    enuGraphModeAlert = 6
    enuGraphModeEights = 7
    enuGraphModeLongSignal = 8
    enuGraphModeReinforcingLongSignal = 9
    enuGraphModeShortSignal = 10
    enuGraphModeReinforcingShortSignal = 11
    enuGraphModeFibonacciRetracement = 12
    enuGraphModeRewardRisk = 13
    enuGraphModeDelete = 14
    enuGraphModeFulcrum = 15
    enuGraphModePitchfork = 16
    enuGraphModeRegressionChannel = 17
    enuGraphModeFibonacciArc = 18
    enuGraphModeGannFan = 19
    enuGraphModeTironeLevels = 20
    enuGraphModeCycleLines = 21
    enuGraphModeFibonacciExt = 22
    enuGraphModeArc = 23
    enuGraphModeEllipse = 24
    enuGraphModeRectangle = 25
    enuGraphModeParallelLines = 26
    enuGraphModeVLine = 27
    enuGraphModeArrow = 28
    enuGraphModeTarget = 29
    enuGraphModeInRange = 30
    enuGraphModeOutRange = 31
    enuGraphModeSineWave = 32
End Enum

''' <summary>
''' Only enuPalPrice is numbered; the rest follow implicitly to enuPalSysBlue at 30, giving 31
''' entries, so an array indexed by this enum needs 31 slots. pcdaSYSTEMDEFAULT equals
''' enuPalSysplot1, which is 10.
''' </summary>
<Guid("ADE1336A-B61A-4961-A624-B719689C03A3")> _
Public Enum enuPCDPalette
    enuPalPrice = 0
    enuPalVolume
    enuPalScale
    enuPalScaleText
    enuPalBackground
    enuPalGridlines
    enuPalAsstlines
    enuPalAsstbuytag
    enuPalAsstselltag
    enuPalOverlayplot
    enuPalSysplot1
    enuPalSysplot2
    enuPalSysplot3
    enuPalSysplot4
    enuPalSysplot5
    enuPalBorder
    enuPalSigLong
    enuPalSigShort
    enuPalSigExit
    enuPalSidTxt
    enuPalSidTxtSel
    enuPalPcdMarkBT
    enuPalGraphText
    enuPalGraphLine
    enuPalGraphAlert
    enuPalGraphEights
    enuPalSysGenEntry
    enuPalSysGenExit
    enuPalSysConfirmEntry
    enuPalSysConfirmExit
    enuPalSysBlue
    ' Names the other parts use for the members above
    pcdaSYSTEMDEFAULT = enuPalSysplot1
End Enum

Public Enum enuPairRatioDateType
    BacketestEnd = 0 '0: tie to trade values from end of backtest
    FloatDate = 1 '1: tie to trade(date format is same as DataStartFrom and DataEndFrom)
    Current = 2   '2: tie to current trade values
    Dynamic = 3   '3: tie to both start and end of backtest(start and end of date range)
End Enum
''' <summary>
''' Kinds are implicit 0 to 6; PRICE continues at 7, and enuString and enuEnum are second names for
''' 3 and 4.
''' </summary>
<Guid("AA59B304-1B39-4470-864F-C26387A67D92")> _
Public Enum enuParamType
    enuParamTypeFloat
    enuParamTypeInteger
    enuParamTypeBoolean
    enuParamTypeString
    enuParamTypeEnum
    enuParamTypePeriod
    enuParamTypePlot
    ' Names the other parts use for the members above
    enuString = enuParamTypeString
    enuEnum = enuParamTypeEnum
    ' Members the other parts use that this list lacked
    PRICE = 7
End Enum

''' <summary>
''' Custom is 0 and thus the default scale.
''' </summary>
<Guid("2274DDD9-EDCB-4C5A-8F45-B6492ED32A7C")> _
Public Enum enuPlotScale
    enuPlotScaleCustom = 0
    enuPlotScalePrice = 1
    enuPlotScaleVolume = 2
End Enum

'------------------------------------------------------------
'  Property constants for PCD plot generic lines
'------------------------------------------------------------
<Guid("CA3DACC2-7819-491C-B187-AD62864FA5C0")> _
Public Enum enuPitchforkProp
    enuLinePropLineWidth
    enuLinePropLineColor
    enuLinePropLinetyle
    enuLinePropDate1
    enuLinePropDate2
    enuLinePropDate3
    enuLinePropPrice1
    enuLinePropPrice2
    enuLinePropPrice3
    enuLinePropTag
End Enum

<Guid("0964F696-6978-4F31-9335-EDCE528F2A71")> _
Public Enum enuPivotPointType
    enuPeak = 0
    enuValley = 1
    enuAny = 2
End Enum

''' <summary>
''' Success is 0; every other result is nonzero, so a test of result &lt;&gt; Success counts the
''' pending states 8 to 10 along with the errors.
''' </summary>
<Guid("688F24C9-5A98-4DD3-A507-2DDE4F3B6A18")> _
Public Enum enuPlaceOrderResult
    enuPlaceOrderResultSuccess
    enuPlaceOrderResultUnknownError
    enuPlaceOrderResultUnknownSymbol
    enuPlaceOrderResultNotEnoughMoney
    enuPlaceOrderResultInvalidOrder
    enuPlaceOrderResultCantShort
    enuPlaceOrderResultNotUpTick
    enuPlaceOrderResultRejected
    enuPlaceOrderResultPendingSubmit
    enuPlaceOrderResultPendingCancel
    enuPlaceOrderResultPreSubmitted
End Enum

<Guid("95C2F0AF-657B-493C-A81D-DA9D2C5363AB")> _
Public Enum enuPlotType
    enuPlotTypeNone = 0
    enuPlotTypeSystem = 1
    enuPlotTypeIndicator = 2
    enuPlotTypeFilter = 3
    enuPlotTypeStops = 4  ' 04/02/04
    enuPlotTypePatterns = 5 ' 04/16/04
    enuPlotTypeTradePlans = 6 ' 04/16/04
    enuPlotTypeMeasurement = 7
    ''' <summary>
    ''' Takes the implicit value 8, the number of plot types 0 to 7; genuPlotTypeLine skips to 9, so
    ''' it neither equals this count nor falls inside 0 to enuNumPlotTypes - 1.
    ''' </summary>
    enuNumPlotTypes
    ' Members the other parts use that this list lacked
    genuPlotTypeLine = 9
End Enum

''' <summary>
''' None and Start share 0 and Strategy and End share 16, so Start To End is an inclusive range of
''' 17 fields.
''' </summary>
<Guid("5252000A-AC7A-4609-8CC1-D14FD9196249")> _
Public Enum enuPortSimCompareField
    enuNone = 0
    enuStart = 0
    enuLongShort = 1
    enuSymbol = 2
    enuExchange = 3
    enuAdvisor = 4
    enuBTHR = 5
    enuBTAPR = 6
    enuBTNumLongs = 7
    enuBTNumShorts = 8
    enuBTNumTrades = 9
    enuBTNumProfitableLongs = 10
    enuBTNumProfitableShorts = 11
    enuBTNumProfitableTrades = 12
    enuBTNetProfit = 13
    enuBTAvgProfitPerTrade = 14
    enuBTNumDaysInTrade = 15
    enuStrategy = 16
    enuEnd = 16
End Enum

''' <summary>
''' enuDollars is 0 here but 4 in enuPriceUnit; the names do not share a value.
''' </summary>
<Guid("B031D962-5C2C-40BA-B1E0-98A1D8188492")> _
Public Enum enuPositionUnit
    enuDollars = 0
    enuShares = 1
End Enum

''' <summary>
''' Invalid is -1 and the prices run 1 to 6, with no 0; enuClose is 4 here but 1 in enuNTBCalcPrice.
''' </summary>
<Guid("AF3F85FD-F06E-4167-83B2-7426E1C81EE4")> _
Public Enum enuPrice
    enuInvalid = -1
    enuOpen = 1
    enuHigh = 2
    enuLow = 3
    enuClose = 4
    enuVolume = 5
    enuOpenInterest = 6
End Enum

''' <summary>
''' Properties are contiguous from 200 to 228, so there are 29 of them.
''' </summary>
<Guid("CC30D16B-383D-43CB-A830-F2CF795571DA")> _
Public Enum enuFulcrumProp
    enuLinePropTradingCushionWidth = 200
    enuLinePropTradingCushionColor = 201
    enuLinePropTradingCushionStyle = 202
    enuLinePropFulcrumCushionWidth = 203
    enuLinePropFulcrumCushionColor = 204
    enuLinePropFulcrumCushionStyle = 205
    enuLinePropFulcrumWidth = 206
    enuLinePropFulcrumColor = 207
    enuLinePropFulcrumStyle = 208
    enuLinePropDate1 = 209
    enuLinePropDate2 = 210
    enuLinePropDateMid = 211
    enuLinePropPrice1 = 212
    enuLinePropPrice2 = 213
    enuLinePropPriceMid = 214
    enuLinePropTag = 215
    enuLinePropTradingCushion = 216
    enuLinePropFulcrumCushion = 217
    enuLinePropTradingCushionUnit = 218
    enuLinePropFulcrumCushionUnit = 219
    enuLinePropTradingCushionActive = 220
    enuLinePropFulcrumCushionActive = 221
    enuLinePropATRPeriods = 222
    enuLinePropTradeCondition = 223
    enuLinePropDateActivated = 224
    enuLinePropDateExpired = 225
    enuLinePropExpired = 226 ' if line expired (if date is in the past) then true
    enuLinePropEditingTradingParams = 227
    enuLinePropEndTBO = 228
End Enum


<Guid("C8B90A2C-D303-415C-92D0-10BC0CCD1BB2")> _
Public Enum enuPriceUnit
    enuPriceUnitNone = 0
    enuPriceUnitATR = 1
    enuPriceUnitPercent = 2
    enuPriceUnitPoints = 3
    ' Names the other parts use for the members above
    ePercent = enuPriceUnitPercent
    ATR = enuPriceUnitATR
    PERCENT = enuPriceUnitPercent
    POINTS = enuPriceUnitPoints
    ' Members the other parts use that this list lacked
    ePrice = 4
    ' Names the other parts use for the members just added
    UnitCurrency = ePrice
    VBPRICE = ePrice
    enuDollars = ePrice
End Enum

''' <summary>
''' High is 0 and the default; in ascending numeric order System (3) comes after Low (2).
''' </summary>
<Guid("65D39A87-9505-49E9-BB7F-E5723CE200B9")> _
Public Enum enuPriority
    enuPriorityHigh = 0
    enuPriorityNormal = 1
    enuPriorityLow = 2
    enuPrioritySystem = 3
End Enum

'---------------------------------------------------------------------------------
'   enuProfileMode
'---------------------------------------------------------------------------------
<Guid("88EC5785-2CD4-4F65-81D3-34AD1858FD7A")> _
Public Enum enuProfileMode
    ''' <summary>
    ''' Invalid is -1, so 0 (enuEOD) is what an unset field holds; enuProfileModeTest equals enuTest
    ''' (2).
    ''' </summary>
    enuInvalid = -1
    enuEOD = 0
    enuRT = 1
    enuTest = 2
    ' Names the other parts use for the members above
    enuProfileModeTest = enuTest
End Enum
