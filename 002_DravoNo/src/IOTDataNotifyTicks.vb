Imports System.Runtime.InteropServices

<Guid(IOTDataNotifyTicksGUID)> _
Public Interface IOTDataNotifyTicks
End Interface
