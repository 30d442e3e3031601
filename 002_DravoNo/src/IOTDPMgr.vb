Imports System.Runtime.InteropServices

<Guid(IOTDPMgrGUID)> _
Public Interface IOTDPMgr
End Interface
