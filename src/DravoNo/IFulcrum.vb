Option Explicit On
Option Strict On
''' <summary>
''' Inherits IComparable, so sorting calls such as Array.Sort can order fulcrums through
''' CompareTo. Changing the Guid changes the COM identity seen by existing clients.
''' </summary>
<System.Runtime.InteropServices.Guid("7FCA6BE3-00F7-4233-AA21-E23BE11FF572")> _
Public Interface IFulcrum
    Inherits IComparable
    <System.Runtime.InteropServices.Guid("5836A220-778C-45D7-916B-447D6600C187")> _
    Enum enuFulcrumState
        ''' <summary>
        ''' Values start at 1, so a field left at its default of 0 holds no named state. Code
        ''' that tests for a valid state must not assume 0 is one.
        ''' </summary>
        enuActive = 1
        enuArmed = 2
        enuFired = 3
        enuInTrade = 4
        enuExpired = 5
        ' Names the other parts use for the members above
        Active = enuActive
        Armed = enuArmed
        Expired = enuExpired
        Fired = enuFired
        InTrade = enuInTrade
        enuTrading = enuInTrade
    End Enum
    <System.Runtime.InteropServices.Guid("29BB508F-C0BD-4D4D-B8F3-7738E67397CE")> _
    Enum enuFulcrumTradeCondition
        ''' <summary>
        ''' Members take the implicit values 0, 1 and 2 in declaration order. Reordering or
        ''' inserting a member changes any number already stored or compared.
        ''' </summary>
        enuLong ' IOrder.enuOrderAction.enuBuy
        enuShort   ' IOrder.enuOrderAction.enuSell
        enuBoth
        ' Names the other parts use for the members above
        [Long] = enuLong
        [Short] = enuShort
        LongOrShort = enuBoth
        genuFulcTradeCondBoth = enuBoth
        genuFulcTradeCondAbove = enuLong
        genuFulcTradeCondBelow = enuShort
        ' Members the other parts use that this list lacked
        enuManual = 3
        enuTemplate = 4
    End Enum
    <System.Runtime.InteropServices.Guid("3FD5862E-01B6-42B8-A927-D61F0F51BF4D")> _
    Enum enuFulcrumTradeRule
        enuLastTradeCrossesLevel
        enuBarClosesThruLevel
        ' Names the other parts use for the members above
        enuClose = enuBarClosesThruLevel
    End Enum

    ''' <summary>
    ''' Same member names as enuFulcrumTradeRule but a separate type. Under Option Strict On,
    ''' moving a value between the two needs an explicit conversion, and that conversion matches
    ''' by number, so both lists must keep the same order.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("A01AA9E2-A691-4136-AD0C-BF6C609D7C59")> _
    Enum enuFulcrumArmedRule
        enuLastTradeCrossesLevel
        enuBarClosesThruLevel
        ' Names the other parts use for the members above
        enuClose = enuBarClosesThruLevel
    End Enum

    Function Initialize() As IFulcrum
    Function Clone() As IFulcrum
    Sub CopyProperties(ByVal oFulcrum As IFulcrum)

    Property FulcrumID() As Integer
    Property State() As enuFulcrumState
    Property AdjustPosition() As Boolean
    Property ATRPeriods() As Integer
    ' general info
    Property ArmedCondition() As enuFulcrumTradeCondition

    Property Broker() As String
    Property Symbol() As String
    Property Country() As String
    Property Exchange() As String
    Property SymbolType() As enuSymbolType
    Property Periodicity() As enuPeriodicity
    Property Compression() As Short

    'term fulcrum
    Property Date1() As DateTime 'zoom in
    ''' <summary>
    ''' DateTime is a value type, so an unset date holds DateTime.MinValue rather than Nothing.
    ''' Checks for a missing date must compare against that value.
    ''' </summary>
    Property Date2() As DateTime 'zoom in
    Property DateActivated() As DateTime   'active date
    Property DateExpired() As DateTime 'this is a user specified expired date
    Property DateLastAnalyzed() As DateTime
    ''' <summary>
    ''' Prices are Single, which holds about seven significant digits. For example, 12345.67
    ''' already uses all of them.
    ''' </summary>
    Property Price1() As Single 'step in
    Property Price2() As Single 'step in

    '''
    ' trading cushion
    '''
    Property TradingCushionActive() As Boolean
    Property TradingCushion() As Single
    Property TradingCushionUnit() As IOrder.enuOffsetUnit
    Property TradingUpperCushionLevel() As Single
    Property TradingLowerCushionLevel() As Single
    '''
    ' fulcrum cushioned level 
    '''
    Property FulcrumCushionActive() As Boolean
    Property FulcrumCushion() As Single
    Property FulcrumCushionUnit() As IOrder.enuOffsetUnit
    Property FulcrumUpperCushionLevel() As Single
    Property FulcrumLowerCushionLevel() As Single

    Property FulcrumLevel() As Single 'levels that are arbitrarily set by the user
    Property RespectSignalDirection() As Boolean 'for price1 and price2 respected by original fulcrum logic
    Property AlwaysActive() As Boolean 'the fulcrum cannot expire if user selects this

    ' these properties are temporary and we need to strive to get away from this
    Property PeriodsActive() As Integer
    Property PeriodsRemaining() As Integer

    Property AccountName() As String

    ''' <summary>
    ''' Quantity is Single, so fractional amounts are representable.
    ''' </summary>
    Property InitialQuantity() As Single
    Property TradePlan() As String

    Property ArmedRule() As enuFulcrumArmedRule
    Property TradeRule() As enuFulcrumTradeRule
    Property TradeCondition() As enuFulcrumTradeCondition

    Property ReActivateCount() As Integer

    ReadOnly Property Active() As Boolean

    ' this property is called only by fulcrum notifications.
    Property ArmWithinZone() As Boolean
End Interface
