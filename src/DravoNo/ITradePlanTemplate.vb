Imports System.Runtime.InteropServices

''' <summary>
''' A trade plan template: a named pair of plans (long and short) for a kind of instrument, copied
''' into a trade plan when one is created.
''' </summary>
<Guid(ITradePlanTemplate_GUID)> _
Public Interface ITradePlanTemplate

    ''' <summary>The kind of instrument a template is for.</summary>
    <Guid(enuTemplateTarget_GUID)> _
    Enum enuTemplateTarget
        enuNone = 0
        enuStocks = 1
        enuOption = 2
        enuOptionSpread = 3
        enuFuturesSpread = 4
        enuPairTrader = 5
        enuMulti = 6
        enuAll = 7
        ' Names the other parts use for the members above
        eNONE = enuNone
        [Option] = enuOption
        eOption = enuOption
        TPT_OPTION = enuOption
        OPTIONS = enuOption
        Target_Options = enuOption
        ttOptions = enuOption
        DerivativeTrade = enuOption
        OptionSpread = enuOptionSpread
        eFUTURES_SPREAD = enuFuturesSpread
        Multi = enuMulti
        ' Members the other parts use that this list lacked
        Leg = 8
        Symbol = 9
        ttOrder = 10
        Instrument = 11
        Trades = 12
        RiskManagement = 13
        enuTradePlan = enuAll
        enuPreTradeAnalysis = 15
        enuManualOrder = 16
    End Enum

    <Guid(enuOptionsClass_GUID)> _
    Enum enuOptionsClass
        OptionsClass_Bullish_Bearish = 0
        OptionsClass_Neutral = 1
    End Enum

    Sub FromBinary(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sTPExchange As String, ByVal colStops As SortedList, oOTUtility As IOTUtility, ByVal oReader As System.IO.BinaryReader)
    Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
    Function Clone(ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) As ITradePlanTemplate
    Sub SetTradeInfo(ByVal sAccountName As String, ByVal fInitialQuantity As Single, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sTPExchange As String)
    Function Validate(ByVal oOrderSupport As IOrderSupport, ByRef bOptionOrderWarning As Boolean, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean
    Function ValidateForStrategies(ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean
    Property StrategyBased() As Boolean
    Property Target() As ITradePlanTemplate.enuTemplateTarget
    Property OptionsClass() As ITradePlanTemplate.enuOptionsClass
    Property CopyLong() As Boolean
    Property TemplateName() As String
    Property LongPlan() As ITradePlan
    Property ShortPlan() As ITradePlan

End Interface
