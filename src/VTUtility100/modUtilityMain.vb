Imports DravoNo
Imports SWLiveControl.clsTracing

''' <summary>
''' Process-wide service references shared by every caller of this library. All except
''' gfrmThreadSynch are Nothing until some host assigns them, so each use depends on that assignment
''' having run first.
''' </summary>
Public Module modUtilityMain


    Friend Const PROJECT_NAME As String = "Utility"
    Friend Const PROJECT_NAME_SHORT As String = "Utility"
    Friend Const PROJECT_NAMESPACE As String = "VTUtility100"


    '********************************************************
    '          PROJECT SPECIFIC GLOBALS
    '********************************************************
    '9/19/06 @1:36pm UTILITY DLL GLOBALS

    'CGLOBALS OBJECT INSTANITIATED IN VELVALIA.TLB
    Public goGlobals As CGlobals
    'TLB PROJECT GROUP LEVEL GLOBALS VTUtility100.dll then Stratsrv
    Public goVote As IStrategyManager

    'TLB PROJECT ITradePeriodMgr
    'THIS GLOBAL SHOULD ONLY BE USED IN VTWin to access the ITradePeriodMgrClient implementation
    'USED WHEN PROFILE IS LOADED TO INITIALIZTE CP DEFITIONS
    Public goTradePeriodMgr As ITradePeriodMgr

    'TLB PROJECT GROUP LEVEL GLOBALS vt.dll then Stratsrv
    Public goProfileIni As CIni

    'TLB PROJECT GROUP LEVEL GLOBALS vt.dll then Stratsrv
    Public goWorld As IWorld

    Public goBrokerManager As IBrokerManager
    Public goAlertManager As IAlertManager

    Public goMainWindow As IWindowInfo
    Public goOTUtility As IOTUtility

    Public goChartTemplateManager As IChartTemplateManager
    Public goEasySetupManager As IEasySetupManager
    Public goOmniDataDownload As IOmniDataDownload
    Public goOmniDataBatchDownload As IOmniDataBatchDownload
    Public goOptionsDataManager As IOptionsDataManager
    Public goOTProcessCallback As IOTProcessCallback

    Public goEventProcessingManager As CEventProcessingManager
    Public goMarketScans As IMarketScans
    Public goRTTracing As CTracing
    Public goOptionsDataTracing As CTracing

    ''' <summary>
    ''' Created as a side effect of the first access to this module, on whichever thread makes that
    ''' access.
    ''' </summary>
    Public gfrmThreadSynch As New frmThreadSynch

End Module
