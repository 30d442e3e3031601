Imports System.Runtime.InteropServices

''' <summary>
''' A target outside a range: between Date1 and Date2, the levels Value1 to Value4.
''' </summary>
<Guid(CDrawOutsideRangeClassID)> _
Public Class CDrawOutsideRange
    Inherits CDrawBase

End Class
