Imports System.Runtime.InteropServices

''' <summary>A window the host reports on (the main window, the active chart).</summary>
<Guid(IWindowInfo_GUID)> _
Public Interface IWindowInfo

    ReadOnly Property Handle() As Integer
    ''' <summary>Repaints the window at once.</summary>
    Sub Refresh()

End Interface
