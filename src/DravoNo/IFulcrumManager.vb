Option Strict On
Option Explicit On

''' <summary>
''' Inherits IDisposable, so the owner should call Dispose or wrap the manager in a Using block.
''' </summary>
<System.Runtime.InteropServices.Guid("67434D62-408B-4CAC-8BB7-A2858E75C4E4")> _
Public Interface IFulcrumManager
    Inherits IDisposable

    ''' <summary>
    ''' A symbol is identified by four values together: symbol, country, exchange and symbol
    ''' type. The same four recur through these members and must all match.
    ''' </summary>
    Function ActiveFulcrumExists(ByVal sSymbol As String, _
    ByVal sCountry As String, _
    ByVal sExchange As String, _
    ByVal nSymbolType As enuSymbolType) As Boolean

    Sub AddFulcrum( _
       ByVal oGraph As IOTGraph, _
       ByVal oSymbol As INSSymbol, _
       ByVal oDP As CNSDPBase, _
       ByVal dCreationDate As Date, _
       ByVal sProfile As String)

    Sub BringEditorToFront()

    Function UpdateFulcrum( _
        ByVal oDP As CNSDPBase, _
        ByVal oGraph As IOTGraph) As Boolean

    ''' <summary>
    ''' EditFulcrum selects its fulcrum by integer ID. EditStrategyFulcrum instead takes the
    ''' fulcrum, template, entry type and both position strings ByRef, so the implementation may
    ''' replace any of the caller's values.
    ''' </summary>
    Function EditFulcrum(ByVal nFulcrumID As Integer, _
        ByVal oSymbol As INSSymbol, _
        ByVal oDP As CNSDPBase, _
        ByVal sProfile As String) As Boolean

    Function EditStrategyFulcrum(ByRef oFulcrum As IFulcrum, _
            ByRef oTemplate As ITradePlanTemplate, _
            ByRef nEntryType As ITradePlan.enuEntryType, _
            ByRef sPositionLong As String, _
            ByRef sPositionShort As String, _
            ByVal sPath As String, ByVal sUniqueID As String, _
            ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter, _
            ByVal bBlockReadOnly As Boolean) As Boolean

    ''' <summary>
    ''' Creates the fulcrum object
    ''' This cannot be added to the selected DP.
    ''' </summary>
    ''' <returns>Returns a newly created fulcrum</returns>
    ''' <remarks>used in strategy blocks because 
    ''' the system catch would be processed at the selected DP-bar 
    ''' Strategy block already has a way of handling that system catch
    ''' by providing the handle to the strategy block rectangle in AnalyzeFulcrum
    ''' Once InitializeFulcrum is called from the strategy block the caller
    ''' needs to provide the created fulcrum to editfulcrumex</remarks>
    Function InitializeFulcrum() As IFulcrum


    ''' <summary>
    ''' The return value is the order action. The cushion level for that order comes back
    ''' separately through fOrderCushionLevel, which is written by reference.
    ''' </summary>
    Function AnalyzeFulcrum(ByVal oFulcrum As IFulcrum, _
        ByVal oDP As CNSDPBase, _
        ByVal nActivatedRec As Integer, _
        ByVal nCurrentRec As Integer, _
        ByVal bStrategyBlock As Boolean, _
        ByRef fOrderCushionLevel As Single) As IOrder.enuOrderAction

    ''' <summary>
    ''' bLong says which side is being tested. The cushion levels are passed in explicitly
    ''' rather than read from the fulcrum.
    ''' </summary>
    Function Armed( _
    ByVal oFulcrum As IFulcrum, _
        ByVal fPrice As Single, _
        ByVal fFulcrumLowerCushionLevel As Single, _
        ByVal fFulcrumUpperCushionLevel As Single, _
        ByVal bLong As Boolean) As Boolean

    Function CalculateFulcrumLevels(ByVal oFulcrum As IFulcrum, _
        ByVal oDP As CNSDPBase, _
        ByVal dCalcDate As Date, _
        ByVal nActivatedRec As Integer) As Boolean

    ''' <summary>
    ''' oFulcrum is ByRef, so the caller's variable may refer to a different object after the
    ''' call.
    ''' </summary>
    Sub EstablishFulcrumLevels(ByVal oDP As CNSDPBase, _
          ByVal nRec As Integer, _
          ByVal fPositionLong As Single, _
          ByVal fPositionShort As Single, _
          ByRef oFulcrum As IFulcrum)


    Function DeleteFulcrum(ByVal nFulcrumID As Integer) As Boolean

    Function ClearFulcrums() As Boolean

    Sub ShowFulcrumList()

    Sub CloseEditSession(ByVal sSymbol As String, _
                   ByVal sCountry As String, _
                   ByVal sExchange As String, _
                    ByVal nSymbolType As enuSymbolType)   ' Discard Editing Session

    Sub CloseAnyEditSession()

    Sub FulcrumState(ByVal sSymbol As String, _
                    ByVal sCountry As String, _
                    ByVal sExchange As String, _
                    ByVal nSymbolType As enuSymbolType, _
                    ByRef tStateInfo As ITradePlan.TypeTradePlanState)


    Function FulcrumLoaded(ByVal nFulcrumID As Integer) As Boolean

    Function UpdateGraph( _
     ByVal oDP As CNSDPBase, _
     ByVal oGraph As IOTGraph _
    ) As Boolean

    ''' <summary>
    ''' Returns a non-generic SortedList, which keeps entries ordered by key, throws on a
    ''' duplicate key passed to Add, and hands values back as Object.
    ''' </summary>
    Function Fulcrums() As SortedList
End Interface
