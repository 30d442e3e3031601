Imports System.Runtime.InteropServices

''' <summary>The 3-D world map of the market.</summary>
<Guid(IWorld_GUID)> _
Public Interface IWorld

    Sub UpdateWorld(ByVal bRefresh As Boolean)

End Interface
