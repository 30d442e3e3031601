Imports System.Runtime.InteropServices
'=========================================================================
' Represents a "virtual trade" that will be sent to the Broker only if the choke repeats for bSendToBroker times.
' There is no execution whatever.
' No orders, no positions are open. The choking trade simply checks that the signal stays on.
<Guid("91E0ED76-DCC6-416C-9B28-525D6BADFE3B")> _
Public Structure TypeThrottleTrade
    Public sBroker As String 'Broker Name
    Public sAccount As String 'Broker Account Number
    Public oSymbol As tSymbol 'Object that represent the current symbol
    Public nPeriodicity As enuPeriodicity
    Public nCompression As Short 'Periodicity and Compression which are the origin of the choke
    ''' <summary>
    ''' sThrottleID carries the strategy name and direction, and bLong repeats the direction as a
    ''' flag.
    ''' </summary>
    Public sThrottleID As String 'Name of Strategy + direction (e.g. hershcobar - Long)
    Public nQuantity As Integer 'Number of shares specified in the choke file, if different then 0
    ''' <summary>
    ''' Prices are Double here, while the chart and statistics records use Single.
    ''' </summary>
    Public dLastPrice As Double 'Last value of the suggested entry price
    ''' <summary>
    ''' Defaults to False, so a record left unset reads as a Short trade.
    ''' </summary>
    Public bLong As Boolean 'Trade Direction Long or Short
    Public dChokeStop As Double ' Last value of the suggested stop price
    Public dChokeUpdate As Date 'Determines whether the choke is still open or not
    Public dFundsNeeded As Double 'funds required to open the trade
    Public dMargin As Double ' VT-5891
    'VT-4725
    'Throttles NEVER send Orders. That's the soul of the user's decision upon receiving a Notification from the App.
    Public bTrade As Boolean 'When the user clicks on a "Trade" Link then Throttle is simulated into an Position

End Structure
