Imports System.Runtime.InteropServices

<Guid(INSTradePeriodPCGUID)> _
Public Interface INSTradePeriodPC
End Interface
