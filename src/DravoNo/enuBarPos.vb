' Position within a bar: left 0, middle 1, right 2.
Imports System.Runtime.InteropServices
<Guid("D48876FB-8772-4051-A62F-85F58C1F0100")> _
Public Enum enuBarPos
    enuBarPosLeft
    enuBarPosMiddle
    enuBarPosRight
End Enum
