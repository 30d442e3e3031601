' Contract for a pair-trading module. It is initialized under a parent handle, with a flag that
' chooses whether saved settings load, and it can show its UI, analyze one symbol and be disposed.
Imports System.Runtime.InteropServices

<Guid("5C746884-8A29-43EA-AEE4-6ABE3C388360")> _
Public Interface IPairTraderModuleBase

    Sub Initialize(ByVal nParentHandle As Integer, ByVal bLoadSettings As Boolean)
    Sub ShowUI()
    Sub Dispose()

    Sub Analyze(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
                ByVal nSymbolType As enuSymbolType, ByVal bReloadData As Boolean)
    Sub SetNumBarsDisplayed(ByVal nNumBars As Integer)
End Interface
