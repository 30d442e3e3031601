' Commission basis: per share or contract is 1, per trade is 2.
Imports System.Runtime.InteropServices
<Guid("9A1F3AEC-92F7-4F47-B78A-564EEF766A16")> _
Public Enum enuCommissionReference
    enuShareContract = 1
    enuTrade
End Enum
