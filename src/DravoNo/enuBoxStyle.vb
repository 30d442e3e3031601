' Box drawing style, from 0 for none to 3 for both.
Imports System.Runtime.InteropServices
<Guid("B5B9487D-0236-46A5-8843-5C8D601A06BC")> _
Public Enum enuBoxStyle
    enuBoxStyleNone
    enuBoxStyleSimple
    enuBoxStyleX
    enuBoxStyleBoth
End Enum
