' Chooses which strategies are analyzed: none 0, all 1, specified 2.
Imports System.Runtime.InteropServices
<Guid("8BA7A4D7-2357-4592-B2B7-9CA2C9DF9653")> _
Public Enum enuAnalyzedStrategies
    enuNone = 0
    enuAll = 1
    enuSpecified = 2
End Enum
