Imports System.Runtime.InteropServices

<Guid(ITradePlanTemplate_GUID)> _
Public Interface ITradePlanTemplate
End Interface
