Imports System.Runtime.InteropServices

''' <summary>The host's time zone manager.</summary>
<Guid(INSTimeZoneMgrGUID)> _
Public Interface INSTimeZoneMgr
End Interface
