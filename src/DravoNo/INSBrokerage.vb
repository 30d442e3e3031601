' Declares the brokerage facade: broker and account management, trade-plan creation and closing,
' and queries over orders, positions and trade plans. Queries are scoped by broker and account
' name, and by symbol, country, exchange and symbol type where one instrument is meant. Operations
' that can fail return a Boolean and pass text back through a ByRef sError argument. Listing
' queries fill ByRef arrays and return an Integer alongside them.
Option Strict On
Option Explicit On

<System.Runtime.InteropServices.Guid("F575F419-49BE-47C2-9A93-866430D9A301")> _
Public Interface INSBrokerage

    ''' <summary>
    ''' asBrokers is ByRef so the implementation can replace or redimension the caller's array. Pass
    ''' an array variable, not an expression.
    ''' </summary>
    Function BrokerList(ByRef asBrokers() As String) As Integer

    ''' <summary>
    ''' sError is ByRef, so pass a String variable to read the message; an expression argument
    ''' receives a temporary copy and the text is lost.
    ''' </summary>
    Function SetDefaultBroker(ByVal sBroker As String, ByVal sAccountName As String, ByRef sError As String) As Boolean

    Function BrokerageDBPath() As String

    Function Connected(ByVal sBroker As String) As Boolean

    ''' <summary>
    ''' The instrument is named by symbol, country, exchange and type, but no broker or account is
    ''' taken, unlike OpenPosition and ActiveTradeplan.
    ''' </summary>
    Function CloseTradePlan(ByVal sSymbol As String, _
                    ByVal sCountry As String, _
                    ByVal sExchange As String, _
                    ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean

    Function CloseAllTradePlansInAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean

    Function CloseAllTradePlans(ByRef sError As String) As Boolean

    ''' <summary>
    ''' The signature takes a broker, template, account, order action and quantity.
    ''' CreateTradePlanEx has the same shape without fQuantity.
    ''' </summary>
    Function CreateTradePlan(ByVal sBroker As String, ByVal sTemplate As String, ByVal sAccountName As String, _
                            ByVal sSymbol As String, ByVal sCountry As String, _
                            ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, _
                            ByRef sError As String) As Boolean

    ' creates trade plan. launches external watch lists that communicate with the nexus system directly and indirectly
    Function CreateTradePlanEx(ByVal sBroker As String, ByVal sTemplate As String, ByVal sAccountName As String, _
                            ByVal sSymbol As String, ByVal sCountry As String, _
                            ByVal nOrderAction As IOrder.enuOrderAction, ByRef sError As String) As Boolean

    Function Account(ByVal sBroker As String, ByVal sAccountName As String) As IAccount

    ''' <summary>
    ''' tCommissions is ByRef, so the implementation may assign through it; pass a variable whose
    ''' change you can accept.
    ''' </summary>
    Function AddAccount(ByVal sBroker As String, ByVal sAccountName As String, ByVal sAccountNumber As String, _
                      ByVal dCash As Double, ByRef tCommissions As ICommissions, ByVal dMargin As Double, _
                      ByVal bDefaultAccount As Boolean, ByRef sError As String) As Boolean

    Function DeleteAccount(ByVal sBroker As String, ByVal sAccountName As String, ByRef sError As String) As Boolean

    Function ResetAccount(ByVal sBroker As String, ByVal sAccountName As String, ByRef sError As String) As Boolean

    ''' <summary>
    ''' aoOpenOrders is ByRef so the implementation can allocate it, and the Integer result is
    ''' returned beside it.
    ''' </summary>
    Function OpenOrders(ByVal sBroker As String, ByVal sAccountName As String, ByVal sSymbol As String, _
                                ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                                ByRef aoOpenOrders() As IOrder) As Integer

    Function OpenPosition(ByVal sBroker As String, ByVal sAccountName As String, ByVal sSymbol As String, _
                            ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IPositionManager

    Function ActiveTradeplan(ByVal sBroker As String, ByVal sAccountName As String, ByVal sSymbol As String, _
                            ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan

    ''' <summary>
    ''' The four ByRef arrays carry the symbol, country, exchange and type parts that other members
    ''' here take as separate arguments. OpenPositionSymbols and OpenOrderSymbols share this shape.
    ''' </summary>
    Function ActiveTradeplanSymbols(ByVal sBroker As String, ByVal sAccountName As String, _
                        ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, _
                        ByRef anSymbolTypes() As enuSymbolType) As Integer

    Function AccountNames(ByVal sBroker As String, ByRef asAccountNames() As String) As Integer

    Function OpenPositionSymbols(ByVal sBroker As String, ByVal sAccountName As String, _
                        ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, _
                        ByRef anSymbolTypes() As enuSymbolType) As Integer

    Function OpenOrderSymbols(ByVal sBroker As String, ByVal sAccountName As String, _
                        ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, _
                        ByRef anSymbolTypes() As enuSymbolType) As Integer

    ''' <summary>
    ''' The Num functions take only a broker and an account name, with no instrument arguments.
    ''' </summary>
    Function NumActiveTradeplans(ByVal sBroker As String, ByVal sAccountName As String) As Integer

    Function NumOpenPositions(ByVal sBroker As String, ByVal sAccountName As String) As Integer

    Function NumOpenOrders(ByVal sBroker As String, ByVal sAccountName As String) As Integer

    Function NumPositionsLong(ByVal sBroker As String, ByVal sAccountName As String) As Integer

    Function NumPositionsActive(ByVal sBroker As String, ByVal sAccountName As String) As Integer

    Function NumPositionsPending(ByVal sBroker As String, ByVal sAccountName As String) As Integer

    Function DefaultAccount(ByVal sBroker As String) As String

    Function DefaultRoute(ByVal sBroker As String) As String

    Sub ShowPositions(ByVal sBroker As String)

    ''' <summary>
    ''' Unlike the other instrument-scoped queries, this one also takes periodicity and compression.
    ''' </summary>
    Function TradeplanState(ByVal sBroker As String, _
                                    ByVal sAccountName As String, _
                                    ByVal sSymbol As String, _
                                    ByVal sCountry As String, _
                                    ByVal sExchange As String, _
                                    ByVal nSymbolType As enuSymbolType, _
                                    ByVal nPeriodicity As enuPeriodicity, _
                                    ByVal nCompression As Short) As ITradePlan.TypeTradePlanState


    ''' <summary>
    ''' The property is read-only, and no member of this interface sets it directly.
    ''' </summary>
    ReadOnly Property CurrentBroker() As String

End Interface
