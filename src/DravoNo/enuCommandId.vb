' Identifies the commands the application can be asked to run. They cover profile, map and
' focus-list handling, data reloads and updates, datafeed connection, real-time setup, simulations
' and game modes. Every value is explicit and consecutive from 0 to 57, so each number maps to
' exactly one command, and 0 means no command. A new command should take 58 or later so that the
' existing numbers stay unchanged.
Imports System.Runtime.InteropServices
<Guid("E58E4B2E-6FB8-4566-B8D5-B67824530E49")> _
Public Enum enuCommandId
    enuNone = 0 'added to manage "Command" property VT-4350
    enuExit = 1
    enuModeChange = 2
    enuModeChangeProgramatically = 3
    enuCloseProfile = 4 'implemented
    enuOpenProfile = 5
    enuSelectProfile = 6
    enuCopyProfile = 7 'not imp. yet
    enuNewProfile = 8 'not imp. yet
    enuImportProfile = 9 'VT-1292
    enuDataPeriods_Update = 10
    enuProfile_EditStrategy = 11
    enuViewTODOList = 12
    enuViewPatternSettings = 13
    enuContinueTODOList = 14
    enuFL_EditSymbols = 15
    enuFL_RemoveSymbols = 16
    enuFL_DeleteData = 17 ' VT-4979
    enuMDI_ViewDataSettings = 18
    enuMDI_ViewBrokerageSettings = 19
    ''' <summary>
    ''' Reload commands 20 to 22 and update commands 24 and 25 come in all-data and single-symbol
    ''' forms.
    ''' </summary>
    enuMenuReloadData = 20 '10.0 VT-2740
    enuReloadAllData = 21
    enuSymbolReloadData = 22 'reload Data for selected symbol Only VT-6502
    enuViewOptionChain = 23
    enuUpdateAllSessions = 24
    enuSymbolUpdateAllSessions = 25
    enuFL_ConfigureFL = 26
    enuUpdatePortfolio = 27
    enuTrainNeuralNetwork = 28
    enuFLResort = 29
    enuRunPortfolioSimulation = 30
    enuCallFreeKeepGetReferences = 31 'VT-3104
    enuFL_SetQuickChart = 32
    enuMDI_PrintReports = 33
    enuCalculateGroupStatistics = 34
    enuSaveMapAs = 35
    enuTimeframesToVote = 36
    enuOpenMap = 37
    enuNewMap = 38 'VT-4549
    enuImportSymbols = 39 'VT-5011
    ''' <summary>
    ''' Paired commands sit next to each other: connect and disconnect (40, 41), open and close
    ''' handle (42, 43), and add and remove symbol (49, 50).
    ''' </summary>
    enuConnectToDatafeed = 40
    enuDisconnectFromDatafeed = 41
    enuOpenHandle = 42
    enuCloseHandle = 43
    enuRequestData = 44
    enuInitializeRealTime = 45
    enuRolloverContracts = 46 'VT-4432
    enuRunDSSAnalysis = 47 ' VT-5012
    enuSetQuickTradeSymbol = 48
    enuAddSymbol = 49 ' VT-5893
    enuRemoveSymbol = 50 ' VT-5893
    enuGetRTObjectsForSymbols = 51 ' VT-6186
    enuUpdateServerSignals = 52
    enuStartGameModeAsInstructor = 53
    enuStartGameModeAsStudent = 54
    enuDownloadDataForSymbol = 55
    enuRemoveGroup = 56
    enuImportSymbolsFromOmniScan = 57
End Enum
