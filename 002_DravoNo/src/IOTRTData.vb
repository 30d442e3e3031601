Imports System.Runtime.InteropServices

<Guid(IOTRTDataGUID)> _
Public Interface IOTRTData
End Interface
