' Direction as a number: down is 0, up is 1.
Imports System.Runtime.InteropServices
<Guid("346518A0-40BF-4924-BA33-17FF7D08B752")> _
Public Enum enuDirection
    enuDirectionDown = 0
    enuDirectionUp = 1
End Enum
