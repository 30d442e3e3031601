Imports System.Runtime.InteropServices

<Guid(IOTUtility_GUID)> _
Public Interface IOTUtility
End Interface
