''' <summary>
''' Supplies a fixed log file name as a constant; the Friend module keeps it assembly-internal.
''' </summary>
Friend Module modMain


    Public Const LOG_FILE As String = "VelmeVik.log"

End Module
