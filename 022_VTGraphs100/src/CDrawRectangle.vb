Imports System.Runtime.InteropServices

''' <summary>
''' A target range: the rectangle from (Date1, Value1) to (Date2, Value2).
''' </summary>
<Guid(CDrawRectangleClassID)> _
Public Class CDrawRectangle
    Inherits CDrawBase

End Class
