Imports System.Runtime.InteropServices

<Guid(IVTMDIMainUIPopup_GUID)> _
Public Interface IVTMDIMainUIPopup
    ''' <summary>The main window's right-click menus, as the controller drives them.</summary>
End Interface
