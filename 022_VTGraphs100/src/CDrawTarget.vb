Imports System.Runtime.InteropServices

''' <summary>
''' A price target: one point (Date1, Value1).
''' </summary>
<Guid(CDrawTargetClassID)> _
Public Class CDrawTarget
    Inherits CDrawBase

End Class
