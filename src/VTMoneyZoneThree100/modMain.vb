' Groups Friend string constants for project names, a namespace string and a log file name, all
' visible only within this assembly.
Option Explicit On


Module modMain
    Friend Const PROJECT_NAME As String = "Money Zone Three Library"
    Friend Const PROJECT_NAME_SHORT As String = "MoneyZone3"
    Friend Const PROJECT_NAMESPACE As String = "VTMoneyZone3100"
    Friend Const LOGFILE As String = "OT.log"

End Module
