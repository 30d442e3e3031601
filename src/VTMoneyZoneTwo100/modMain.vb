Option Strict Off
Option Explicit On

''' <summary>
''' PROJECT_NAME_SHORT matches the MoneyZone2.txt trace file name in modGeneral; keep them in step
''' when renaming.
''' </summary>
Module modMain

    'friendly name of this custom library
    Friend Const PROJECT_NAME As String = "Money Zone Two Library"

    'shorter version of the project name, used to prefix keys, etc.
    Friend Const PROJECT_NAME_SHORT As String = "MoneyZone2"

    'should match the namespace of the library.
    Friend Const PROJECT_NAMESPACE As String = "VTMoneyZone2100"

    'name of log file this library will use if VTTrace.log =1 in vt.ini file.
    Friend Const LOGFILE As String = "VelmeVik.log"

End Module
