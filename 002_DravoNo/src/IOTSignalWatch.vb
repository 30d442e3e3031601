Imports System.Runtime.InteropServices

<Guid(IOTSignalWatch_GUID)> _
Public Interface IOTSignalWatch
End Interface
