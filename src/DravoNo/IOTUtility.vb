Imports System.Runtime.InteropServices

''' <summary>
''' Services the host program offers to plug-ins and the trade plan engine: charts, graphs, symbols,
''' the SDK collections (stops, virtual controls) and the indicator library.
''' </summary>
<Guid(IOTUtility_GUID)> _
Public Interface IOTUtility

    ''' <summary>
    ''' Only two distinct values exist: 0 for stops and 1 for virtual controls, so Stops,
    ''' SDKCollectionType_Stops and enuTypeStops all select the same collection.
    ''' </summary>
    <Guid(enuSDKCollectionType_GUID)> _
    Enum enuSDKCollectionType
        enuTypeStops = 0
        enuTypeVirtual = 1
        ' Names the other parts use for the members above
        Stops = enuTypeStops
        SDKCollectionType_Stops = enuTypeStops
    End Enum

    ReadOnly Property ProfileName() As String
    ReadOnly Property Mode() As enuMode
    ReadOnly Property IndicatorLib() As CIndicatorLibBase
    Function SimMode() As Boolean
    ''' <summary>
    ''' Both window handles come back as plain Integer values.
    ''' </summary>
    Function ActiveChartHandle() As Integer
    Function MainHandle() As Integer
    ''' <summary>
    ''' These chart calls name a symbol by symbol, country, exchange and type, and ReplaceChart adds
    ''' periodicity and compression for the chart it puts in place.
    ''' </summary>
    Sub RefreshChart(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Sub SwitchSessionsView(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Sub ReplaceChart(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    ''' <summary>
    ''' Only symbol and country identify the symbol here, and the symbol object comes back through
    ''' oSymbol beside the Boolean result.
    ''' </summary>
    Function GetSymbolInfo(ByVal sSymbol As String, ByVal sCountry As String, ByRef oSymbol As INSSymbol) As Boolean
    ''' <summary>
    ''' The graph calls address one chart by the symbol's four values plus periodicity and
    ''' compression, and they pass the graph object itself.
    ''' </summary>
    Sub AddGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph)
    Sub ChangeGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph)
    Sub DeleteGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph)
    ''' <summary>
    ''' Within that chart a graph is found by its type and an Integer ID.
    ''' </summary>
    Function GetGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nGraphType As enuGraphType, ByVal nID As Integer) As IOTGraph
    ''' <summary>
    ''' Takes no periodicity or compression, unlike the graph calls above.
    ''' </summary>
    Sub RemoveFulcrum(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nFulcrumID As Integer)
    Function CreateStop(ByVal sProgID As String) As CStopBase
    ''' <summary>
    ''' The enum value picks which collection comes back, and the entries of a SortedList stay
    ''' ordered by key.
    ''' </summary>
    Function GetSDKCollection(ByVal nType As enuSDKCollectionType) As SortedList
    ''' <summary>
    ''' GetCurrentPC hands the periodicity and compression back through its ByRef arguments, while
    ''' PeriodicityCompression takes the pair by value.
    ''' </summary>
    Sub GetCurrentPC(ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Short)
    Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    ''' <summary>
    ''' The periodicities and compressions come back as two separate arrays through ByRef arguments,
    ''' with an Integer result beside them.
    ''' </summary>
    Function LoadedPCs(ByRef anPeriodicities() As enuPeriodicity, ByRef anCompressions() As Short) As Integer
    ''' <summary>
    ''' Both details calls take an IWindowInfo ByRef, so they may also replace the caller's object
    ''' with another.
    ''' </summary>
    Sub MainWindowDetails(ByRef oWindowInfo As IWindowInfo)
    Sub MainChartDetails(ByRef oWindowInfo As IWindowInfo)
    Sub SetEliteTraderConnection(ByVal bConnected As Boolean)
    Sub SelectGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph)
    ''' <summary>The order ticket of the chart of the symbol: nValue comes back as the chart gives it.</summary>
    Sub CurrentOrderDetails(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dStartDate As Date, ByVal dEndDate As Date, ByRef nValue As Integer, ByVal oOrder As Object, ByVal fPrice As Double, ByVal oTag As Object)
    ''' <summary>The symbols with a long and with a short signal or pattern now, each with its signal and pattern direction.</summary>
    Sub GetCurrentSignalsAndPatterns(ByRef atLongSymbols() As tSymbol, ByRef anLongSignals() As enuSignals, ByRef anLongPatterns() As enuPatternDirection, ByRef atShortSymbols() As tSymbol, ByRef anShortSignals() As enuSignals, ByRef anShortPatterns() As enuPatternDirection, ByRef bOnlyPattern As Boolean)
    ReadOnly Property CustNum() As Integer
    ''' <summary>
    ''' Beside the Boolean result, the account value and number come back through the two ByRef
    ''' arguments.
    ''' </summary>
    Function GetSendTradesToElite(ByVal sBroker As String, ByVal sAccount As String, ByRef sEliteAccountValue As String, ByRef nEliteAccountNumber As Integer) As Boolean
    ''' <summary>The broker's order and position events that the trade plan manager passes on to the program's windows.</summary>
    Sub OrderSubmitted(ByVal oOrder As IOrder)
    Sub OrderAcknowledged(ByVal oOrder As IOrder)
    Sub OrderExecuted(ByVal oOrder As IOrder)
    Sub OrderReplacePlaced(ByVal oOrder As IOrder)
    Sub OrderReplaceRejected(ByVal oOrder As IOrder)
    Sub OrderRemoved(ByVal oOrder As IOrder)
    Sub OrderHistoryAdded(ByVal oOrder As IOrder)
    Sub OrderHistoryRemoved(ByVal oOrder As IOrder)
    ''' <summary>
    ''' Each position event, like each order event, passes only the object concerned, with no
    ''' account or symbol arguments.
    ''' </summary>
    Sub PositionAdded(ByVal oPosition As IPosition)
    Sub PositionRemoved(ByVal oPosition As IPosition)
    Sub PositionUpdated(ByVal oPosition As IPosition)
    Sub PositionHistoryAdded(ByVal oPosition As IPosition)
    Sub PositionHistoryRemoved(ByVal oPosition As IPosition)
    Sub PositionHistoryUpdated(ByVal oPosition As IPosition)

End Interface
