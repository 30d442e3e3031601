Imports System.Runtime.InteropServices

''' <summary>A receiver of every tick and trade of a symbol.</summary>
<Guid(IOTDataNotifyTicksGUID)> _
Public Interface IOTDataNotifyTicks

    ReadOnly Property Name() As String
    Sub NotifyTick(ByVal oRTData As IOTRTData, ByVal bTrade As Boolean, ByVal bLastTick As Boolean)
    Sub NotifyTrades(ByVal oRTData As IOTRTData, ByRef afTicks() As Single, ByRef adTimes() As Date)

End Interface
