''' <summary>
''' Declares an empty class whose only content is a fixed COM interop GUID attribute.
''' </summary>
<System.Runtime.InteropServices.Guid(CEquityOrder_GUID)> _
Public Class CEquityOrder
End Class
