Imports System.Runtime.InteropServices

''' <summary>
''' Services the host program offers to plug-ins and the trade plan engine: charts, graphs, symbols,
''' the SDK collections (stops, virtual controls) and the indicator library.
''' </summary>
<Guid(IOTUtility_GUID)> _
Public Interface IOTUtility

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
    Function ActiveChartHandle() As Integer
    Function MainHandle() As Integer
    Sub RefreshChart(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Sub SwitchSessionsView(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Sub ReplaceChart(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    Function GetSymbolInfo(ByVal sSymbol As String, ByVal sCountry As String, ByRef oSymbol As INSSymbol) As Boolean
    Sub AddGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph)
    Sub ChangeGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph)
    Sub DeleteGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph)
    Function GetGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nGraphType As enuGraphType, ByVal nID As Integer) As IOTGraph
    Sub RemoveFulcrum(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nFulcrumID As Integer)
    Function CreateStop(ByVal sProgID As String) As CStopBase
    Function GetSDKCollection(ByVal nType As enuSDKCollectionType) As SortedList
    Sub GetCurrentPC(ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Short)
    Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    Function LoadedPCs(ByRef anPeriodicities() As enuPeriodicity, ByRef anCompressions() As Short) As Integer
    Sub MainWindowDetails(ByRef oWindowInfo As IWindowInfo)
    Sub MainChartDetails(ByRef oWindowInfo As IWindowInfo)
    Sub SetEliteTraderConnection(ByVal bConnected As Boolean)

End Interface
