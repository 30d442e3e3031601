Imports System.Runtime.InteropServices

<Guid(ITradePlanOrder_GUID)> _
Public Interface ITradePlanOrder
End Interface
