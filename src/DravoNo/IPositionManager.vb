' Contract for a group of positions under one ID, account and instrument, holding IPosition items
' keyed by symbol and symbol type. The group can be persisted with ToBinary and FromBinary,
' cloned, filtered by symbol type, and counted for active and pending entries. Its value functions
' are given an IOTUtility and an IDataManager on each call.
Imports System.Guid, _
    System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.IO

<Guid("CA576A7A-FB68-4748-9424-8A852F8839A9")> _
Public Interface IPositionManager
    Inherits IComparable

    'Binary Parameters
    Sub ToBinary(ByVal oWriter As BinaryWriter)
    Sub FromBinary(ByVal oReader As BinaryReader)

    Function Clone() As IPositionManager
    Sub CopyProperties(ByVal oSource As IPositionManager)

    Sub ClearPositions()
    Sub RemovePosition(ByVal oPosition As IPosition)
    Function ContainsPosition(ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType) As Boolean
    Function PositionsByType(ByVal nSymbolType As enuSymbolType) As List(Of IPosition)
    Sub AddPosition(ByVal oPosition As IPosition)
    Function NumActive() As Integer
    Function NumPending() As Integer
    ''' <summary>
    ''' The all, long and short value functions take the same two helpers, so callers must supply
    ''' both each time.
    ''' </summary>
    Function AllPositionsValue(ByVal oOTUtility As IOTUtility, ByVal oDataManager As IDataManager) As Double
    Function LongPositionsValue(ByVal oOTUtility As IOTUtility, ByVal oDataManager As IDataManager) As Double
    Function ShortPositionsValue(ByVal oOTUtility As IOTUtility, ByVal oDataManager As IDataManager) As Double
    Function GetSymbols(ByRef asSymbols() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer

    Property ID() As String
    Property AccountName() As String
    Property Symbol() As String
    Property Country() As String
    Property Exchange() As String
    Property SymbolType() As enuSymbolType
    Property Grouping() As String

    ''' <summary>
    ''' Default property: oManager(sSymbol, nSymbolType) reads or replaces the position for that
    ''' pair.
    ''' </summary>
    Default Property Position(ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType) As IPosition

    ReadOnly Property Positions() As List(Of IPosition)
    ReadOnly Property PositionsShortFirst() As List(Of IPosition)
    ReadOnly Property NumPositions() As Integer
    ReadOnly Property NumPositionsByType(ByVal nSymbolType As enuSymbolType) As Integer
End Interface
