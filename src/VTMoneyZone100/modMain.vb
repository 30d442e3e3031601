' Declares Friend string constants for the project's display names, its namespace and the log file
' name.
Imports DravoNo

Module modMain

    Friend Const PROJECT_NAME As String = "MoneyZone"
    Friend Const PROJECT_NAME_SHORT As String = "MoneyZone"
    Friend Const PROJECT_NAMESPACE As String = "VTMoneyZone100"

    Friend Const LOGFILE As String = "VelmeVik.log"

End Module
