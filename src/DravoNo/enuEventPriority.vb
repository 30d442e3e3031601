' Only 0 and 1 exist. 0 is both the minimum and the highest priority, and 1 is both the lowest and
' the maximum.
Imports System.Runtime.InteropServices
<Guid("0AD47026-2FAE-4341-9026-9B71F0D86E99")> _
Public Enum enuEventPriority
    enuPriorityMin = 0
    enuPriorityHighest = 0
    enuPriority0 = 0 'backward compatibility
    enuPriorityNone = 1 'backward compatibility
    enuPriorityLowest = 1
    enuPriorityMax = 1
End Enum
