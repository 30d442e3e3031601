' Contract for the closed-position store, which, unlike IPositionCollection, is keyed only by ID.
' Besides listing positions overall or per account, it can return the IPosition items for one
' account and instrument key, optionally with a start date.
Imports System.Guid, _
    System.Runtime.InteropServices
Imports System.Collections.Generic

<Guid("56D2DB6B-1992-4C87-AB03-C34AA85ACBDF")> _
Public Interface IPositionHistCollection

    Sub ClearPositions()
    Sub RemovePosition(ByVal oPosition As IPositionManager)
    Function ContainsPosition(ByVal sID As String) As Boolean
    Function PositionsByAccount(ByVal sAccountName As String) As List(Of IPositionManager)
    Sub AddPosition(ByVal oPosition As IPositionManager)
    ''' <summary>
    ''' Returns the account's instruments through ByRef arrays, with the same shape as
    ''' IPositionCollection.GetSymbols.
    ''' </summary>
    Function GetSymbols(ByVal sAccountName As String, ByRef asSymbols() As String, _
            ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer

    Default Property Position(ByVal sID As String) As IPositionManager

    ReadOnly Property Positions() As List(Of IPositionManager)
    ReadOnly Property SubPositions() As List(Of IPosition)
    ReadOnly Property SubPositionsVB6() As IPosition()
    ReadOnly Property SubPositionsByAccount(ByVal sAccountName As String) As List(Of IPosition)
    ReadOnly Property SubPositionsByAccountVB6(ByVal sAccountName As String) As IPosition()
    ''' <summary>
    ''' The second overload adds dStartDate. Both overloads take the account and the five-part
    ''' instrument key.
    ''' </summary>
    ReadOnly Property SubPositionsByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, _
            ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As List(Of IPosition)
    ReadOnly Property SubPositionsByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, _
            ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dStartDate As Date) As List(Of IPosition)
    ReadOnly Property NumPositions() As Integer
    ReadOnly Property NumPositionsByAccount(ByVal sAccountName As String) As Integer

End Interface
