' Basket weighting: equally weighted is 1, individual is 2, and 0 is unused.
Imports System.Runtime.InteropServices
<Guid("50E254EB-C010-44AB-A64B-CA94FA1778C4")> _
Public Enum enuBasketType
    enuBasketTypeEquallyWeighted = 1
    enuBasketTypeIndividual
End Enum
