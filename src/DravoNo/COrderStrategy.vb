''' <summary>The order strategy a voting-engine trade plan carries.</summary>
<System.Runtime.InteropServices.Guid(COrderStrategy_GUID)> _
Public Class COrderStrategy
End Class
