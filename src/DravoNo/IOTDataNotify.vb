Imports System.Runtime.InteropServices

''' <summary>A receiver of real-time data: new bars, changes of a data series, and ticks.</summary>
<Guid(IOTDataNotifyGUID)> _
Public Interface IOTDataNotify

    ReadOnly Property Name() As String
    ReadOnly Property IsChart() As Boolean
    Sub NotifyBars(ByVal oRTData As IOTRTData, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumBars As Integer)
    Sub NotifyChange(ByVal oRTData As IOTRTData, ByVal nMessage As enuDataChangedType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    Sub NotifyTick(ByVal oRTData As IOTRTData, ByVal bTrade As Boolean, ByVal bLastTick As Boolean)

End Interface
