Imports System.Runtime.InteropServices
<Guid("D562B216-A15A-4C40-903B-9A83D3005CD4")> _
Public Enum enuBrokerHistory
    ''' <summary>
    ''' Values are explicit from 1 to 7, so 0 matches no history kind.
    ''' </summary>
    enuBrokerHistoryBought = 1 'A long (buy) opening trade for this quantity was executed.
    enuBrokerHistorySold = 2 'A short (sell) opening trade for this quantity was executed.
    enuBrokerHistoryCashDividend = 3 ' A long position of this quantity receives a cash dividend.
    enuBrokerHistoryCredit = 4 ' A cash credit in $ amount of shares is immediately executed when the margin credit rate <> 0.
    enuBrokerHistoryMargin = 5 ' A cash margin in $ amount of shares is immediately executed when the margin margin rate <> 0.
    enuBrokerHistoryOrderFlowRebate = 6 ' The accumulated rebate on net contracts (number of bought or sold contracts) is returned.
    ''' <summary>
    ''' Other is 7, so kinds added after it change no existing number.
    ''' </summary>
    enuBrokerHistoryOther = 7
End Enum
