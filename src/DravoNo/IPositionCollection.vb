' Contract for the open-position store, which holds IPositionManager groups. A group can be found
' either by its ID or by account, symbol, country, exchange and symbol type. Counts and lookups
' can be narrowed to one account, and the SubPositions properties return IPosition items as one
' list or array.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

<Guid("B57D0DFB-D8AF-43E8-AC05-7BE8602B35B6")> _
Public Interface IPositionCollection
    Sub ClearPositions()
    Sub RemovePosition(ByVal oPosition As IPositionManager)
    Function ContainsPosition(ByVal sAccountName As String, ByVal sSymbol As String, _
            ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
    Function ContainsPosition(ByVal sID As String) As Boolean
    Function PositionsByAccount(ByVal sAccountName As String) As List(Of IPositionManager)
    Sub AddPosition(ByVal oPosition As IPositionManager)
    Function NumActive(ByVal sAccountName As String) As Integer
    Function NumPending(ByVal sAccountName As String) As Integer
    ''' <summary>
    ''' Returns one account's instruments through four ByRef arrays whose names pair each symbol
    ''' with its country, exchange and symbol type, together with an Integer result.
    ''' </summary>
    Function GetSymbols(ByVal sAccountName As String, ByRef asSymbols() As String, _
            ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer

    Default Property Position(ByVal sAccountName As String, ByVal sSymbol As String, _
            ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IPositionManager
    Default Property Position(ByVal sID As String) As IPositionManager

    ReadOnly Property Positions() As List(Of IPositionManager)
    ReadOnly Property SubPositions() As List(Of IPosition)
    ''' <summary>
    ''' The VB6 variants return plain IPosition arrays, where their twins return List(Of IPosition).
    ''' </summary>
    ReadOnly Property SubPositionsVB6() As IPosition()
    ReadOnly Property SubPositionsByAccount(ByVal sAccountName As String) As List(Of IPosition)
    ReadOnly Property SubPositionsByAccountVB6(ByVal sAccountName As String) As IPosition()
    ReadOnly Property NumPositions() As Integer
    ReadOnly Property NumPositionsByAccount(ByVal sAccountName As String) As Integer

End Interface
