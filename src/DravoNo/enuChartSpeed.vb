' How much of a chart gets analyzed, numbered from 1 to 4.
Imports System.Runtime.InteropServices
<Guid("A0A8155B-3093-411B-8B0D-3581E040B160")> _
Public Enum enuChartSpeed
    enuAnalyzeEntireChart = 1
    enuVoteLineOnly
    enuCacheSignals
    enuFocusListSignalOnly
End Enum
