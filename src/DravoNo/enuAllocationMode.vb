' Picks whether allocation is defined per single symbol or by buying power.
Imports System.Runtime.InteropServices
<Guid("62860FB2-46A7-4DA1-9778-9A6F6C2FDB97")> _
Public Enum enuAllocationMode
    enuDefineSingleSymbolAllocation
    enuDefineBuyingPower
End Enum
