''' <summary>
''' The process library's servers, shared by every part that uses them: the data server hands out
''' the real-time record of a symbol, the analyze server the analysis of a symbol, the data manager
''' the symbols' price series, and the symbol manager keeps every symbol that is open. The program's
''' start creates each once.
''' </summary>
Public Module modMain

    Public goDataServer As CDataServer
    Public goAnalyzeServer As CAnalyzeServer
    Public goDPMgr As CDPMgr
    Public goSymbolMgr As CSymbolMgr

End Module
