Imports System.Runtime.InteropServices

''' <summary>The signal watch service of the host.</summary>
<Guid(IOTSignalWatch_GUID)> _
Public Interface IOTSignalWatch

    ''' <summary>Fetches the web settings file (bForce: even when the copy on disk is current).</summary>
    Sub GetWebINIFile(ByVal bForce As Boolean)

End Interface
