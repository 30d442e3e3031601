Imports System.Runtime.InteropServices
''' <summary>
''' Are commissions precalculated or percentages of the trade?
''' </summary>
''' <remarks></remarks>
<Guid("E2087902-6B65-4318-B764-B5B2B45B6F75")> _
Public Structure TypeTradeCommissions
    ''' <summary>
    ''' Net treats the commissions below as fixed amounts, and Percent treats them as percentages of
    ''' the trade.
    ''' </summary>
    Public nCalculationMethod As enuCalculationMethod
    Public fSlippage As Single
    Public fEntryCommission As Single
    Public fExitCommission As Single
End Structure
