Imports System.Runtime.InteropServices

<Guid(ITradePlanManager_GUID)> _
Public Interface ITradePlanManager
End Interface
