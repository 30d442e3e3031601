' Selects a bad-ticks filter. Numbering starts at 1, so 0 is no member.
Imports System.Runtime.InteropServices
<Guid("71F9B3B2-C473-4AD5-AD98-0D0EDB23ADCE")> _
Public Enum enuBadTicksFilter
    enuNone = 1
    enuDefault
    enuVT7
    enuOT2008
End Enum
