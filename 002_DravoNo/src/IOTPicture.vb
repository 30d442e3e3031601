Imports System.Runtime.InteropServices

<Guid(IOTPictureGUID)> _
Public Interface IOTPicture
End Interface
