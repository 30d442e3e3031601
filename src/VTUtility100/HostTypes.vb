' Types of this library that the host fills in and that the library only holds (modUtilityMain,
' modGlobals, CGlobals).

''' <summary>The strategy manager of the host (modUtilityMain.goVote).</summary>
Public Interface IStrategyManager
    ''' <summary>The names of the strategies whose signals the program follows; the number of names.</summary>
    Function GetStrategyNames(ByRef asStrategyNames() As String) As Integer
End Interface

''' <summary>The host's trade-period manager (modUtilityMain.goTradePeriodMgr).</summary>
Public Interface ITradePeriodMgr
End Interface

''' <summary>The host's process callback (modUtilityMain.goOTProcessCallback).</summary>
Public Interface IOTProcessCallback
    ''' <summary>Brings the web settings file (Database\VTWeb.INI) up to date from the web site.</summary>
    Sub DownloadWEBIniFile(ByVal bForce As Boolean)
    ''' <summary>Whether the host keeps from drawing the trailing images of windows that move while a long job runs.</summary>
    Sub PreventShadows(ByVal bPrevent As Boolean)
End Interface

''' <summary>Queues the program's events for processing (modUtilityMain.goEventProcessingManager).</summary>
Public Class CEventProcessingManager
End Class

''' <summary>The configuration database of the host (modGlobals.goDBConfig).</summary>
Public Class CDBInterface
End Class

''' <summary>The host's symbol master (modGlobals.goSymbols).</summary>
Public Class CSymbolMaster
End Class
