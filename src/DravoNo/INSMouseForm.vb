Imports System.Runtime.InteropServices

''' <summary>
''' The Guid attribute gives this memberless interface a fixed COM identity.
''' </summary>
<Guid(INSMouseFormGUID)> _
Public Interface INSMouseForm
End Interface
