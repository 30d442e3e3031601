' Contract for a seasonality module. Unlike the pair-trading module, it loads settings through a
' separate LoadSettings call, and its ShowUI takes the symbol to show. MarketRelative and
' ReferenceSymbol are settable options.
Imports System.Runtime.InteropServices

<Guid("06C80C0B-CF11-46C2-8272-21CF11D73870")> _
Public Interface ISeasonalityModuleBase

    Sub Initialize(ByVal nParentHandle As Integer)
    Sub LoadSettings()
    Sub ShowUI(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Sub Dispose()

    Sub Analyze(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
                ByVal nSymbolType As enuSymbolType, ByVal bReloadData As Boolean)

    Property MarketRelative() As Boolean
    Property ReferenceSymbol() As String
End Interface
