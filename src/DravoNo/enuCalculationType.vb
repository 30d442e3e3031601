' Statistic to calculate. Value 1 is skipped, so the members are 0, 2, 3 and 4.
Imports System.Runtime.InteropServices
<Guid("ACB01FD1-CEC0-4F4A-9BD1-8F8279D6FA02")> _
Public Enum enuCalculationType
    enuCalculationTypeHitRate = 0
    enuCalculationTypeAPR = 2
    enuCalculationTypeNetProfit = 3
    enuCalculationTypeAvgPerTrade = 4
End Enum
