' Numbers the account balance, buying-power and margin figures from 1 to 19 with no gaps. Zero
' names no member, so a default-initialized field of this type matches none of them.
Imports System.Runtime.InteropServices
<Guid("ADAA5A31-C321-4250-8D19-B4EF7F8300D0")> _
Public Enum enuAccountValues
    enuAccountValuesCashBalance = 1
    enuAccountValuesAccountValue = 2
    enuAccountValuesStockValue = 3
    enuAccountValuesAvailableCash = 4
    ''' <summary>
    ''' Each member ending in woOpenOrders takes the number right after its base figure, for example
    ''' 4 and then 5.
    ''' </summary>
    enuAccountValuesAvailableCashwoOpenOrders = 5
    enuAccountValuesAvailableCashForWithDrawal = 6
    enuAccountValuesAvailableCashForWithDrawalwoOpenOrders = 7
    enuAccountValuesStockBuyingPower = 8
    enuAccountValuesStockBuyingPowerwoOpenOrders = 9
    enuAccountValuesStockDayTradingBuyingPower = 10
    enuAccountValuesOptionBuyingPower = 11
    enuAccountValuesOptionValue = 12
    enuAccountValuesMarginableEquity = 13
    enuAccountValuesEquityWithLoan = 14
    enuAccountValuesInitMarginReq = 15
    enuAccountValuesUnalteredInitMarginReq = 16
    enuAccountValuesMaintMarginReq = 17
    enuAccountValuesUnalteredMaintMarginReq = 18
    enuAccountValuesNetLiquidation = 19
End Enum
