Imports System.Runtime.InteropServices

<Guid(IOTDataNotifyGUID)> _
Public Interface IOTDataNotify
End Interface
