' Declares a module contract: initialization from a parent window handle with a settings flag,
' then showing UI or analyzing for an instrument keyed by symbol, country, exchange and type, plus
' an explicit Dispose.
Option Strict On
Option Explicit On

<System.Runtime.InteropServices.Guid("84E35CA3-0546-4805-ADE3-9E254BAA71F9")> _
Public Interface IMoneyZoneModuleBase

    Sub Initialize(ByVal nParentHandle As Integer, _
                        ByVal bLoadSettings As Boolean)

    Sub ShowUI(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)

    Sub Dispose()

    Sub Analyze(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bReloadData As Boolean)

End Interface
