Imports System.Runtime.InteropServices

<Guid(IVTMDIMainUI_GUID)> _
Public Interface IVTMDIMainUI
    ''' <summary>The main window of the program, as the controller drives it.</summary>
End Interface
