''' <summary>
''' The process library's servers, shared by every part that uses them: the data server hands out
''' the real-time record of a symbol, the analyze server the analysis of a symbol.
''' </summary>
Public Module modMain

    Public goDataServer As New CDataServer
    Public goAnalyzeServer As New CAnalyzeServer

End Module
